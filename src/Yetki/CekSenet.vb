Imports System.ComponentModel

Namespace Yetki
''' <summary>
''' Value 5 is not assigned, so Goruntule is 6. Document codes start at 100.
''' </summary>
Public Enum CekSenet
    ''' <summary>
    ''' Zero makes CekSenetYonetimi the default of any CekSenet variable.
    ''' </summary>
    <Description("Çek-Senet Yönetimi")>
    CekSenetYonetimi = 0
    <Description("Yeni Kart")>
    YeniKart = 1
    <Description("Eski Kart")>
    EskiKart = 2
    <Description("Kart Sil")>
    KartSil = 3
    <Description("Çek/Senet Listesi")>
    CekSenetListesi = 4
    <Description("Görüntüle")>
    Goruntule = 6

    <Description("Yeni Fiş")>
    YeniFis = 100
    <Description("Eski Fiş")>
    EskiFis = 101
    ''' <summary>
    ''' Fisiptal is 102 here, unlike 103 in Banka and Cari, so the same member name stands for a
    ''' different number in each enum.
    ''' </summary>
    <Description("Fiş İptal")>
    Fisiptal = 102
    <Description("Fiş Listesi")>
    FisListesi = 103
    <Description("Fiş Görüntüle")>
    FisGoruntule = 104
End Enum
End Namespace
