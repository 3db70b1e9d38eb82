' Holds service-card permissions from 0 to 7, including view, delete, list, print and code change.
Imports System.ComponentModel

Namespace Yetki
Public Enum Hizmet
    <Description("Hizmet Yönetimi")>
    HizmetYonetimi = 0
    <Description("Yeni Hizmet Kartı")>
    YeniHizmetKarti = 1
    <Description("Eski Hizmet Kartı")>
    EskiHizmetKarti = 2
    <Description("Görüntüle")>
    Goruntule = 3
    <Description("Hizmet Kartı Sil")>
    HizmetKartiSil = 4
    <Description("Hizmet Kart Listesi")>
    HizmetKartListesi = 5
    <Description("Yazdır")>
    Yazdir = 6
    ''' <summary>
    ''' Code change has its own entry, separate from editing an old card (2).
    ''' </summary>
    <Description("Kod Değişikliği")>
    KodDegisikligi = 7

End Enum
End Namespace
