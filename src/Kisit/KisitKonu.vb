' Nested enums give each module its own numbering of list screens starting at 1, so equal values
' recur across modules and a value is only unique alongside its module.
Namespace Kisit
    Public Class KisitKonu
        ''' <summary>
        ''' Where a module has both, the card list is 1 and the slip list 2; single-list modules use
        ''' 1.
        ''' </summary>
        Enum Siparis
            FisListesi = 1
        End Enum

        Enum Stok
            KartListesi = 1
            FisListesi = 2
        End Enum

        Enum Depo
            KartListesi = 1
        End Enum

        Enum Teklif
            FisListesi = 1
        End Enum

        Enum İrsaliye
            FisListesi = 1
        End Enum

        Enum Fatura
            FisListesi = 1
        End Enum

        Enum Kasa
            KartListesi = 1
            FisListesi = 2
        End Enum

        Enum Banka
            KartListesi = 1
            FisListesi = 2
        End Enum

        Enum Parti
            KartListesi = 1
        End Enum

        Enum Cari
            KartListesi = 1
            FisListesi = 2
        End Enum

    End Class

End Namespace
