' Stand-in for the ERP's COM API (CDNTwrb1, CDNHlmn, CDNHeal): declarations of the members that only
' Form_Fiskal.Gen_Dok and the module GenerujDokumenty name. No job reaches that code, and nothing
' here does any work.
Namespace CDNTwrb1

    Public Class Towar
        Public Atrybuty As TwrAtrybuty
        Public Zalaczniki As CDNBase.ClientCollectionClass
    End Class

    Public Class TwrAtrybuty
        Inherits CDNBase.ClientCollectionClass
    End Class

    Public Class TwrAtrybut
        Public DefAtrybut As Object
        Public DABID As Integer
    End Class

    Public Class DaneBinarne
        Inherits CDNBase.ClientCollectionClass
    End Class

    Public Class DaneBinarneLink
        Public FileMode, TwrID, ID, Typ As Integer
        Public Sciezka, NazwaPliku, LocalFileName As String
    End Class

    Public Class DanaBinarna
        Public Sub PobierzWartoscEx(sciezka As String)
        End Sub
    End Class

End Namespace

Namespace CDNHlmn

    Public Class DokumentyHaMag
        Inherits CDNBase.ClientCollectionClass
    End Class

    Public Class DokumentHaMag
        Public Rodzaj, TypDokumentu, Bufor As Integer
        Public Podmiot, Platnik, FormaPlatnosci As Object
        Public Elementy As CDNBase.ClientCollectionClass
        Public DataSprzedazy As Date
        Public NumerPelny As String
    End Class

    Public Class ElementHaMagClass
        Public TowarKod, JM As String
        Public Ilosc As Double
    End Class

    Public Class MagazynClass
    End Class

End Namespace

Namespace CDNHeal

    Public Class Kategoria
    End Class

End Namespace
