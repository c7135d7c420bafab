''' <summary>
''' Checks the yearly archive run end to end. Each test deletes the documents in its own date range,
''' inserts documents and file entries with Dokument and Plik, and runs Archiwizuj for that year. It
''' then reads the written files back with Zawartosc and the rows with Wpis and Baza. Only entries
''' whose bytes are stored (WBazie 1) reach the disk. A current entry of a document is renamed OLD_
''' and gets a new link entry pointing to its file. The delete option removes stored entries.
''' </summary>
Public Class Testy_Archiwum

    Private Function Zawartosc(sciezka As String) As String
        Return File.ReadAllText(sciezka)
    End Function

    <Fact>
    Sub Rok_zapisuje_pliki_na_dysk_i_zmienia_wpisy()
        ' The range ends on 1/1/2002 so that the other-year document made below is also removed on
        ' a rerun.
        Wyczysc(#1/1/2001#, #1/1/2002#)
        Dim dok = Dokument("FA/1/2001", #12/31/2001#)
        Dim biezacy = Plik(dok, "faktura.pdf", 1, 0, "faktura", 2)
        Dim archiwalny = Plik(dok, "skan.jpg", 1, 1, "skan")
        Dim link = Plik(dok, "link.txt", 0, 0, Nothing)
        Dim inny_rok = Plik(Dokument("FA/1/2002", #1/1/2002#), "inny.pdf", 1, 0, "inny")

        Dim folder = Archiwizuj(2001, "Nie", "Nie")

        ' Written files are named DoNID^DnPID^name. For example, document 7 with entry 12 gives
        ' "7^12^faktura.pdf".
        Assert.Equal("faktura", Zawartosc(folder & dok & "^" & biezacy & "^faktura.pdf"))
        Assert.Equal("skan", Zawartosc(folder & dok & "^" & archiwalny & "^skan.jpg"))
        ' Only the two stored entries of 2001 are written. The link entry and the 2002 file are
        ' not.
        Assert.Equal(2, Directory.GetFiles(folder).Length)
        ' The current entry becomes archival with the OLD_ prefix and keeps version 2.
        Assert.Equal({"OLD_faktura.pdf", 1, 2}, {Wpis(biezacy)("DnP_NazwaPliku"), Wpis(biezacy)("DnP_Archiwalny"), Wpis(biezacy)("DnP_Wersja")})
        Assert.Equal({"skan.jpg", 1}, {Wpis(archiwalny)("DnP_NazwaPliku"), Wpis(archiwalny)("DnP_Archiwalny")})
        Assert.Equal({"link.txt", 0}, {Wpis(link)("DnP_NazwaPliku"), Wpis(link)("DnP_WBazie")})
        Assert.Equal({"inny.pdf", 0}, {Wpis(inny_rok)("DnP_NazwaPliku"), Wpis(inny_rok)("DnP_Archiwalny")})
        ' The run adds exactly one row for this document: the only one with an ID above link, the
        ' last entry Plik inserted.
        Dim nowy = Baza("SELECT * FROM cdn.DokNagPliki WHERE DnP_DoNID = @p0 AND DnP_DnPID > @p1", dok, link).Rows.Cast(Of DataRow).Single()
        ' The new entry links to the written file, keeps the plain name and carries version 3, one
        ' above the current entry's 2.
        Assert.Equal({1, 0, folder & dok & "^" & biezacy & "^faktura.pdf", "faktura.pdf", "faktura.pdf", 3},
                     {nowy("DnP_FileMode"), nowy("DnP_WBazie"), nowy("DnP_Sciezka"), nowy("DnP_LocalFileName"), nowy("DnP_NazwaPliku"), nowy("DnP_Wersja")})
        Assert.False(IsDBNull(nowy("DnP_TS_Zal")))
        ' The run ends logged out, and Wylogowanie leaves JK_OPT_Login as Nothing.
        Assert.Null(JK_OPT_Login)
    End Sub

    <Fact>
    Sub Kasowanie_usuwa_zapisane_wpisy_i_zostawia_link()
        Wyczysc(#1/1/2003#, #12/31/2003#)
        Dim dok = Dokument("FA/1/2003", #6/1/2003#)
        Dim biezacy = Plik(dok, "a.pdf", 1, 0, "a")
        Dim archiwalny = Plik(dok, "b.pdf", 1, 1, "b")

        ' "Tak" deletes the stored entries once their files have been written.
        Dim folder = Archiwizuj(2003, "Tak", "Nie")

        Assert.Equal({"a", "b"}, {Zawartosc(folder & dok & "^" & biezacy & "^a.pdf"), Zawartosc(folder & dok & "^" & archiwalny & "^b.pdf")})
        Assert.Null(Wpis(biezacy))
        Assert.Null(Wpis(archiwalny))
        Dim pozostale = Baza("SELECT DnP_NazwaPliku, DnP_WBazie, DnP_Wersja FROM cdn.DokNagPliki WHERE DnP_DoNID = @p0", dok).Rows.Cast(Of DataRow).Single()
        ' Only the link made for the current a.pdf remains, at version 2 (1 + 1). The archival
        ' b.pdf gets no link.
        Assert.Equal({"a.pdf", 0, 2}, pozostale.ItemArray)
    End Sub

    <Fact>
    Sub Zakladanie_folderow_tworzy_brakujacy_folder_dla_plikow()
        Wyczysc(#1/1/2004#, #12/31/2004#)
        Dim dok = Dokument("FA/1/2004", #6/1/2004#)
        Dim archiwalny = Plik(dok, "c.pdf", 1, 1, "c")
        Dim biezacy = Plik(dok, "d.pdf", 1, 0, "d")

        ' "Tak" makes the program create the folder, which Archiwizuj left missing.
        Dim folder = Archiwizuj(2004, "Nie", "Tak")

        Assert.Equal({"c", "d"}, {Zawartosc(folder & dok & "^" & archiwalny & "^c.pdf"), Zawartosc(folder & dok & "^" & biezacy & "^d.pdf")})
        Assert.Equal("OLD_d.pdf", Wpis(biezacy)("DnP_NazwaPliku"))
    End Sub

    <Fact>
    Sub Blad_w_dokumencie_jest_czerwona_linia_a_nastepny_dokument_jest_zapisany()
        Wyczysc(#1/1/2005#, #12/31/2005#)
        ' The backslash puts the target file in a folder that does not exist, so writing this
        ' document's file fails.
        Plik(Dokument("FA/1/2005", #3/1/2005#), "brak\c.pdf", 1, 1, "c")
        Dim dok = Dokument("FA/2/2005", #4/1/2005#)
        Dim biezacy = Plik(dok, "d.pdf", 1, 0, "d")

        Dim folder = Archiwizuj(2005, "Nie", "Nie")

        ' Form_Status_Dodaj_Opis shows lines marked #C in red. Single expects exactly one status
        ' window to be open.
        Dim linie = Application.OpenForms.OfType(Of Form_Status).Single().Lista.Items.Cast(Of ListViewItem)
        Assert.Contains(linie, Function(linia) linia.ForeColor = Drawing.Color.Red AndAlso linia.Text.StartsWith("Błąd - numer dokumentu FA/1/2005: "))
        Assert.Equal("d", Zawartosc(folder & dok & "^" & biezacy & "^d.pdf"))
        Assert.Equal("OLD_d.pdf", Wpis(biezacy)("DnP_NazwaPliku"))
    End Sub

End Class
