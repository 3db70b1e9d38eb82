' Defines log event codes, each with a caption. Values are grouped by hundreds: 1 to 3 open the
' list, then come blocks at 100, 200, 300, 400 and 500. Numbering each block from its hundred
' leaves gaps for new codes without renumbering existing ones.
Imports System.ComponentModel

Namespace Enums

    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum UrtLogKonu

        <Description("Üretim Emri Oluşturuldu")> UretimEmriOlusturuldu = 1
        <Description("Üretim Emri Güncellendi")> UretimEmriGuncellendi = 2
        <Description("Üretim Emri Silindi")> UretimEmriSilindi = 3

        ''' <summary>
        ''' This block starts at 100 rather than 4, so the first group can grow into 4 to 99.
        ''' </summary>
        <Description("Üretim Emri Malzeme Eklendi")> UretimEmriMalzemeEklendi = 100
        <Description("Üretim Emri Malzeme Silindi")> UretimEmriMalzemeSilindi = 101

        <Description("Üretim Emri Reçete Eklendi")> UretimEmriReceteEklendi = 102
        <Description("Üretim Emri Reçete Silindi")> UretimEmriReceteSilindi = 103

        <Description("Üretim Emri Operasyon Yayınlandı")> UretimEmriOperasyonYayinlandi = 200
        <Description("Üretim Emri Operasyon Eklendi")> UretimEmriOperasyonEklendi = 201
        <Description("Üretim Emri Operasyon Silindi")> UretimEmriOperasyonSilindi = 202
        <Description("Üretim Emri Operasyon Kapatıldı")> UretimEmriOperasyonKapatildi = 203
        ''' <summary>
        ''' The identifier contains a dotted capital İ, so code must name it with that exact
        ''' character.
        ''' </summary>
        <Description("Üretim Emri Operasyon İptal Edildi")> UretimEmriOperasyonİptalEdildi = 204
        <Description("Üretim Emri Operasyon Yayından Kaldırıldı")> UretimEmriOperasyonYayindanKaldirildi = 205
        <Description("Üretim Emri Operasyon Kapama Geri Alındı")> UretimEmriOperasyonKapamaGeriAlindi = 206
        ''' <summary>
        ''' The identifier contains ü, and spelling it with u names no member.
        ''' </summary>
        <Description("Üretim Emri Operasyon Kapama Düzenlendi")> UretimEmriOperasyonKapamaDüzenlendi = 207
        <Description("Üretim Emri Operasyon Yazdırıldı")> UretimEmriOperasyonYazdirildi = 208

        <Description("Üretim Emri Depo Talebi Yayinlandı")> UretimEmriDepoTalebiYayinlandi = 300

        <Description("Üretim Emri Satınalma Talebi Yayinlandı")> UretimEmriSatinalmaTalebiYayinlandi = 400
        <Description("Üretim Emri Yeniden Satinalma Talebi Oluşturuldu")> UretimEmriYenidenSatinalmaTalebiOlusturuldu = 401

        <Description("Üretim Emri Reçete Kartı Oluşturuldu")> UretimEmriReceteKartiOlusturuldu = 500
        <Description("Üretim Emri Reçete Kartı Silindi")> UretimEmriReceteKartiSilindi = 501
        <Description("Üretim Emri Reçete Kartı Güncellendi")> UretimEmriReceteKartiGuncellendi = 502

    End Enum

End Namespace
