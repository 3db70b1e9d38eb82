' Holds the warehouse permissions. Card-level entries run 0 to 8, from the module entry through
' definitions and print, and warehouse slip entries sit apart at 101 and 102.
Imports System.ComponentModel

Namespace Yetki
Public Enum Depo
    <Description("Depo Yönetimi")>
    DepoYonetimi = 0
    <Description("Yeni Depo")>
    YeniDepo = 1
    <Description("Eski Depo")>
    EskiDepo = 2
    <Description("Depo Sil")>
    DepoSil = 3
    <Description("Depo Listesi")>
    DepoListesi = 4
    <Description("Depo Bakiye Listesi")>
    DepoBakiyeListesi = 5
    <Description("Görüntüle")>
    Goruntule = 6
    <Description("Depo Tanımları")>
    DepoTanimlari = 7
    <Description("Yazdır")>
    Yazdir = 8

    ''' <summary>
    ''' Slip entries start at 101, so values 9 to 100 are unused.
    ''' </summary>
    <Description("Yeni Depo Fişi")>
    YeniDepoFisi = 101
    <Description("Depo Fiş Listesi")>
    DepoFisListesi = 102

End Enum
End Namespace
