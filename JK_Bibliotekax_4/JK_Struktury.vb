Public Class JK_Struktury

    ''' <summary>
    ''' The program's settings, each kept in the registry under its name.
    ''' </summary>
    Public Class MyApp_Par_Dodatkowe_Class
        Inherits List(Of Par_Dodatkowy)

        Public Class Par_Dodatkowy

            Public Enum MyApp_Par_Dodatkowe_Enum_Typ_Elementow
                TextBox
                ComboBox
            End Enum

            Public Nazwa As String
            Public Typ As MyApp_Par_Dodatkowe_Enum_Typ_Elementow
            Public Elementy As String()

        End Class

        ''' <summary>
        ''' Keeps the entry once, and stores domyslna when the registry has no value for it yet.
        ''' </summary>
        Public Sub AddNew(nazwa As String, domyslna As String, Optional opis As String = "",
                          Optional typ As Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow = Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.TextBox,
                          Optional elementy As String() = Nothing)
            If Not Exists(Function(parametr) parametr.Nazwa = nazwa) Then Add(New Par_Dodatkowy With {.Nazwa = nazwa, .Typ = typ, .Elementy = elementy})
            If JK_Rejestry.Rejestr_Odczytaj(nazwa, False).ToString = "" Then JK_Rejestry.Rejestr_Zapisz(nazwa, domyslna, False)
        End Sub

    End Class

End Class
