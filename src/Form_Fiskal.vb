' Exports binary files kept in the ERP database to a disk folder. The constructor registers three
' extra settings (target folder, whether to delete archived copies, whether to create the folder),
' and the export routines read them back through JK_Rejestry.Rejestr_Odczytaj using the same label
' text. Load fills ComboBox1 with years, and the chosen year limits which documents Gen_Dok_OBD
' visits. Button_Zapisz runs Generuj_Dokumenty, which logs in, calls Gen_Dok_OBD only if login
' succeeds, and then logs out. Gen_Dok does the same kind of export for item attributes, sharing
' JK_OPT_Sesja and the _Czy_Wersja_Demo limit.
Imports System.Windows.Forms
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Linq
Imports Microsoft.Win32
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Partial Public Class Form_Fiskal

    ''' <summary>
    ''' Stays True while Form_Fiskal_Load runs and is set to False only after the year list and
    ''' default year are filled in.
    ''' </summary>
    Public _load As Boolean = True

    Private Sub Form_Fiskal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TSL_Status.Visible = True

        _Czy_Wersja_Demo = _Czy_Wersja_Demo
        'Wersja testowa bez licki.
        _Czy_Wersja_Demo = False

        ' Stores under "Parametry2" a value built from the current time text with 12345 appended,
        ' passed twice through JK_Kr.
        JK_Rejestry.Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)
        ' The loop adds every year from 2000 to 2030 inclusive, 31 entries in all.
        Dim rok As Integer = 2000
        Do
            ComboBox1.Items.Add(rok.ToString)
            rok += 1
        Loop Until rok > 2030
        ' The default is the current year, e.g. "2024". Gen_Dok_OBD pastes this text straight into
        ' its date filter, so it must stay a four-digit year.
        ComboBox1.Text = Format(Now, "yyyy")
        _load = False
    End Sub


    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The label strings double as lookup keys: Gen_Dok and Gen_Dok_OBD read them back with the
        ' exact same text, so changing one here without changing the reader breaks the lookup.
        MyApp_Par_Dodatkowe.AddNew("Ścieżka do folderu z danymi binarnymi", "C:\JK_OPT_Dbinarne2folder")
        ' Both Tak/Nie settings default to "Nie". Readers compare the trimmed, upper-cased value
        ' with "TAK", so any other text counts as No.
        MyApp_Par_Dodatkowe.AddNew("Kasować pliki archiwalne OBD <Tak/Nie>", "Nie", "",
                                   JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox,
                                   {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Czy zakładać foldery dla plików", "Nie", "",
                                   JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox,
                                   {"Tak", "Nie"})

        _Wspolpraca_Z_Optima = True
        _Sprawdzac_Wersje = True
        Ustal_Connection(Me, True, "KB;KP", True)
        ' Tag is checked after Ustal_Connection. When it equals False, End stops the whole
        ' process, not only this form.
        If Me.Tag = False Then End
    End Sub

    ''' <summary>
    ''' For each item, walks its attributes of format 5, finds the matching binary row by DABID, and
    ''' adds a new attachment link that points at a file on disk. The session is saved once to
    ''' obtain the link's identifiers and again after the data is handed to the path. A failure in
    ''' one attribute is reported and the loop moves on to the next.
    ''' </summary>
    Private Sub Gen_Dok()
        JK_OPT_Sesja = JK_OPT_Login.CreateSession
        ' Loads every binary-data row once into memory; later lookups use DataTable.Select on this
        ' table instead of querying per attribute.
        Dim Tabela = Tabela_Select("DAB_TwAID, DAB_DABID, DAB_NazwaPliku", "CDN.DaneBinarne", "", "", False, 0)
        ' Only attribute rows whose definition format is 5 are kept, matching the Format = 5 test
        ' in the loop below.
        Dim Tabela_a = Tabela_Select("TwA_DABID, TwA_DeAId", "CDN.TwrAtrybuty INNER JOIN CDN.DefAtrybuty ON CDN.TwrAtrybuty.TwA_DeAId = CDN.DefAtrybuty.DeA_DeAId",
                                        " (CDN.DefAtrybuty.DeA_Format = 5) ", "", False, 0)
        Dim bin As CDNTwrb1.DaneBinarne = JK_OPT_Sesja.CreateObject("CDN.DaneBinarne")
        Form_Status_Dodaj_Opis("#Snazwa pliku zawiera: TwrID_ZalacznikID^NazwaPliku", False, "", False, False)
        If _Czy_Wersja_Demo Then
            Form_Status_Dodaj_Opis("#CWersja DEMO zapisuje dane binarne z 10 ostatnich towarów", False, "", False, False)
        End If
        'jeżeli windows to \ na końcu
        Dim ścieżka As String
        ścieżka = JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu z danymi binarnymi", False).ToString.Trim, "\")
        ' Items are taken in descending ID order, so the demo's top(10) picks the ten highest IDs.
        Dim Tabela_b = Tabela_Select(IIf(_Czy_Wersja_Demo, " top(10) ", "") & " Twr_TwrID ", "cdn.Towary", "", "Twr_TwrID desc", False, 0)

        For Each wiersz As DataRow In Tabela_b.Rows
            Dim twr As CDNTwrb1.Towar = JK_OPT_Sesja.CreateObject("CDN.Towary").Item("Twr_TwrID = " & wiersz("Twr_TwrID") & " ")
            If twr.Atrybuty.Count > 0 Then
                Dim tra As CDNTwrb1.TwrAtrybuty = twr.Atrybuty
                For Each traf As CDNTwrb1.TwrAtrybut In tra
                    If traf.DefAtrybut.Format = 5 Then


                        ' Skips the attribute when its DABID is missing from the format-5 rows
                        ' loaded at the start.
                        Dim twra() As DataRow = Tabela_a.Select(" TwA_DABID = " & traf.DABID)
                        If twra.Length > 0 Then

                            Dim zal = twr.Zalaczniki
                            Try
                                Dim dana() As DataRow = Tabela.Select(" DAB_DABID = " & twra(0)("TwA_DABID"))
                                If dana.Length > 0 Then


                                    ' The new link is saved at once, before its path is built,
                                    ' because the path reads plik_link.TwrID and plik_link.ID. A
                                    ' save failure is reported and the code carries on with
                                    ' whatever values the link holds.
                                    Dim plik_link As CDNTwrb1.DaneBinarneLink = zal.addnew
                                    Try
                                        JK_OPT_Sesja.Save()
                                    Catch ex As Exception
                                        _Bledy_Obsluga_Komunikatow_Catch("Błąd: JK_OPT_Sesja.Save(1) ", ex)
                                        oo()
                                    End Try

                                    plik_link.FileMode = 1

                                    Dim fname As String = dana(0)("DAB_NazwaPliku").ToString.Trim
                                    ' Path layout is folder + TwrID_ID^name. Example: folder
                                    ' "C:\D\", item 15, link 7, file "a.pdf" gives
                                    ' "C:\D\15_7^a.pdf". This depends on JK_LastChar leaving a
                                    ' trailing backslash.
                                    plik_link.Sciezka = ścieżka & plik_link.TwrID & "_" & plik_link.ID & "^" & fname
                                    ' Keeps only the text after the last "^". For
                                    ' "C:\D\15_7^a.pdf" that is "a.pdf"; if the stored file name
                                    ' itself contains "^", only its last part survives.
                                    Dim TnazwaPlik As String = plik_link.Sciezka.Split("^")(plik_link.Sciezka.Split("^").Length - 1)
                                    plik_link.NazwaPliku = TnazwaPlik

                                    ' The extension is the part after the last dot, upper-cased,
                                    ' so "a.PDF" and "a.pdf" both give type 3. A name with no dot
                                    ' is compared as a whole and falls to type 9.
                                    Select Case TnazwaPlik.Split(".")(TnazwaPlik.Split(".").Length - 1).ToUpper
                                        Case "pdf".ToUpper
                                            plik_link.Typ = 3
                                        Case "jpg".ToUpper
                                            plik_link.Typ = 4
                                        Case Else
                                            plik_link.Typ = 9
                                    End Select

                                    plik_link.LocalFileName = TnazwaPlik
                                    Form_Status_Dodaj_Opis("Zapisuję plik: " & plik_link.Sciezka, False, "", False, False)
                                    ' Picks the binary record with the same DAB_DABID as the
                                    ' matched row and passes the link's full path to
                                    ' PobierzWartoscEx.
                                    Dim d As CDNTwrb1.DanaBinarna = bin("DAB_DABID=" & dana(0)("DAB_DABID"))

                                    d.PobierzWartoscEx(plik_link.Sciezka)
                                    Try
                                        JK_OPT_Sesja.Save()
                                    Catch ex As Exception
                                        _Bledy_Obsluga_Komunikatow_Catch("Błąd: JK_OPT_Sesja.Save(2) ", ex)
                                        oo()
                                    End Try

                                    ' Memory is reduced after each written file, since items are
                                    ' processed one by one inside a single long session.
                                    JK_Reduktor_Pamieci.JK_Redukuj_Pamiec()
                                End If
                            Catch ex As Exception
                                _Bledy_Obsluga_Komunikatow_Catch("Błąd: ", ex)
                            End Try
                            oo()
                        End If
                    Else
                        Form_Status_Dodaj_Opis_Debug("     pomijam bo atrybut nie binarny: " & traf.DefAtrybut.Kod, False, "", False)
                    End If
                Next

            End If
        Next
        JK_OPT_Sesja.Save()
        Form_Status_Dodaj_Opis_Debug("Koniec zapisu danych.", False, "", False)
    End Sub

    ''' <summary>
    ''' Writes archived document files for the year chosen in ComboBox1 to the configured folder,
    ''' using names of the form DocID^FileID^Name. Document changes go through a separate session,
    ''' sesjaDok, which is saved and recreated only when a document's files were changed. Errors
    ''' inside one file or one document are reported and the loop continues, while an error outside
    ''' these blocks ends the whole run.
    ''' </summary>
    Private Sub Gen_Dok_OBD()
        JK_OPT_Sesja = JK_OPT_Login.CreateSession
        Form_Status_Dodaj_Opis("#Snazwa pliku zawiera: DokNagID^DokNagPlikiID^NazwaPliku", False, "", False, False)
        Dim Czy_Kasowac_OBD As Boolean
        Czy_Kasowac_OBD = JK_Rejestry.Rejestr_Odczytaj("Kasować pliki archiwalne OBD <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

        'jeżeli windows to \ na końcu
        Dim ścieżka As String
        ścieżka = JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu z danymi binarnymi", False).ToString.Trim, "\")
        Try
            Dim CDNdok As Object
            Dim CDNdokplik As OP_SEKLib.DokNagPlik
            Dim CDNdokplikfilename As String

            Form_Status_Dodaj_Opis("Zbieranie plików do archwiwizacji...", False, "", False, False)
            Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.FLAGA_ZIELONA_16x16, "Zbieranie plików do archwiwizacji...", False, False)
            Application.DoEvents()
            ' Documents are loaded and changed through this session, not through JK_OPT_Sesja,
            ' which is saved only once at the end.
            Dim sesjaDok = JK_OPT_Login.CreateSession
            Dim ile As Integer = 0
            Dim liczone As Integer = 0
            Dim listaDokIDow As New List(Of Integer)
            ' Example: year "2023" gives DoN_DataDok between '2023-01-01' and '2023-12-31'. All
            ' IDs are gathered first, so the document loop does not depend on a live reader.
            Dim DoNdok = Tabela_Select("DoN_DoNID", "CDN.DokNag",
                                       " DoN_DataDok >= '" & ComboBox1.Text & "-01-01' and DoN_DataDok <= '" & ComboBox1.Text & "-12-31' ", "", False, 0)
            For Each wiersz As DataRow In DoNdok.Rows
                listaDokIDow.Add(wiersz.ItemArray(0))
            Next

            Dim ile_wierszy As Integer = listaDokIDow.Count
            Form_Status_Dodaj_Opis("Sprawdzanie plików do archwiwizacji...", False, "", False, False)
            Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.FLAGA_ZIELONA_16x16, "Sprawdzanie plików do archwiwizacji...", False, False)

            Application.DoEvents()
            Dim Czy_wart As Boolean = False
            Dim Czy_Zakladac_Foldery As Boolean
            Czy_Zakladac_Foldery = JK_Rejestry.Rejestr_Odczytaj("Czy zakładać foldery dla plików", False).ToString.Trim.ToUpper = "TAK"
            For ss = 0 To listaDokIDow.Count - 1
                ' Each document is opened by ID from the collection of the current sesjaDok, which
                ' may be a fresh session after an earlier save.
                CDNdok = sesjaDok.CreateObject("CDN.DokNagColl").Item(" DoN_DoNID = " & listaDokIDow(ss))
                liczone += 1
                Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.STOPY_16x16 _
                                       , "Dokument (" & liczone & " z " & ile_wierszy & ") : " & CDNdok.NumerPelny, False, False)
                ' AndAlso short-circuits, so Count is read only once the collection is neither
                ' DBNull nor Nothing.
                If Not IsDBNull(CDNdok.PlikiArchiwalne) AndAlso
                        Not IsNothing(CDNdok.PlikiArchiwalne) AndAlso
                        CDNdok.PlikiArchiwalne.Count > 0 Then

                    Try
                        ' ile is the 1-based position in the document's file list and is used only
                        ' in messages. Skipped files advance it too.
                        ile = 0
                        Form_Status_Dodaj_Opis_Debug("Plików w dokumencie " & CDNdok.NumerPelny & " : " & CDNdok.PlikiArchiwalne.Count, False, "", False)
                        Czy_wart = False
                        For Each CDNdokplikwsk As OP_SEKLib.DokNagPlik In CDNdok.PlikiArchiwalne
                            ile += 1
                            ' Case one: the file is stored in the database and already archived.
                            ' It is written to disk only if it has binary content. The document is
                            ' marked for saving only when the archived copies are also deleted.
                            If CDNdokplikwsk.WBazie = 1 And CDNdokplikwsk.Archiwalny = 1 Then
                                Dim plikiBinarne As CDNBase.ClientCollectionClass = CDNdokplikwsk.PlikiBinarne
                                If plikiBinarne.Count > 0 Then
                                    Form_Status_Dodaj_Opis_Debug("Pobieranie załącznia o ID " & CDNdokplikwsk.ID, False, "", False)
                                    ' The record to write is looked up again by its DnP_DnPID; the
                                    ' lookup result, not the loop item, is the one saved and
                                    ' changed.
                                    CDNdokplik = CDNdok.PlikiArchiwalne.Item(" DnP_DnPID = " & CDNdokplikwsk.ID)
                                    CDNdokplikfilename = CDNdokplik.NazwaPliku
                                    Form_Status_Dodaj_Opis("Zapisuję plik (" & ile & " z " & CDNdok.PlikiArchiwalne.Count & ") : " & ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplik.NazwaPliku, False, "", False, False)
                                    Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.STOPY_16x16 _
                                       , "Sciezka = " & ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplikfilename, False, False)

                                    'jeżeli plik istnieje to go kasuje
                                    If File.Exists(ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplik.NazwaPliku) Then
                                        Form_Status_Dodaj_Opis_Debug("Kasowanie istniejącego pliku z dysku...", False, "", False)
                                        ' An existing file with the same name is deleted before
                                        ' SaveTo, so a rerun replaces earlier exports.
                                        File.Delete(ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplik.NazwaPliku)
                                    End If
                                    If Czy_Zakladac_Foldery Then
                                        If Not Directory.Exists(ścieżka) Then
                                            Directory.CreateDirectory(ścieżka)
                                        End If
                                    End If
                                    Form_Status_Dodaj_Opis_Debug("Zapis pliku na dysk...", False, "", False)

                                    ' Example: folder "C:\D\", document 120, file 45, name
                                    ' "fv.pdf" gives "C:\D\120^45^fv.pdf".
                                    CDNdokplik.SaveTo(ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplik.NazwaPliku)
                                    If Czy_Kasowac_OBD Then
                                        Form_Status_Dodaj_Opis("Kasowanie plików archiwalnych dokumentu: " & CDNdok.NumerPelny & ", plików archiwalnych: " & CDNdok.PlikiArchiwalne.Count, False, "", False, False)
                                        CDNdokplik.DeleteAllArch()

                                        Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.KOSZ16x16 _
                                                                  , "Kasowanie plików archiwalnych dokumentu: " & CDNdok.NumerPelny & ", plików archiwalnych: " & CDNdok.PlikiArchiwalne.Count, False, False)
                                        Form_Status_Dodaj_Opis("Skasowano dokumenty: " & CDNdok.NumerPelny & ", plików archiwalnych: " & CDNdok.PlikiArchiwalne.Count, False, "", False, False)
                                        Czy_wart = True
                                    End If
                                End If
                            ElseIf CDNdokplikwsk.WBazie = 1 And CDNdokplikwsk.Archiwalny = 0 Then
                                'jeżeli jest w bazie i nie archiwalny to trzeba zapisać a dopiro potem go po prostu oznaczyć jako pliki archiwalny

                                Try
                                    Form_Status_Dodaj_Opis_Debug("Pobieranie załącznia o ID " & CDNdokplikwsk.ID, False, "", False)
                                    CDNdokplik = CDNdok.PlikiArchiwalne.Item(" DnP_DnPID = " & CDNdokplikwsk.ID)
                                    ' The original name is captured here, before the OLD_ rename,
                                    ' because the new record's name and path both use it.
                                    CDNdokplikfilename = CDNdokplik.NazwaPliku
                                    Form_Status_Dodaj_Opis("Zapisuję plik (" & ile & " z " & CDNdok.PlikiArchiwalne.Count & ") : " & ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplik.NazwaPliku, False, "", False, False)
                                    Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.STOPY_16x16 _
                                       , "Sciezka = " & ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplikfilename, False, False)

                                    'jeżeli plik istnieje to go kasuje
                                    If File.Exists(ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplik.NazwaPliku) Then
                                        Form_Status_Dodaj_Opis_Debug("Kasowanie istniejącego pliku z dysku...", False, "", False)
                                        File.Delete(ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplik.NazwaPliku)
                                    End If
                                    If Czy_Zakladac_Foldery Then
                                        If Not Directory.Exists(ścieżka) Then
                                            Directory.CreateDirectory(ścieżka)
                                        End If
                                    End If
                                    Form_Status_Dodaj_Opis_Debug("Zapis pliku na dysk...", False, "", False)

                                    CDNdokplik.SaveTo(ścieżka & CDNdok.ID & "^" & CDNdokplik.ID & "^" & CDNdokplik.NazwaPliku)
                                    CDNdokplik.NazwaPliku = "OLD_" & CDNdokplik.NazwaPliku
                                    CDNdokplik.Archiwalny = 1
                                    Form_Status_Dodaj_Opis_Debug("Zmieniono nazwę na OLD i ustawiono archiwalny.", False, "", False)
                                    ' ID and version are kept before DeleteAllArch so the new
                                    ' record can reuse them after the deletion.
                                    Dim idplik = CDNdokplik.ID
                                    Dim wersjaplik = CDNdokplik.Wersja
                                    If Czy_Kasowac_OBD Then
                                        Form_Status_Dodaj_Opis("Kasowanie plików archiwalnych dokumentu: " & CDNdok.NumerPelny & ", plików archiwalnych: " & CDNdok.PlikiArchiwalne.Count, False, "", False, False)
                                        CDNdokplik.DeleteAllArch()
                                        oo()
                                        Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.KOSZ16x16 _
                                                            , "Kasowanie plików archiwalnych dokumentu: " & CDNdok.NumerPelny & ", plików archiwalnych: " & CDNdok.PlikiArchiwalne.Count, False, False)

                                        Form_Status_Dodaj_Opis("Skasowano dokumenty: " & CDNdok.NumerPelny & ", plików archiwalnych: " & CDNdok.PlikiArchiwalne.Count, False, "", False, False)
                                    End If
                                    System.Windows.Forms.Application.DoEvents()
                                    'jeżeli tak to dodaj kolejny wpis z aktualnym plikiem: nazwa pliku,
                                    Form_Status_Dodaj_Opis_Debug("Dodaję nowy wpis o linku...", False, "", False)
                                    ' The new record has WBazie = 0 and FileMode = 1 and points at
                                    ' the same disk path just written. Example: version 2 on the
                                    ' old record gives 3 on the new one.
                                    Dim nowycdndokplik As OP_SEKLib.IDokNagPlik = CDNdok.PlikiArchiwalne.AddNew
                                    nowycdndokplik.UstawStempel()
                                    nowycdndokplik.DoNID = CDNdok.ID
                                    nowycdndokplik.FileMode = 1
                                    nowycdndokplik.WBazie = 0
                                    nowycdndokplik.Sciezka = ścieżka & CDNdok.ID & "^" & idplik & "^" & CDNdokplikfilename
                                    nowycdndokplik.LocalFileName = CDNdokplikfilename
                                    nowycdndokplik.NazwaPliku = CDNdokplikfilename
                                    nowycdndokplik.Wersja = wersjaplik + 1
                                    Czy_wart = True
                                Catch ex As Exception
                                    _Bledy_Obsluga_Komunikatow_Catch("#CBłąd - numer dokumentu " & CDNdok.NumerPelny & ": ", ex)
                                End Try
                            End If
                        Next
                        ' The session is saved once per document, after all its files, and only
                        ' when something changed.
                        If Czy_wart Then
                            Form_Status_Dodaj_Opis_Debug("Zapis sesjii...", False, "", False)
                            Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.Zapisz_do_Optimy_16x16, "Zapis do Optimy...", False, False)

                            sesjaDok.Save()
                            Form_Status_Dodaj_Opis_Debug("Kreowanie sesjii po zapisie...", False, "", False)
                            ' A new session replaces the saved one, so the next documents are
                            ' opened through it.
                            sesjaDok = JK_OPT_Login.CreateSession
                            JK_Reduktor_Pamieci.JK_Redukuj_Pamiec()
                            Czy_wart = False
                        End If
                    Catch ex As Exception
                        _Bledy_Obsluga_Komunikatow_Catch("#CBłąd - numer dokumentu " & CDNdok.NumerPelny & ": ", ex)
                    End Try
                End If
                ' Integer division equals real division only for multiples of 50. Example: 100
                ' gives 2 and 2.0, while 101 gives 2 and 2.02.
                If liczone \ 50 = liczone / 50 Then
                    Form_Status_Dodaj_Opis_Debug("Reduktor pamięci...", False, "", False)
                    JK_Reduktor_Pamieci.JK_Redukuj_Pamiec()
                End If
                ' The demo check runs after the current document is handled, so the loop stops
                ' once the counter passes 10.
                If _Czy_Wersja_Demo Then
                    If liczone > 10 Then
                        Form_Status_Dodaj_Opis("#CWersja DEMO eksportuje 10 dokumentów!", False, "", False, False)
                        Exit For
                    End If
                End If

            Next
        Catch ex As Exception
            oo()
            _Bledy_Obsluga_Komunikatow_Catch("#CBłąd! : ", ex)
        End Try
        ' This saves JK_OPT_Sesja from the start of the method, apart from the per-document
        ' sesjaDok saves. It runs even after an error caught above.
        JK_OPT_Sesja.Save()
        Form_Status_Dodaj_Opis_Debug("Koniec zapisu danych.", False, "", False)
        Form_Pusta_Module.TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Resources.META_ZIELONA_16x16, "Koniec zapisu danych.", False, False)
    End Sub

    ''' <summary>
    ''' Logs in with "KB;HA" and runs the export only on success. Wylogowanie runs in every case,
    ''' because any exception is reported and handled before it.
    ''' </summary>
    Public Sub Generuj_Dokumenty()
        Try
            Dim MyApp_Class As New CDNBase.ApplicationClass
            Dim Przywrocono_Parametry As Boolean = False
            If JK_CDN_Logowanie_OPT("KB;HA", Nothing, MyApp_Class, JK_OPT_Login, Przywrocono_Parametry, Nothing, False) Then Gen_Dok_OBD()
        Catch ex As Exception
            _Bledy_Obsluga_Komunikatow_Catch("Błąd: ", ex)
        End Try
        Wylogowanie(Nothing, False)
    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        Generuj_Dokumenty()
    End Sub

    Private Sub dod_OBD()
    End Sub

End Class
