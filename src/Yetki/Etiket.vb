' Holds label-printing permissions: a general entry at 0, stock and account printing, and
' definitions.
Imports System.ComponentModel

Namespace Yetki
Public Enum Etiket
    <Description("Etiket")>
    Etiket = 0
    <Description("Stok Etiket Yazdırma")>
    StokEtiketYazdirma = 1
    <Description("Cari Etiket Yazdırma")>
    CariEtiketYazdirma = 2
    ''' <summary>
    ''' The member name uses the dotless ı, so references must spell it exactly this way.
    ''' </summary>
    <Description("Etiket Tanımları")>
    Tanımlar = 3

End Enum
End Namespace
