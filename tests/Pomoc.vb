Imports System.Configuration
Imports System.Data.Common

' Windows, the registry and the database are shared, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the program's window, its settings and rows of the database.
''' </summary>
Module Pomoc

    ''' <summary>
    ''' Runs sql on the "Optima" database with the values as @p0, @p1, ...
    ''' </summary>
    Function Baza(sql As String, ParamArray wartosci() As Object) As DataTable
        Dim wpis = ConfigurationManager.ConnectionStrings("Optima")
        Using polaczenie = DbProviderFactories.GetFactory(wpis.ProviderName).CreateConnection()
            polaczenie.ConnectionString = wpis.ConnectionString
            polaczenie.Open()
            Dim polecenie = polaczenie.CreateCommand()
            polecenie.CommandText = sql
            For i = 0 To wartosci.Length - 1
                Dim parametr = polecenie.CreateParameter()
                parametr.ParameterName = "p" & i
                parametr.Value = If(wartosci(i), DBNull.Value)
                polecenie.Parameters.Add(parametr)
            Next
            Dim wynik As New DataTable
            wynik.Load(polecenie.ExecuteReader())
            Return wynik
        End Using
    End Function

    Sub Wyczysc(od As Date, doDnia As Date)
        Baza("DELETE FROM cdn.DokNag WHERE DoN_DataDok BETWEEN @p0 AND @p1", od, doDnia)
    End Sub

    Function Dokument(numer As String, data As Date) As Integer
        Return Baza("INSERT INTO cdn.DokNag (DoN_NumerPelny, DoN_DataDok) VALUES (@p0, @p1) RETURNING DoN_DoNID", numer, data).Rows(0)(0)
    End Function

    Function Plik(donId As Integer, nazwa As String, wBazie As Integer, archiwalny As Integer, dane As String, Optional wersja As Integer = 1) As Integer
        Return Baza("INSERT INTO cdn.DokNagPliki (DnP_DoNID, DnP_NazwaPliku, DnP_WBazie, DnP_Archiwalny, DnP_Wersja, DnP_Dane) VALUES (@p0, @p1, @p2, @p3, @p4, @p5) RETURNING DnP_DnPID",
                    donId, nazwa, wBazie, archiwalny, wersja, If(dane Is Nothing, Nothing, Text.Encoding.UTF8.GetBytes(dane))).Rows(0)(0)
    End Function

    Function Wpis(dnpId As Integer) As DataRow
        Return Baza("SELECT * FROM cdn.DokNagPliki WHERE DnP_DnPID = @p0", dnpId).Rows.Cast(Of DataRow).SingleOrDefault()
    End Function

    ''' <summary>
    ''' The program's window, made and shown as the program does.
    ''' </summary>
    Function Nowe_Okno() As Form_Fiskal
        Dim nowe As New Form_Fiskal
        nowe.Show()
        Return nowe
    End Function

    ''' <summary>
    ''' Sets the program's settings, empties a folder for the year and presses the archive button.
    ''' The folder is left for the program to make when it makes folders.
    ''' </summary>
    Function Archiwizuj(rok As Integer, kasowac As String, foldery As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "jk_dbinarne_" & rok)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        If foldery = "Nie" Then Directory.CreateDirectory(folder)
        JK_Rejestry.Rejestr_Zapisz("Ścieżka do folderu z danymi binarnymi", folder, False)
        JK_Rejestry.Rejestr_Zapisz("Kasować pliki archiwalne OBD <Tak/Nie>", kasowac, False)
        JK_Rejestry.Rejestr_Zapisz("Czy zakładać foldery dla plików", foldery, False)
        Using okno_programu = Nowe_Okno()
            okno_programu.Controls("ComboBox1").Text = rok.ToString
            okno_programu.Button_Zapisz.PerformClick()
        End Using
        Return folder & "\"
    End Function

End Module
