' Holds the permission entries for vehicle management and for the visitor entry-and-exit module,
' each with a Turkish display label. Vehicle entries run contiguously from 0 to 65, and visitor
' entries start at 1000. Every value is set explicitly, so adding a member means choosing an
' unused number. Reusing a number would make two members equal.
Imports System.ComponentModel

Namespace Yetki
''' <summary>
''' Value 0 names the vehicle module as a whole, and each later value names one action on one kind
''' of record.
''' </summary>
Public Enum Arac
    <Description("Araç Yönetimi")>
    AracYonetimi = 0
    ''' <summary>
    ''' Vehicle card actions take 1-8: add, delete, list, print, view, edit, export and record-info
    ''' view.
    ''' </summary>
    <Description("Araç Ekle")>
    AracEkle = 1
    <Description("Araç Sil")>
    AracSil = 2
    <Description("Araç Liste")>
    AracListe = 3
    <Description("Araç Yazdır")>
    AracYazdir = 4
    <Description("Araç Görüntüleme")>
    AracGoruntuleme = 5
    <Description("Araç Düzenle")>
    AracDuzenle = 6
    <Description("Araç Dışa Aktar")>
    AracDisaAktar = 7
    <Description("Araç Kayıt Bilgisi Görüntüle")>
    AracKayitBilgisiGoruntule = 8

    ''' <summary>
    ''' Driver actions at 9-16 repeat the same eight actions in the same order, so a driver value is
    ''' the vehicle value plus 8. For example, SoforDuzenle is 6 + 8 = 14.
    ''' </summary>
    <Description("Şoför Ekle")>
    SoforEkle = 9
    <Description("Şoför Sil")>
    SoforSil = 10
    <Description("Şoför Liste")>
    SoforListe = 11
    <Description("Şoför Yazdır")>
    SoforYazdir = 12
    <Description("Şoför Görüntüleme")>
    SoforGoruntuleme = 13
    <Description("Şoför Düzenle")>
    SoforDuzenle = 14
    <Description("Şoför Dışa Aktar")>
    SoforDisaAktar = 15
    <Description("Şoför Kayıt Bilgisi Görüntüle")>
    SoforKayitBilgisiGoruntule = 16

    ''' <summary>
    ''' Trip actions at 17-24 follow the same order for the first seven.
    ''' </summary>
    <Description("Araç Sefer Ekle")>
    AracSeferEkle = 17
    <Description("Araç Sefer Sil")>
    AracSeferSil = 18
    <Description("Araç Sefer Liste")>
    AracSeferListe = 19
    <Description("Araç Sefer Yazdır")>
    AracSeferYazdir = 20
    <Description("Araç Sefer Görüntüleme")>
    AracSeferGoruntuleme = 21
    <Description("Araç Sefer Düzenle")>
    AracSeferDuzenle = 22
    <Description("Araç Sefer Dışa Aktar")>
    AracSeferDisaAktar = 23
    ''' <summary>
    ''' The eighth trip action is the return operation, not record-info view.
    ''' </summary>
    <Description("Araç Sefer Dönüş İşlemi")>
    AracSeferDonusIslemi = 24

    ''' <summary>
    ''' Policy actions at 25-30 have no print entry.
    ''' </summary>
    <Description("Araç Poliçe Ekle")>
    AracPoliceEkle = 25
    <Description("Araç Poliçe Sil")>
    AracPoliceSil = 26
    <Description("Araç Poliçe Liste")>
    AracPoliceListe = 27
    <Description("Araç Poliçe Görüntüleme")>
    AracPoliceGoruntuleme = 28
    <Description("Araç Poliçe Düzenle")>
    AracPoliceDuzenle = 29
    <Description("Araç Poliçe Dışa Aktar")>
    AracPoliceDisaAktar = 30

    ''' <summary>
    ''' MTV actions at 31-36 use the same six-action order as policies.
    ''' </summary>
    <Description("Araç MTV Ekle")>
    AracMtvEkle = 31
    <Description("Araç MTV Sil")>
    AracMtvSil = 32
    <Description("Araç MTV Liste")>
    AracMtvListe = 33
    <Description("Araç MTV Görüntüleme")>
    AracMtvGoruntuleme = 34
    <Description("Araç MTV Düzenle")>
    AracMtvDuzenle = 35
    <Description("Araç MTV Dışa Aktar")>
    AracMtvDisaAktar = 36

    ''' <summary>
    ''' Traffic fine actions at 37-42 drop list, and print comes after edit.
    ''' </summary>
    <Description("Araç Trafik Cezası Ekle")>
    AracCezaEkle = 37
    <Description("Araç Trafik Cezası Sil")>
    AracCezaSil = 38
    <Description("Araç Trafik Cezası Görüntüleme")>
    AracCezaGoruntuleme = 39
    <Description("Araç Trafik Cezası Düzenle")>
    AracCezaDuzenle = 40
    <Description("Araç Trafik Cezası Yazdır")>
    AracCezaYazdir = 41
    <Description("Araç Trafik Cezası Dışa Aktar")>
    AracCezaDisaAktar = 42

    ''' <summary>
    ''' Inspection actions at 43-48 keep the fine block's order.
    ''' </summary>
    <Description("Araç Muayene Ekle")>
    AracMuayeneEkle = 43
    <Description("Araç Muayene Sil")>
    AracMuayeneSil = 44
    <Description("Araç Muayene Görüntüleme")>
    AracMuayeneGoruntuleme = 45
    <Description("Araç Muayene Düzenle")>
    AracMuayeneDuzenle = 46
    <Description("Araç Muayene Yazdır")>
    AracMuayeneYazdir = 47
    <Description("Araç Muayene Dışa Aktar")>
    AracMuayeneDisaAktar = 48

    ''' <summary>
    ''' Maintenance actions at 49-54 follow the same order again.
    ''' </summary>
    <Description("Araç Bakım Ekle")>
    AracBakimEkle = 49
    <Description("Araç Bakım Sil")>
    AracBakimSil = 50
    <Description("Araç Bakım Görüntüleme")>
    AracBakimGoruntuleme = 51
    <Description("Araç Bakım Düzenle")>
    AracBakimDuzenle = 52
    <Description("Araç Bakım Yazdır")>
    AracBakimYazdir = 53
    <Description("Araç Bakım Dışa Aktar")>
    AracBakimDisaAktar = 54

    ''' <summary>
    ''' Document actions at 55-59 have neither list nor print.
    ''' </summary>
    <Description("Araç Doküman Ekle")>
    AracDokumanEkle = 55
    <Description("Araç Doküman Sil")>
    AracDokumanSil = 56
    <Description("Araç Doküman Görüntüleme")>
    AracDokumanGoruntuleme = 57
    <Description("Araç Doküman Düzenle")>
    AracDokumanDuzenle = 58
    <Description("Araç Doküman Dışa Aktar")>
    AracDokumanDisaAktar = 59

    ''' <summary>
    ''' Photo actions at 60-62 are add, delete and view only.
    ''' </summary>
    <Description("Araç Fotoğraf Ekle")>
    AracFotografEkle = 60
    <Description("Araç Fotoğraf Sil")>
    AracFotografSil = 61
    <Description("Araç Fotoğraf Görüntüleme")>
    AracFotografGoruntuleme = 62

    ''' <summary>
    ''' General parameters have view (63) and edit (64), and 65 covers definitions. Values 66 to 999
    ''' are unused.
    ''' </summary>
    <Description("Araç Genel Parametre Görüntüleme")>
    AracGenelParametreGoruntuleme = 63
    <Description("Araç Genel Parametre Düzenle")>
    AracGenelParametreDuzenle = 64
    <Description("Araç Tanımları")>
    AracTanim = 65

    '===============Misafir==================
    <Description("Misafir / Araç Giriş Çıkış Yönetimi")>
    MisafirYonetimi = 1000
    ''' <summary>
    ''' The visitor block starts at 1000 with its module entry, and list, view and export follow at
    ''' 1001-1003.
    ''' </summary>
    <Description("Misafir / Araç Giriş Çıkış Liste")>
    MisafirListe = 1001
    <Description("Misafir / Araç Giriş Çıkış Görüntüleme")>
    MisafirGoruntuleme = 1002
    <Description("Misafir / Araç Giriş Çıkış Dışa Aktar")>
    MisafirDisaAktar = 1003
    ''' <summary>
    ''' Pedestrian visitors take 1004-1006 in the order entry, edit, exit.
    ''' </summary>
    <Description("Yaya Misafir Giriş Ekle")>
    MisafirYayaGirisEkle = 1004
    <Description("Yaya Misafir Kaydı Düzenle")>
    MisafirYayaDuzenle = 1005
    <Description("Yaya Misafir Çıkış Yap")>
    MisafirYayaCikisYap = 1006
    ''' <summary>
    ''' Visitors with a vehicle repeat that order at 1007-1009, so each is the pedestrian value plus
    ''' 3.
    ''' </summary>
    <Description("Araçlı Misafir Giriş Ekle")>
    MisafirAracGirisEkle = 1007
    <Description("Araçlı Misafir Kaydı Düzenle")>
    MisafirAracDuzenle = 1008
    <Description("Araçlı Misafir Çıkış Yap")>
    MisafirAracCikisYap = 1009
End Enum
End Namespace
