' Two kinds starting at 1, and each caption repeats its number.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum KodTipiBank

        <Description("1- Cari")>
        Cari = 1

        <Description("2- Kasa")>
        Kasa = 2

    End Enum

End Namespace
