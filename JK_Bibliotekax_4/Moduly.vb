Imports System.Configuration
Imports System.Security.Cryptography
Imports Microsoft.Win32

''' <summary>
''' The program's settings, one registry key for each program under HKCU\Software.
''' </summary>
Public Module JK_Rejestry

    Private Function Klucz() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\" & Application.ProductName)
    End Function

    Public Sub Rejestr_Zapisz(nazwa As String, wartosc As Object, b As Boolean)
        Using klucz_programu = Klucz()
            klucz_programu.SetValue(nazwa, wartosc)
        End Using
    End Sub

    ''' <summary>
    ''' The stored value, or "" when there is none.
    ''' </summary>
    Public Function Rejestr_Odczytaj(nazwa As String, b As Boolean) As Object
        Using klucz_programu = Klucz()
            Return klucz_programu.GetValue(nazwa, "")
        End Using
    End Function

End Module

Public Module JK_Module1

    Public _Wspolpraca_Z_Optima As Boolean
    Public _Sprawdzac_Wersje As Boolean
    Public MyApp_Par_Dodatkowe As New JK_Struktury.MyApp_Par_Dodatkowe_Class
    Private Polaczenie As DbConnection

    ''' <summary>
    ''' Opens the "Optima" connection of the config file. okno.Tag tells whether it opened; when it
    ''' did not and pokazBlad is set, a message box says why.
    ''' </summary>
    Public Sub Ustal_Connection(okno As Form, pokazBlad As Boolean, moduly As String, b As Boolean)
        Try
            Dim wpis = ConfigurationManager.ConnectionStrings("Optima")
            Polaczenie = DbProviderFactories.GetFactory(wpis.ProviderName).CreateConnection()
            Polaczenie.ConnectionString = wpis.ConnectionString
            Polaczenie.Open()
            okno.Tag = True
        Catch ex As Exception
            okno.Tag = False
            If pokazBlad Then MessageBox.Show("Brak połączenia z bazą danych: " & ex.Message, okno.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Function Tabela_Select(kolumny As String, tabela As String, warunek As String, sortowanie As String, b As Boolean, i As Integer) As DataTable
        Dim polecenie = Polaczenie.CreateCommand()
        polecenie.CommandText = "SELECT " & kolumny & " FROM " & tabela &
            If(warunek.Trim = "", "", " WHERE " & warunek) & If(sortowanie.Trim = "", "", " ORDER BY " & sortowanie)
        Dim wynik As New DataTable
        Using czytnik = polecenie.ExecuteReader()
            wynik.Load(czytnik)
        End Using
        Return wynik
    End Function

End Module

Public Module Module_JK_Licencja

    Public _Czy_Wersja_Demo As Boolean = True

End Module

Public Module JK_Module_Optima

    Public JK_OPT_Login As CDNBase.Login
    Public JK_OPT_Sesja As CDNBase.AdoSession
    Private JK_OPT_Aplikacja As CDNBase.Application

    ''' <summary>
    ''' Logs in through aplikacja; on failure says why in the status window and gives False.
    ''' </summary>
    Public Function JK_CDN_Logowanie_OPT(moduly As String, operatorNazwa As String, ByRef aplikacja As CDNBase.Application, ByRef login As CDNBase.Login,
                                         ByRef przywrocono As Boolean, haslo As String, b As Boolean) As Boolean
        Try
            login = aplikacja.Login(operatorNazwa, haslo, moduly)
            JK_OPT_Aplikacja = aplikacja
            Return True
        Catch ex As Exception
            _Bledy_Obsluga_Komunikatow_Catch("Błąd logowania: ", ex)
            Return False
        End Try
    End Function

    Public Sub Wylogowanie(aplikacja As CDNBase.Application, b As Boolean)
        If aplikacja Is Nothing Then aplikacja = JK_OPT_Aplikacja
        If aplikacja IsNot Nothing Then aplikacja.Logout()
        JK_OPT_Aplikacja = Nothing
        JK_OPT_Login = Nothing
        JK_OPT_Sesja = Nothing
    End Sub

End Module

Public Module JK_Funkcje_Graficzne

    Public Enum _Tlo
        Czerwone
    End Enum

    Public Enum _Ikona
        Blad
    End Enum

    ''' <summary>
    ''' Shows tekst and the error's message as a red line of the status window.
    ''' </summary>
    Public Sub _Bledy_Obsluga_Komunikatow_Catch(tekst As String, ex As Exception, Optional tlo As _Tlo = _Tlo.Czerwone, Optional ikona As _Ikona = _Ikona.Blad)
        If Not tekst.StartsWith("#C") Then tekst = "#C" & tekst
        Form_Status_Dodaj_Opis(tekst & ex.Message, False, "", False, False)
    End Sub

End Module

Public Module Module_JK_Funkcje

    Public Function JK_LastChar(tekst As String, znak As String) As String
        Return If(tekst.EndsWith(znak), tekst, tekst & znak)
    End Function

    ''' <summary>
    ''' Encrypts tekst (AES with a key made from klucz, as Base64). Only encrypting is written.
    ''' </summary>
    Public Function JK_Kr(tekst As String, szyfruj As Boolean, klucz As String) As String
        If Not szyfruj Then Throw New NotSupportedException()
        Using aes As Aes = Aes.Create(), skrot = SHA256.Create()
            aes.Key = skrot.ComputeHash(Text.Encoding.UTF8.GetBytes(klucz))
            aes.IV = New Byte(15) {}
            Dim dane = Text.Encoding.UTF8.GetBytes(tekst)
            Return Convert.ToBase64String(aes.CreateEncryptor().TransformFinalBlock(dane, 0, dane.Length))
        End Using
    End Function

    ''' <summary>
    ''' Lets the windows handle their waiting events.
    ''' </summary>
    Public Sub oo()
        Application.DoEvents()
    End Sub

End Module

Public Module Module_LOG

    ''' <summary>
    ''' Adds a dated line to the log file plik (by default one a day) in the folder of the setting
    ''' nazwaParametru.
    ''' </summary>
    Public Sub LOG_Zapisz_do_LOGu(tekst As String, plik As String, nazwaParametru As String)
        If plik = "" Then plik = "LOG_" & Format(Now, "yyyy-MM-dd") & ".txt"
        File.AppendAllText(JK_LastChar(JK_Rejestry.Rejestr_Odczytaj(nazwaParametru, False).ToString.Trim, "\") & plik,
                           Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & tekst & vbCrLf)
    End Sub

End Module

Public Module JK_Reduktor_Pamieci

    Public Sub JK_Redukuj_Pamiec()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

End Module
