' Kinds numbered 1 to 3, so zero names no member. The number leads each caption.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum KodTipi
        <Description("1- Stok Kartı")> StokKarti = 1
        <Description("2- Hizmet Kartı")> HizmetKarti = 2
        <Description("3- Açıklama")> Aciklama = 3
    End Enum

End Namespace
