' Holds waybill permissions from 0 to 12. Integrated variants exist for opening and deleting,
' along with single and multiple invoicing and two price-visibility entries.
Imports System.ComponentModel

Namespace Yetki
Public Enum Irsaliye
    <Description("İrsaliye Yönetimi")>
    IrsaliyeYonetimi = 0
    ''' <summary>
    ''' Several member names begin with a lowercase i, such as Yeniirsaliye and irsaliyeSil.
    ''' References must match that casing in any comparison that is case sensitive.
    ''' </summary>
    <Description("Yeni İrsaliye")>
    Yeniirsaliye = 1
    <Description("Eski İrsaliye")>
    Eskiirsaliye = 2
    <Description("Eski Entegreli İrsaliye")>
    EskiEntegreliirsaliye = 3
    <Description("İrsaliye Sil")>
    irsaliyeSil = 4
    <Description("İrsaliye Sil Entegreli")>
    irsaliyeSilEntegreli = 5
    <Description("İrsaliye Listesi")>
    irsaliyeListesi = 6

    <Description("Görüntüle")>
    Goruntule = 7
    <Description("Yazdır")>
    Yazdir = 8
    ''' <summary>
    ''' Turning one waybill into an invoice (9) and turning several at once (10) are granted
    ''' separately.
    ''' </summary>
    <Description("Tekli Faturalaştırma")>
    TekliFaturalastirma = 9
    <Description("Çoklu Faturalaştırma")>
    CokluFaturalastirma = 10
    ''' <summary>
    ''' Values 11 and 12 match the price-visibility pair in Fatura, but there they are 9 and 10.
    ''' </summary>
    <Description("Fiş Listesi Fiyat Gör")>
    FisListesiFiyatGor = 11
    <Description("Kalem Listesi Fiyat Gör")>
    KalemListesiFiyatGor = 12
End Enum
End Namespace
