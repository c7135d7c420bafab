Imports Microsoft.Win32

''' <summary>
''' Tests the main window's start and the settings dialog against the real registry key that
''' Archiwizuj also writes.
''' </summary>
Public Class Testy_Okna

    ''' <summary>
    ''' These are registry value names in the order the dialog shows them: the folder field first,
    ''' then the delete option.
    ''' </summary>
    Private ReadOnly Ustawienia As String() = {"Ścieżka do folderu z danymi binarnymi", "Kasować pliki archiwalne OBD <Tak/Nie>", "Czy zakładać foldery dla plików"}

    <Fact>
    Sub Start_wypelnia_lata_i_zapisuje_domyslne_ustawienia()
        ' The test host has no entry assembly, so the settings' key is named after the library.
        Using klucz = Registry.CurrentUser.CreateSubKey("Software\JK_Bibliotekax_4")
            ' Removing the values makes the start write its defaults again. With False,
            ' DeleteValue does not throw when a value is missing.
            For Each nazwa In Ustawienia
                klucz.DeleteValue(nazwa, False)
            Next
        End Using

        Using okno = Nowe_Okno()
            Dim lata = CType(okno.Controls("ComboBox1"), ComboBox)
            Assert.False(okno._load)
            ' The list holds 31 years, 2000 through 2030.
            Assert.Equal(Enumerable.Range(2000, 31).Select(Function(rok) rok.ToString), lata.Items.Cast(Of String))
            Assert.Equal(Now.Year.ToString, lata.Text)
        End Using
        Assert.Equal({"C:\JK_OPT_Dbinarne2folder", "Nie", "Nie"}, Ustawienia.Select(Function(nazwa) JK_Rejestry.Rejestr_Odczytaj(nazwa, False).ToString))
    End Sub

    <Fact>
    Sub Opcje_zapisuja_zmienione_wartosci_a_Anuluj_niczego_nie_zmienia()
        Using okno = Nowe_Okno()
            ' The second call cancels, so the values from the first call must survive it.
            W_Opcjach(okno, "/tmp/dane_binarne", "Tak", "Zapisz")
            W_Opcjach(okno, "/tmp/inny", "Nie", "Anuluj")
        End Using
        Assert.Equal("/tmp/dane_binarne", JK_Rejestry.Rejestr_Odczytaj(Ustawienia(0), False))
        Assert.Equal("Tak", JK_Rejestry.Rejestr_Odczytaj(Ustawienia(1), False))
    End Sub

    ''' <summary>
    ''' Opens "Opcje", sets the folder and the delete option, and closes with the button przycisk.
    ''' </summary>
    Private Sub W_Opcjach(okno As Form_Fiskal, folder As String, kasowac As String, przycisk As String)
        ' ShowDialog blocks PerformClick until the dialog closes. A timer on the same UI thread
        ' therefore fills in and closes the dialog, ticking inside the modal loop.
        Dim zegar As New Timer With {.Interval = 50}
        AddHandler zegar.Tick,
            Sub()
                Dim opcje = Application.OpenForms.OfType(Of Form_Opcje).FirstOrDefault()
                ' Ticks before the dialog appears do nothing.
                If opcje Is Nothing Then Return
                ' Stopping first keeps a later tick from acting on the dialog again.
                zegar.Stop()
                ' The folder is the only TextBox. The first ComboBox is the delete option.
                opcje.Controls.OfType(Of TextBox).Single().Text = folder
                opcje.Controls.OfType(Of ComboBox).First().SelectedItem = kasowac
                opcje.Controls.OfType(Of Button).Single(Function(b) b.Text = przycisk).PerformClick()
            End Sub
        zegar.Start()
        okno._Form_Opcje.PerformClick()
        ' Disposed only after the dialog has closed.
        zegar.Dispose()
    End Sub

End Class
