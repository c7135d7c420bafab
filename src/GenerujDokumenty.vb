Imports System.IO
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_LOG
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.JK_Module_Optima
Imports JK_Bibliotekax_4.JK_Module1

Module GenerujDokumenty

    ''' <summary>
    ''' Each CSV file yields one invoice. The first line is read only to reject an empty file. Every
    ''' later line is scanned for known column names. After processing, the file is moved to the
    ''' archive even if an error was logged. In demo mode the method returns before any file is
    ''' touched.
    ''' </summary>
    Private Sub Importuj_FS()
        'PRZYGOTOWANIE DO PRACY

        'Zapamietywuje obecna wiadomosc jaka jest na pasku
        Dim STARY_KOMUNIKAT As String = Form_Fiskal.TSL_Status.Text
        'Odsiwezam Formy
        Form_Fiskal.Refresh()
        'Ustawiam widomosc na pasku statusu ze inportuje ...
        Form_Fiskal.TSL_Status.Text = "Importowanie faktur sprzedaży..."
        'Zapisuje do LOGu
        LOG_Zapisz_do_LOGu(Form_Fiskal.TSL_Status.Text, "", "Ścieżka do plików LOG")

        'Tworzy zmienna dla nazwy pliku ktory bedzie importowany
        Dim _Plik_CSV As String
        'Lista plikow w podanej lokalizacji
        Dim _Pliki() As String = Directory.GetFiles(JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu dok sprzedaży", False).ToString(), "\"), "*.csv")

        'Petla dokumentu
        Dim _Czy_Dodano_Prawidlowo As Boolean = False

        'Przyznaje pusy wiersz
        Dim sLine As String = ""
        'Tatblica do sledzenia postepowania
        Dim TMP_Tablica() As String
        'Zmienna do sledzenia postepowania
        Dim TMP_Liczba_Wierszy As Integer = 0

        'Petla ktora przeszukuje wszystkie pliki w podanej lokalizacji
        For Each _Plik_CSV In _Pliki
            'Petla jezeli program jest wersja demo przerwyiwa program
            If _Czy_Wersja_Demo Then Exit Sub

            'Od utyewszelania pracy programu ,,, '' Dzieki temu nei zawiesza sie optima i jest mozliwosc przerwania programu
            My.Application.DoEvents()
            'Ustawia informacje na pasku
            Form_Fiskal.TSL_Status.Text = "Otwieram plik: " + _Plik_CSV
            'zapisuje do LOGu
            LOG_Zapisz_do_LOGu(Form_Fiskal.TSL_Status.Text, "", "Ścieżka do plików LOG")
            'Dzieki temu nei zawiesza sie optima i jest mozliwosc przerwania programu
            My.Application.DoEvents()
            'Otwiera strumien
            Dim objReader As New System.IO.StreamReader(_Plik_CSV)

            'Wczytuje pierwszy wiersz ktory ustala schemat postepowania
            sLine = objReader.ReadLine()

            'Petla wykonywana jest jezeli wartosc wiersza jest rozna od pustki
            If Not IsNothing(sLine) Then
                'oOnsluguje bledy
                Try
                    'Dodaje na persja jedna kasą
                    Dim _Dokumenty As CDNHlmn.DokumentyHaMag = JK_OPT_Sesja.CreateObject("CDN.DokumentyHaMag")
                    'Obsluga danych wejsciowych
                    Dim _Naglowek As CDNHlmn.DokumentHaMag
                    _Naglowek = _Dokumenty.AddNew()

                    'Dodaje Naglowek
                    _Naglowek.Rodzaj = 302000
                    _Naglowek.TypDokumentu = 302 ' 302 = FS
                    'Tryb importu ETYKIETY h.... nei wiem o co chodzi, ale mozna zopstawic to domyslenia
                    _Naglowek.Bufor = IIf(JK_Rejestry.Rejestr_Odczytaj("FS/FZ do bufora", False).ToString.Trim.ToUpper = "NIE", 0, 1)

                    'Podmiot inportowany do Payra
                    _Naglowek.Podmiot = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod = '" & JK_Rejestry.Rejestr_Odczytaj("Domyślny Kontrahent dla sprzedaży", False).ToString.Trim.ToUpper.Replace("'", "''") & "'")
                    'Skad Payre ? ze slownika
                    _Naglowek.Platnik = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod = '" & JK_Rejestry.Rejestr_Odczytaj("Domyślny Płatnik dla sprzedaży", False).ToString.Trim.ToUpper.Replace("'", "''") & "'")

                    '1 Pozycje 1 faktury
                    Dim Elementy_Wiersze As CDNHlmn.ElementHaMagClass

                    ' The CSV never adds items, so every invoice has exactly this one line built
                    ' from registry defaults.
                    Elementy_Wiersze = _Naglowek.Elementy.AddNew
                    Elementy_Wiersze.TowarKod = JK_Rejestry.Rejestr_Odczytaj("Domyślna pozycja cennika dla sprzedaży", False).ToString.Trim
                    ' A registry value such as "1.5" becomes "1,5" before it is assigned to Ilosc.
                    Elementy_Wiersze.Ilosc = JK_Rejestry.Rejestr_Odczytaj("Domyślna ilość dla sprzedaży", False).ToString.Replace(".", ",")
                    Elementy_Wiersze.JM = JK_Rejestry.Rejestr_Odczytaj("Domyślna JM dla sprzedaży", False).ToString.Trim

                    ' Save runs once per data line, so a file with three data lines saves the same
                    ' invoice three times. Any exception in this block abandons the rest of the
                    ' file, but the file is still archived.
                    Do
                        'Wczytuje wiersz z tabeli
                        sLine = objReader.ReadLine()
                        'Jezeli wiersz jest poprawny czylie nei jest pustym wierszem 
                        If Not IsNothing(sLine) Then
                            TMP_Tablica = sLine.Split(";")
                            ' Cells are matched on their trimmed, upper-cased text. POMIN is
                            ' compared without trimming, so " POMIN" is not skipped.
                            For I As Integer = 0 To TMP_Tablica.Length - 1
                                'Sprawdza czy dana komorka jest POMIN (pomijanie wierzszy)
                                If TMP_Tablica(I).ToUpper <> "POMIN" Then
                                    'Sprawdza czy komora nie ma zawartocsi tekstowa
                                    If TMP_Tablica(I).Trim <> "" Then
                                        'Ustala kolumny dokumentu
                                        Select Case TMP_Tablica(I).Trim.ToUpper
                                            ' The constants are upper-cased here, so matching
                                            ' ignores case on both sides. A known name takes its
                                            ' value from the next cell.
                                            Case "TrN_DataOpe".Trim.ToUpper
                                                _Naglowek.DataSprzedazy = TMP_Tablica(I + 1).Trim
                                            Case "TrN_FPlId".Trim.ToUpper
                                                ' Single quotes are doubled so the cell text can be
                                                ' embedded inside the quoted filter.
                                                _Naglowek.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa = '" & TMP_Tablica(I + 1).Trim.Replace("'", "''") & "'")
                                            Case "KnT_Kod".Trim.ToUpper
                                                ' This replaces the default customer set from the
                                                ' registry earlier.
                                                _Naglowek.Podmiot = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("KnT_Kod = '" & TMP_Tablica(I + 1).Trim.Replace("'", "''") & "'")
                                            Case "Mag_Symbol".Trim.ToUpper
                                                Dim MAGAZYN_ID As CDNHlmn.MagazynClass = JK_OPT_Sesja.CreateObject("CDN.Magazyny").Item("Mag_Symbol = '" & TMP_Tablica(I + 1).Trim.Replace("'", "''") & "'")

                                            Case "Kat_KodOgolny".Trim.ToUpper
                                                Dim _KategoriaKod As CDNHeal.Kategoria = Nothing

                                                ' The general-code lookup is tried first, then the
                                                ' detailed code. The error is logged only when both
                                                ' lookups throw.
                                                Try
                                                    Try
                                                        _KategoriaKod = JK_OPT_Sesja.CreateObject("CDN.Kategorie", " UPPER(Kat_KodOgolny) = '" & TMP_Tablica(I + 1).Trim.Replace("'", "''") & "'")
                                                    Catch ex As Exception
                                                        _KategoriaKod = JK_OPT_Sesja.CreateObject("CDN.Kategorie", " UPPER(Kat_KodSzczegol) = '" & TMP_Tablica(I + 1).Trim.Replace("'", "''") & "'")
                                                    End Try
                                                Catch ex1 As Exception
                                                    LOG_Zapisz_do_LOGu("Błąd! Nie znalazłem kategorii : " & TMP_Tablica(I + 1).Trim & vbCrLf & vbCrLf & ex1.Message, "", "Ścieżka do plików LOG")
                                                    _Czy_Dodano_Prawidlowo = False
                                                End Try

                                            ' Unrecognised cells are ignored.
                                            Case Else
                                                'Nic nei rob

                                        End Select
                                    End If
                                End If
                            Next

                            'Zapisuje dokument
                            JK_OPT_Sesja.Save()
                            ' NumerPelny is read after Save, when the saved document has its
                            ' number.
                            LOG_Zapisz_do_LOGu("Dodano dokument: " & _Naglowek.NumerPelny, "", "Ścieżka do plików LOG")
                        End If

                    Loop Until IsNothing(sLine)

                Catch ex As Exception
                    'Obsluga bledow
                    LOG_Zapisz_do_LOGu("Błąd!: " & ex.Message, "", "Ścieżka do plików LOG")
                End Try
            Else
                'sprawdzanie bledu
                LOG_Zapisz_do_LOGu("Błąd!: Zła struktura pliku!", "", "Ścieżka do plików LOG")
            End If
            'End using(+ dispose) =zamykam stream
            objReader.Close()
            'KPoiuje sie dokument aby mozna go bylo opracowac
            File.Copy(_Plik_CSV, JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu dok sprzedaży wczytanych", False).ToString(), "\") + Mid(_Plik_CSV, InStrRev(_Plik_CSV, "\") + 1), True)
            ' The file name is the text after the last backslash, e.g. "C:\in\a.csv" gives
            ' "a.csv". Copy overwrites an archived file with the same name. If the copy throws,
            ' the source is not deleted and the exception ends the whole import.
            File.Delete(_Plik_CSV)
        Next

        'Przywracam komunikat jaki byl przed uruchomieniem programu
        Form_Fiskal.TSL_Status.Text = STARY_KOMUNIKAT
        'Zapisuje do LOGu
        LOG_Zapisz_do_LOGu(Form_Fiskal.TSL_Status.Text, "", "Ścieżka do plików LOG")
    End Sub


    ''' <summary>
    ''' Import runs only if login succeeds. Errors are shown to the user and swallowed here, so
    ''' Wylogowanie always runs.
    ''' </summary>
    Public Sub Generuj_Dokumenty()
        'LOGOWANIE
        Try


            ' A new application object is created for each run and passed to the login call.
            Dim _Sesja_Optima As New CDNBase.Application
            'Logowanie do optimy
            If JK_CDN_Logowanie_OPT("KB;HA", Nothing, _Sesja_Optima, JK_OPT_Login, False, Nothing, False) Then
                Importuj_FS()
            End If
        Catch ex As Exception
            _Bledy_Obsluga_Komunikatow_Catch("Błąd: ", ex, JK_Funkcje_Graficzne._Tlo.Czerwone, JK_Funkcje_Graficzne._Ikona.Blad)
        End Try

        'Wylogowanie sie z optima
        Wylogowanie(Nothing, False)
    End Sub

End Module
