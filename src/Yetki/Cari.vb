Imports System.ComponentModel

Namespace Yetki
''' <summary>
''' Account card codes run 0-13 and document codes 100-105. Regular and potential accounts each have
''' their own create, edit, delete, list and view codes.
''' </summary>
Public Enum Cari
    ''' <summary>
    ''' As the enum's zero member, CariYonetimi is what a Cari field holds before anything is
    ''' assigned.
    ''' </summary>
    <Description("Cari Yönetimi")>
    CariYonetimi = 0
    ''' <summary>
    ''' Values 1-13 are written out explicitly, so moving a member in the source leaves its value
    ''' unchanged, while editing a number changes the integer it converts to.
    ''' </summary>
    <Description("Yeni Cari")>
    YeniCari = 1
    <Description("Yeni Potansiyel")>
    YeniPotansiyel = 2
    <Description("Cari Düzenleme")>
    CariDuzenleme = 3
    <Description("Potansiyel Düzenleme")>
    PotansiyelDuzenleme = 4
    <Description("Sil Cari")>
    SilCari = 5
    <Description("Sil Potansiyel")>
    SilPotansiyel = 6
    <Description("Cari Liste")>
    CariListe = 7
    <Description("Potansiyel Liste")>
    PotansiyelListe = 8
    <Description("Ekstre")>
    Ekstre = 9
    <Description("Görüntüle")>
    Goruntule = 10
    <Description("Görüntüle Potansiyel")>
    GoruntulePotansiyel = 11
    <Description("Detay Bilgi")>
    DetayBilgi = 12
    <Description("Kod Değişikliği")>
    KodDegisikligi = 13
    <Description("Yeni Fiş")>
    YeniFis = 100
    <Description("Fiş Düzenleme")>
    FisDuzenleme = 101
    <Description("Fiş Listesi")>
    FisListesi = 102
    ''' <summary>
    ''' Fisiptal is 103 here, the same name and number as in Banka, but the two members still belong
    ''' to different enum types.
    ''' </summary>
    <Description("Fiş İptal")>
    Fisiptal = 103
    <Description("Fiş Yazdır")>
    FisYazdir = 104
    <Description("Fiş Görüntüle")>
    FisGoruntule = 105

End Enum
End Namespace
