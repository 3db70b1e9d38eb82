Imports System.ComponentModel

Namespace Yetki
''' <summary>
''' Card actions use 0-6 and bank document actions use 100-107, so each range can grow without
''' reaching the other.
''' </summary>
Public Enum Banka
    ''' <summary>
    ''' Zero is the default of any Banka variable, so an unset value reads as BankaYonetimi. Each
    ''' Description text can be read back through DescriptionAttribute by reflection.
    ''' </summary>
    <Description("Banka Yönetimi")>
    BankaYonetimi = 0
    <Description("Yeni")>
    Yeni = 1
    <Description("Düzenleme")>
    Duzenleme = 2
    <Description("Kart Sil")>
    KartSil = 3
    <Description("Kart Listesi")>
    KartListesi = 4
    <Description("Görüntüle")>
    Goruntule = 5
    <Description("Ekstre")>
    Ekstre = 6


    ''' <summary>
    ''' Each document action has its own explicit number. The integrated edit and cancel actions
    ''' (102, 104) are separate values from the plain edit and cancel (101, 103).
    ''' </summary>
    <Description("Yeni Banka Fişi")>
    YeniBankaFisi = 100
    <Description("Banka Fişi Düzenle")>
    BankaFisiDuzenle = 101
    <Description("Entegreli Banka Fişi Düzenle")>
    EntegreliBankaFisiDuzenle = 102
    <Description("Fiş İptal")>
    Fisiptal = 103
    <Description("Entegre Fiş İptal")>
    EntegreFisiptal = 104
    <Description("Banka Fiş Listesi")>
    BankaFisListesi = 105
    <Description("Banka Fis Yazdır")>
    BankaFisYazdir = 106
    <Description("Banka Fişi Görüntüle")>
    BankaFisiGoruntule = 107
End Enum
End Namespace
