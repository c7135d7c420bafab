' Stand-in for the ERP's COM API (OP_SEKLib): not the ERP, only the members the program calls.
' Documents (cdn.DokNag) and the files stored with them (cdn.DokNagPliki); a filter is the SQL
' condition it reads as.
Namespace OP_SEKLib

    Public Class DokNagColl
        Inherits CDNBase.ClientCollectionClass

        Private ReadOnly Sesja As CDNBase.AdoSession

        Friend Sub New(sesja As CDNBase.AdoSession)
            Me.Sesja = sesja
        End Sub

        Default Public Overrides ReadOnly Property Item(filtr As String) As Object
            Get
                Dim wiersz = Baza.Tabela("SELECT DoN_DoNID, DoN_NumerPelny FROM cdn.DokNag WHERE " & filtr).Rows(0)
                Return New DokNag(Sesja, wiersz(0), wiersz(1))
            End Get
        End Property

    End Class

    Public Class DokNag

        Public ReadOnly Property ID As Integer
        Public ReadOnly Property NumerPelny As String
        Public ReadOnly Property PlikiArchiwalne As DokNagPliki

        Friend Sub New(sesja As CDNBase.AdoSession, id As Integer, numerPelny As String)
            Me.ID = id
            Me.NumerPelny = numerPelny
            PlikiArchiwalne = New DokNagPliki(sesja, id)
        End Sub

    End Class

    Public Class DokNagPliki
        Inherits CDNBase.ClientCollectionClass

        Private ReadOnly Sesja As CDNBase.AdoSession
        Private ReadOnly DoNID As Integer

        Friend Sub New(sesja As CDNBase.AdoSession, doNID As Integer)
            Me.Sesja = sesja
            Me.DoNID = doNID
            For Each wiersz As DataRow In Baza.Tabela("SELECT DnP_DnPID, DnP_NazwaPliku, DnP_LocalFileName, DnP_Sciezka, DnP_FileMode, DnP_WBazie, DnP_Archiwalny, DnP_Wersja, DnP_Dane " &
                                                      "FROM cdn.DokNagPliki WHERE DnP_DoNID = @p0 ORDER BY DnP_DnPID", doNID).Rows
                Dodaj(New DokNagPlik With {.ID = wiersz(0), .DoNID = doNID, .NazwaPliku = wiersz(1), .LocalFileName = wiersz(2), .Sciezka = wiersz(3),
                                           .FileMode = wiersz(4), .WBazie = wiersz(5), .Archiwalny = wiersz(6), .Wersja = wiersz(7),
                                           .Dane = If(IsDBNull(wiersz(8)), Nothing, wiersz(8))})
            Next
        End Sub

        ''' <summary>
        ''' The entry of this document, as loaded here, that the SQL condition filtr picks.
        ''' </summary>
        Default Public Overrides ReadOnly Property Item(filtr As String) As Object
            Get
                Dim id As Integer = Baza.Tabela("SELECT DnP_DnPID FROM cdn.DokNagPliki WHERE DnP_DoNID = @p0 AND (" & filtr & ")", DoNID).Rows(0)(0)
                Return Elementy.Cast(Of DokNagPlik).First(Function(plik) plik.ID = id)
            End Get
        End Property

        Public Overrides Function AddNew() As Object
            Return Dodaj(New DokNagPlik With {.DoNID = DoNID})
        End Function

        Private Function Dodaj(plik As DokNagPlik) As DokNagPlik
            plik.Kolekcja = Me
            Elementy.Add(plik)
            Sesja.Wpisy.Add(plik)
            Return plik
        End Function

    End Class

    Public Interface IDokNagPlik
        Property DoNID As Integer
        Property FileMode As Integer
        Property WBazie As Integer
        Property Sciezka As String
        Property LocalFileName As String
        Property NazwaPliku As String
        Property Wersja As Integer
        Sub UstawStempel()
    End Interface

    Public Class DokNagPlik
        Implements IDokNagPlik

        Public Property ID As Integer
        Public Property DoNID As Integer Implements IDokNagPlik.DoNID
        Public Property FileMode As Integer Implements IDokNagPlik.FileMode
        Public Property WBazie As Integer Implements IDokNagPlik.WBazie
        Public Property Archiwalny As Integer
        Public Property Sciezka As String = "" Implements IDokNagPlik.Sciezka
        Public Property LocalFileName As String = "" Implements IDokNagPlik.LocalFileName
        Public Property NazwaPliku As String = "" Implements IDokNagPlik.NazwaPliku
        Public Property Wersja As Integer Implements IDokNagPlik.Wersja
        Friend Dane As Byte()
        Friend Stempel As Object
        Friend Kolekcja As DokNagPliki
        Friend Usuniety As Boolean

        ''' <summary>
        ''' The stored parts of the file: one when it has stored bytes, none otherwise.
        ''' </summary>
        Public ReadOnly Property PlikiBinarne As CDNBase.ClientCollectionClass
            Get
                Dim czesci As New CDNBase.ClientCollectionClass
                If Dane IsNot Nothing AndAlso Dane.Length > 0 Then czesci.Elementy.Add(Dane)
                Return czesci
            End Get
        End Property

        Public Sub UstawStempel() Implements IDokNagPlik.UstawStempel
            Stempel = Date.UtcNow
        End Sub

        ''' <summary>
        ''' Writes the stored bytes to the file sciezka.
        ''' </summary>
        Public Sub SaveTo(sciezka As String)
            File.WriteAllBytes(sciezka, Dane)
        End Sub

        ''' <summary>
        ''' Deletes this entry with its stored bytes when the session is saved.
        ''' </summary>
        Public Sub DeleteAllArch()
            Usuniety = True
            Kolekcja.Elementy.Remove(Me)
        End Sub

        Friend Sub Zapisz(polaczenie As DbConnection)
            If Usuniety Then
                Baza.Polecenie(polaczenie, "DELETE FROM cdn.DokNagPliki WHERE DnP_DnPID = @p0", ID).ExecuteNonQuery()
            ElseIf ID = 0 Then
                ID = Baza.Polecenie(polaczenie, "INSERT INTO cdn.DokNagPliki (DnP_DoNID, DnP_NazwaPliku, DnP_LocalFileName, DnP_Sciezka, DnP_FileMode, DnP_WBazie, DnP_Archiwalny, DnP_Wersja, DnP_TS_Zal) " &
                                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8) RETURNING DnP_DnPID",
                                    DoNID, NazwaPliku, LocalFileName, Sciezka, FileMode, WBazie, Archiwalny, Wersja, Stempel).ExecuteScalar()
            Else
                Baza.Polecenie(polaczenie, "UPDATE cdn.DokNagPliki SET DnP_NazwaPliku = @p1, DnP_LocalFileName = @p2, DnP_Sciezka = @p3, DnP_FileMode = @p4, DnP_WBazie = @p5, " &
                               "DnP_Archiwalny = @p6, DnP_Wersja = @p7 WHERE DnP_DnPID = @p0",
                               ID, NazwaPliku, LocalFileName, Sciezka, FileMode, WBazie, Archiwalny, Wersja).ExecuteNonQuery()
            End If
        End Sub

    End Class

End Namespace
