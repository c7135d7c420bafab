' Stand-in for the ERP's COM API: its reach into the ERP's database, here the local database of
' App.config's "Optima" connection string (the one the program itself opens).
Imports System.Configuration

Friend Module Baza

    Friend Function Polacz() As DbConnection
        Dim wpis = ConfigurationManager.ConnectionStrings("Optima")
        Dim polaczenie = DbProviderFactories.GetFactory(wpis.ProviderName).CreateConnection()
        polaczenie.ConnectionString = wpis.ConnectionString
        polaczenie.Open()
        Return polaczenie
    End Function

    ''' <summary>
    ''' A command for sql on polaczenie; the values go in as the parameters @p0, @p1, ...
    ''' </summary>
    Friend Function Polecenie(polaczenie As DbConnection, sql As String, ParamArray wartosci() As Object) As DbCommand
        Dim komenda = polaczenie.CreateCommand()
        komenda.CommandText = sql
        For i = 0 To wartosci.Length - 1
            Dim parametr = komenda.CreateParameter()
            parametr.ParameterName = "p" & i
            parametr.Value = If(wartosci(i), DBNull.Value)
            komenda.Parameters.Add(parametr)
        Next
        Return komenda
    End Function

    Friend Function Tabela(sql As String, ParamArray wartosci() As Object) As DataTable
        Using polaczenie = Polacz(), czytnik = Polecenie(polaczenie, sql, wartosci).ExecuteReader()
            Dim wynik As New DataTable
            wynik.Load(czytnik)
            Return wynik
        End Using
    End Function

End Module
