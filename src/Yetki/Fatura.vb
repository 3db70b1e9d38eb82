' Holds invoice permissions from 0 to 10. Separate entries cover integrated invoices, and two
' price-visibility entries apply to the slip list and the item list.
Imports System.ComponentModel

Namespace Yetki
Public Enum Fatura
    <Description("Fatura Yönetimi")>
    FaturaYonetimi = 0
    <Description("Yeni Fatura")>
    YeniFatura = 1
    <Description("Eski Fatura")>
    EskiFatura = 2
    ''' <summary>
    ''' Values 3 and 5 are the integrated counterparts of opening an old invoice (2) and cancelling
    ''' one (4).
    ''' </summary>
    <Description("Eski Entegreli Fatura")>
    EskiEntegreliFatura = 3
    <Description("Fatura İptal")>
    Faturaiptal = 4
    <Description("Entegre Fatura İptal")>
    EntegreFaturaiptal = 5
    <Description("Yazdır")>
    Yazdir = 6
    <Description("Fatura Listesi")>
    FaturaListesi = 7
    <Description("Görüntüle")>
    Goruntule = 8
    ''' <summary>
    ''' Values 9 and 10 control whether prices show in the slip list and the item list.
    ''' </summary>
    <Description("Fiş Listesi Fiyat Gör")>
    FisListesiFiyatGor = 9
    <Description("Kalem Listesi Fiyat Gör")>
    KalemListesiFiyatGor = 10
End Enum
End Namespace
