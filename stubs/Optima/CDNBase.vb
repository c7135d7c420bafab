' Stand-in for the ERP's COM API (CDNBase): not the ERP, only the members the program calls.
' Login and sessions; a session keeps the changes to the entries it loaded until Save.
Namespace CDNBase

    Public Class Application

        ''' <summary>
        ''' Logs in when the ERP's database answers; throws with the reason when it does not.
        ''' </summary>
        Public Function Login(operatorNazwa As String, haslo As String, moduly As String) As Login
            Baza.Polacz().Dispose()
            Return New Login
        End Function

        ''' <summary>
        ''' Nothing stays open between calls, so there is nothing to close.
        ''' </summary>
        Public Sub Logout()
        End Sub

    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Login
        Public Function CreateSession() As AdoSession
            Return New AdoSession
        End Function
    End Class

    Public Class AdoSession

        Friend ReadOnly Wpisy As New List(Of OP_SEKLib.DokNagPlik)

        Public Function CreateObject(progId As String, Optional filtr As String = "") As Object
            If progId = "CDN.DokNagColl" Then Return New OP_SEKLib.DokNagColl(Me)
            Throw New NotSupportedException(progId)
        End Function

        ''' <summary>
        ''' Writes every entry this session loaded or added: deleted ones go, new ones are
        ''' inserted, the rest updated.
        ''' </summary>
        Public Sub Save()
            Using polaczenie = Baza.Polacz()
                For Each wpis In Wpisy
                    wpis.Zapisz(polaczenie)
                Next
            End Using
            Wpisy.RemoveAll(Function(wpis) wpis.Usuniety)
        End Sub

    End Class

    Public Class ClientCollectionClass
        Implements IEnumerable

        Friend ReadOnly Elementy As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return Elementy.Count
            End Get
        End Property

        Default Public Overridable ReadOnly Property Item(filtr As String) As Object
            Get
                Throw New NotSupportedException(filtr)
            End Get
        End Property

        Public Overridable Function AddNew() As Object
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' Runs over a copy, so entries may be added or deleted inside a For Each.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Elementy.ToArray().GetEnumerator()
        End Function

    End Class

End Namespace
