' Defines the fixed code sets the program compares against and stores: module numbers, workflow
' states for purchasing, service, routes, reconciliation and work orders, per-module log event
' kinds, and small option switches. Most members carry a Turkish caption in a
' System.ComponentModel.Description attribute, which reflection can read to show text instead of
' the member name; the enums without it can only be shown by name. A member with a written value
' keeps that integer whatever the order; elsewhere the language counts on by one from 0 or from
' the previous written value, so inserting a member mid-list renumbers the ones after it. The
' types hold no state.
Imports DevExpress.XtraPivotGrid
Namespace Enums
''' <summary>
''' Four codes written out as 0 to 3, so reordering the members cannot change their numbers; Data,
''' being 0, is the value any unset variable of this type holds.
''' </summary>
Public Enum SourceTypeData
    Data = 0
    PivotGrid = 1
    All = 2
    Custom = 3
End Enum

''' <summary>
''' Information is 0 and Question is 1 by implicit numbering; no captions are attached, so a display
''' of this type shows the member names.
''' </summary>
Public Enum MessageType
    Information = 0
    Question = 1
End Enum

    ''' <summary>
    ''' The single member is pinned to 1, so the value 0 that an unset variable of this type holds
    ''' names no member and prints as the digit 0.
    ''' </summary>
    Public Enum CariGenel
        <System.ComponentModel.Description("İlk Numune Kontrolü")>
        IlkNumuneKontrolu = 1
    End Enum

    ''' <summary>
    ''' Implicitly numbered from Yok at 0, so Yok is also what an unset variable of this type holds;
    ''' the other two follow as 1 and 2, and inserting a member ahead of them would shift their
    ''' numbers.
    ''' </summary>
    Public Enum EnumsEntegrator
        Yok
        Edm
        Uyumsoft
    End Enum

    ''' <summary>
    ''' Implicitly numbered 0 to 3 in the order written: department approval 0, human resources
    ''' approval 1, general manager approval 2 and rejected 3; nothing in the type orders or links
    ''' the steps.
    ''' </summary>
    Public Enum IKIzinState
        <System.ComponentModel.Description("Bölüm Amiri Onayı")>
        BolumOnayBekliyor
        <System.ComponentModel.Description("İnsan Kaynakları Onayı")>
        IKOnayBekliyor
        <System.ComponentModel.Description("Genel Müdür Onayı")>
        GmOnayBekliyor
        <System.ComponentModel.Description("Red Edildi")>
        RedEdildi
    End Enum

    ''' <summary>
    ''' Like CariGenel, its only member is pinned to 1 and 0 names nothing.
    ''' </summary>
    Public Enum StokGenel
        <System.ComponentModel.Description("Depo")>
        Depo = 1
    End Enum

    ''' <summary>
    ''' Sql is 0 and Windows is 1; with no captions, any list of this type shows the member names.
    ''' </summary>
    Public Enum ConnectionType
        Sql
        Windows
    End Enum

    ''' <summary>
    ''' Every member has a written number and the numbers are sparse: 1 to 7, 15, 17, 18, 25, 35,
    ''' 38, 39, 41, 43, then 100 to 110, 119 to 143, 901, 1001 to 1004 and 2000 to 2001. Each module
    ''' keeps its code when members are added or moved, but a new member needs an unused number,
    ''' because a repeated number creates an alias of an existing member rather than an error.
    ''' </summary>
    Public Enum Moduller
        <System.ComponentModel.Description("Ürün")>
        Stok = 1
        <System.ComponentModel.Description("Cari")>
        Cari = 2
        <System.ComponentModel.Description("Fatura")>
        Fatura = 3
        <System.ComponentModel.Description("Muhasebe")>
        Muhasebe = 4
        <System.ComponentModel.Description("Çek-Senet")>
        CekSenet = 5
        <System.ComponentModel.Description("İrsaliye")>
        Irsaliye = 6
        <System.ComponentModel.Description("Üretim")>
        Uretim = 7
        ''' <summary>
        ''' Depo is 15 here but 1 in StokGenel; the two types are distinct, so the same caption does
        ''' not mean the same number.
        ''' </summary>
        <System.ComponentModel.Description("Depo")>
        Depo = 15
        <System.ComponentModel.Description("Sipariş")>
        Siparis = 17
        <System.ComponentModel.Description("Demirbaş")>
        Demirbas = 18
        <System.ComponentModel.Description("E-Fatura")>
        EFatura = 25
        <System.ComponentModel.Description("E-İrsaliye")>
        EIrsaliye = 35
        <System.ComponentModel.Description("Kasa")>
        Kasa = 38
        <System.ComponentModel.Description("Banka")>
        Banka = 39
        ''' <summary>
        ''' The member name and its caption disagree: code uses Fatura2 with the value 41, while the
        ''' caption read from the attribute is Hizmet.
        ''' </summary>
        <System.ComponentModel.Description("Hizmet")>
        Fatura2 = 41
        ''' <summary>
        ''' SatinAlma (43) shares its number with PrileZo below, so converting 43 back to a name
        ''' with ToString or Enum.GetName may give either name; compare these two by value, never by
        ''' their name text.
        ''' </summary>
        <System.ComponentModel.Description("Satınalma")>
        SatinAlma = 43
        ''' <summary>
        ''' The module the potential-customer cards (SATKART) are filed under: the same number as
        ''' SatinAlma, which ManageCRM treats as the potential customer.
        ''' </summary>
        <System.ComponentModel.Description("Satınalma")>
        PrileZo = SatinAlma
        ''' <summary>
        ''' The module of an activity, and of its related row, that no other module owns.
        ''' </summary>
        <System.ComponentModel.Description("Genel")>
        GenelModul = 100
        ''' <summary>
        ''' From Teklif the values run 101 to 110 one apart and then jump to 119, so the integers
        ''' 111 to 118 have no member and cast to an unnamed value.
        ''' </summary>
        <System.ComponentModel.Description("Teklif")>
        Teklif = 101
        <System.ComponentModel.Description("Planlama Teklifi")>
        TeklifPLanlama = 102
        <System.ComponentModel.Description("Crm")>
        Crm = 103
        <System.ComponentModel.Description("Depo Talep")>
        DepoTalep = 104
        <System.ComponentModel.Description("Müşteri Talep")>
        MusteriTalep = 105
        <System.ComponentModel.Description("Satınalma Teklifi")>
        TeklifSatinAlma = 106
        <System.ComponentModel.Description("Takım Teklifi")>
        TeklifTakim = 107
        <System.ComponentModel.Description("Ağırlık Teklifi")>
        TeklifAgirlik = 108
        <System.ComponentModel.Description("Depo Ürun Kabul")>
        DepoMalKabul = 109
        <System.ComponentModel.Description("Teklif Maliyet")>
        TeklifMaliyet = 110
        <System.ComponentModel.Description("Mağaza Yönetimi")>
        HizliSatis = 119
        <System.ComponentModel.Description("Araç")>
        Arac = 120
        <System.ComponentModel.Description("Personel")>
        Personel = 121
        <System.ComponentModel.Description("Kalite")>
        Kalite = 122
        <System.ComponentModel.Description("MRP")>
        MRP = 123
        <System.ComponentModel.Description("Servis")>
        Servis = 124
        <System.ComponentModel.Description("Servis Teklifi")>
        TeklifServis = 125
        <System.ComponentModel.Description("Revizyon")>
        Revizyon = 126
        <System.ComponentModel.Description("Finans")>
        Finans = 127
        <System.ComponentModel.Description("İşe Alım")>
        IseAlim = 128
        <System.ComponentModel.Description("Puantaj")>
        Puantaj = 129
        <System.ComponentModel.Description("Yerlesim Analizi")>
        YerlesimAnalizi = 130
        <System.ComponentModel.Description("Nestning")>
        Nestning = 131
        <System.ComponentModel.Description("Etiket")>
        Etiket = 132
        <System.ComponentModel.Description("PDKS")>
        PDKS = 133
        <System.ComponentModel.Description("Kalite Isıl Islem")>
        KaliteIsilIslem = 134
        <System.ComponentModel.Description("Sevkiyat")>
        Sevkiyat = 135
        <System.ComponentModel.Description("Parti")>
        Parti = 136
        <System.ComponentModel.Description("Fuar")>
        Fuar = 137
        <System.ComponentModel.Description("İş Zekası")>
        IsZekasi = 138
        <System.ComponentModel.Description("Online Mutabakat")>
        OnlineMutabakat = 139
        <System.ComponentModel.Description("Kurumsal Raporlama")>
        KurumsalRaporlama = 140
        <System.ComponentModel.Description("Rota")>
        Rota = 141
        <System.ComponentModel.Description("Maliyet")>
        Maliyet = 142
        <System.ComponentModel.Description("Bildirim")>
        Bildirim = 143
        ''' <summary>
        ''' The members from here to the end sit in their own blocks, 901, 1001 to 1004 and 2000 to
        ''' 2001, apart from the general 100 range.
        ''' </summary>
        <System.ComponentModel.Description("Sipariş Bildirim")>
        SiparisBildirim = 901
        <System.ComponentModel.Description("Teklif Solvavia")>
        TeklifSolvavia = 1001
        <System.ComponentModel.Description("Melrato Servis")>
        MelratoServis = 1002
        <System.ComponentModel.Description("Teklif Obredex")>
        ObredexTeklif = 1003
        <System.ComponentModel.Description("MAG Teknik Servis")>
        MAGTeknikServis = 1004
        <System.ComponentModel.Description("Dizayn")>
        Dizayn = 2000
        <System.ComponentModel.Description("Layout")>
        Layout = 2001
    End Enum

    ''' <summary>
    ''' Hata is 0 and Bilgi is 1, so an unset variable of this type holds Hata.
    ''' </summary>
    Public Enum MsgStyle
        Hata
        Bilgi
    End Enum

    ''' <summary>
    ''' Pinned to 1, 2 and 3, and each caption starts with its own number; 3 is a member of its own
    ''' that stands for both kinds, not a combination tested bit by bit, since the type has no Flags
    ''' attribute.
    ''' </summary>
    Public Enum ReceteType
        <System.ComponentModel.Description("1-Mamül")>
        Mamul = 1
        <System.ComponentModel.Description("2-Yarı Mamül")>
        YariMamul = 2

        <System.ComponentModel.Description("3-Mamül/Yarı Mamül")>
        MamulYariMamul = 3
    End Enum

    ''' <summary>
    ''' Only Tumu and TalepOnayBekliyor are pinned, at -1 and 0; the rest count on from 0:
    ''' TeklifHazirlanacak 1, TalepRedEdildi 2, TeklifFiyatBekliyor 3, TeklifOnayBekliyor 4,
    ''' SiparisHazirlanacak 5, SevkiyatBekliyor 6, TeklifRedEdildi 7, TeslimatBekliyor 8,
    ''' TeslimAlindi 9, TalepIptal 10, KismiTeslimAlindi 11, TalepGuncellendi 12. Tumu is the only
    ''' negative value.
    ''' </summary>
    Public Enum SatinAlmaDurum
        <System.ComponentModel.Description("Tümü")>
        Tumu = -1
        <System.ComponentModel.Description("Talep Onay Bekliyor")>
        TalepOnayBekliyor = 0
        <System.ComponentModel.Description("Teklif Hazırlanacak")>
        TeklifHazirlanacak
        <System.ComponentModel.Description("Talep Red Edildi")>
        TalepRedEdildi
        <System.ComponentModel.Description("Teklif Fiyat Bekliyor")>
        TeklifFiyatBekliyor
        <System.ComponentModel.Description("Teklif Onay Bekliyor")>
        TeklifOnayBekliyor
        <System.ComponentModel.Description("Sipariş Hazırlanacak")>
        SiparisHazirlanacak
        <System.ComponentModel.Description("Sevkiyat Bekliyor")>
        SevkiyatBekliyor
        <System.ComponentModel.Description("Teklif Red Edildi")>
        TeklifRedEdildi
        <System.ComponentModel.Description("Teslimat Bekliyor")>
        TeslimatBekliyor
        <System.ComponentModel.Description("Teslim Alındı")>
        TeslimAlindi
        <System.ComponentModel.Description("Talep İptal Edildi")>
        TalepIptal
        <System.ComponentModel.Description("Kısmi Teslim Alındı")>
        KismiTeslimAlindi
        <System.ComponentModel.Description("Talep Güncellendi")>
        TalepGuncellendi
    End Enum

    ''' <summary>
    ''' Counts from 0 to 10 in the order written. Several names match SatinAlmaDurum but not all
    ''' numbers do: TeklifOnayBekliyor is 5 here and 4 there, while TalepRedEdildi 2,
    ''' TeklifRedEdildi 7, TeslimAlindi 9 and TalepIptal 10 agree, so casting a value from one type
    ''' to the other keeps the number, not the meaning.
    ''' </summary>
    Public Enum SatinAlmaTalepleri
        <System.ComponentModel.Description("Talep Oluşturuldu")>
        TalepOlusturuldu = 0
        <System.ComponentModel.Description("Talep Onaylandi")>
        TalepOnaylandi
        <System.ComponentModel.Description("Talep Red Edildi")>
        TalepRedEdildi
        <System.ComponentModel.Description("Teklif Hazırlandı")>
        TeklifHazirlandi
        <System.ComponentModel.Description("Teklif Fiyat Alındı")>
        TeklifFiyatAlindi
        <System.ComponentModel.Description("Teklif Onay Bekliyor")>
        TeklifOnayBekliyor
        <System.ComponentModel.Description("Teklif Onaylandı")>
        TeklifOnaylandi
        <System.ComponentModel.Description("Teklif Red Edildi")>
        TeklifRedEdildi
        <System.ComponentModel.Description("Sipariş Verildi")>
        SiparisVerildi
        <System.ComponentModel.Description("Teslim Alındı")>
        TeslimAlindi
        <System.ComponentModel.Description("Talep İptal Edildi")>
        TalepIptal
    End Enum

    Public Enum SatinAlmaTalepKalan
        <System.ComponentModel.Description("Talep Oluştur")>
        TalepAc = 0
        <System.ComponentModel.Description("Talep Kapalı")>
        TalepKapali = 1

    End Enum

    ''' <summary>
    ''' Pinned to 0, 1 and 2 with Bekliyor at 0, so an unset variable of this type reads as still
    ''' waiting.
    ''' </summary>
    Public Enum TeklifOnayDurum
        <System.ComponentModel.Description("Onay / Red Bekliyor")>
        Bekliyor = 0
        <System.ComponentModel.Description("Red Edildi")>
        RedEdildi = 1
        <System.ComponentModel.Description("Onaylandı")>
        Onaylandi = 2
    End Enum

    ''' <summary>
    ''' Counts from 0: ServisBekliyor 0, ServisPlanlandı 1, ServisBasladi 2, DevamEdiyor 3,
    ''' Tamamlandi 4, ServisIptalEdildi 5; ServisAskida is pinned at 7, so 6 has no member and a
    ''' cast of 6 gives an unnamed value.
    ''' </summary>
    Public Enum ServiceStates
        <System.ComponentModel.Description("Servis Bekliyor")>
        ServisBekliyor
        <System.ComponentModel.Description("Servis Planlandı")>
        ServisPlanlandı
        <System.ComponentModel.Description("Servis Başladı")>
        ServisBasladi
        <System.ComponentModel.Description("Servis Devam Ediyor")>
        DevamEdiyor
        <System.ComponentModel.Description("Servis Tamamlandı")>
        Tamamlandi
        <System.ComponentModel.Description("Servis İptal Edildi")>
        ServisIptalEdildi
        <System.ComponentModel.Description("Servis Askıya Alındı")>
        ServisAskida = 7
    End Enum

    ''' <summary>
    ''' Odeme 0 and Tahsilat 1, written out so their numbers stay fixed.
    ''' </summary>
    Public Enum TopluFinansOdemeTip
        <System.ComponentModel.Description("Ödeme")>
        Odeme = 0
        <System.ComponentModel.Description("Tahsilat")>
        Tahsilat = 1
    End Enum

    ''' <summary>
    ''' Four period lengths pinned 0 to 3 from daily to yearly, so the numbers rise with the period
    ''' length.
    ''' </summary>
    Public Enum TopluFinansOdemeAraligi
        <System.ComponentModel.Description("Günlük")>
        Gunluk = 0
        <System.ComponentModel.Description("Haftalık")>
        Haftalik = 1
        <System.ComponentModel.Description("Aylık")>
        Aylik = 2
        <System.ComponentModel.Description("Yıllık")>
        Yillik = 3
    End Enum

    ''' <summary>
    ''' Same members, captions and numbers as ServiceStates, including the gap at 6; being a
    ''' separate type, a value passes between the two only through an explicit conversion, which
    ''' keeps the number.
    ''' </summary>
    Public Enum ServisAktivite
        <System.ComponentModel.Description("Servis Bekliyor")>
        ServisBekliyor
        <System.ComponentModel.Description("Servis Planlandı")>
        ServisPlanlandı
        <System.ComponentModel.Description("Servis Başladı")>
        ServisBasladi
        <System.ComponentModel.Description("Servis Devam Ediyor")>
        DevamEdiyor
        <System.ComponentModel.Description("Servis Tamamlandı")>
        Tamamlandi
        <System.ComponentModel.Description("Servis İptal Edildi")>
        ServisIptalEdildi
        <System.ComponentModel.Description("Servis Askıya Alındı")>
        ServisAskida = 7
    End Enum

    ''' <summary>
    ''' Ziyaret 0, Servis 1, Egitim 2, all pinned, with Ziyaret as the value of an unset variable.
    ''' </summary>
    Public Enum RotaTipi
        <System.ComponentModel.Description("Ziyaret")>
        Ziyaret = 0
        <System.ComponentModel.Description("Servis")>
        Servis = 1
        <System.ComponentModel.Description("Eğitim")>
        Egitim = 2

    End Enum

    ''' <summary>
    ''' Pinned from 0 to 4 up to DuragaUlastı; the last three continue implicitly, so Durakta is 5,
    ''' DuraktanAyrildi 6 and IptalEdildi 7, and inserting a member after DuragaUlastı would
    ''' renumber them.
    ''' </summary>
    Public Enum RotaDurumu
        <System.ComponentModel.Description("Rota Oluşturuldu")>
        RotaOlusturuldu = 0
        <System.ComponentModel.Description("Onay Bekliyor")>
        OnayBekliyor = 1
        <System.ComponentModel.Description("Onaylandı")>
        Onaylandi = 2
        <System.ComponentModel.Description("Yolda")>
        Yolda = 3
        <System.ComponentModel.Description("Durağa Ulaştı")>
        DuragaUlastı = 4

        <System.ComponentModel.Description("Durakta")>
        Durakta
        <System.ComponentModel.Description("Duraktan Ayrıldı")>
        DuraktanAyrildi
        <System.ComponentModel.Description("İptal Edildi")>
        IptalEdildi
    End Enum

    ''' <summary>
    ''' Fifteen card kinds pinned 1 to 15, none at 0; a few names contain ü, which the language
    ''' accepts in identifiers, so code must spell them the same way.
    ''' </summary>
    Public Enum KartOzellikleri
        <System.ComponentModel.Description("Ticari Mal")>
        TicariMal = 1
        <System.ComponentModel.Description("İlk Madde")>
        IlkMadde = 2
        <System.ComponentModel.Description("Hammadde")>
        Hammadde = 3
        <System.ComponentModel.Description("Ara Mamül")>
        AraMamül = 4
        <System.ComponentModel.Description("Yarı Mamül")>
        YariMamül = 5
        <System.ComponentModel.Description("Mamül")>
        Mamül = 6
        <System.ComponentModel.Description("Yan Mamül")>
        YanMamül = 7
        <System.ComponentModel.Description("İşletme Malzemesi")>
        IsletmeMalzemesi = 8
        <System.ComponentModel.Description("Tüketim Malzemesi")>
        TuketimMalzemesi = 9
        <System.ComponentModel.Description("Yedek Parça")>
        YedekParca = 10
        <System.ComponentModel.Description("Depozito")>
        Depozito = 11
        <System.ComponentModel.Description("Pakette Kullanılabilir")>
        PaketteKullanilabilir = 12
        <System.ComponentModel.Description("Demirbaş")>
        Demirbas = 13
        <System.ComponentModel.Description("Diğer")>
        Diger = 14
        <System.ComponentModel.Description("Tartılabilir Ürün")>
        TartilabilirUrun = 15

    End Enum

    ''' <summary>
    ''' Only the first two are pinned, at -1 and 0; the rest count on: OperasyonaAlinabilir 1,
    ''' OperasyonTamamlandi 2, OperasyonKismiTamamlandi 3, Operasyonda 4, MalzemeBekliyor 5,
    ''' SatinAlmaTalebiOlusturuldu 6. OperasyonIptalEdildi is the only negative value.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum IsEmriDurum
        <System.ComponentModel.Description("Operasyon İptal Edildi")>
        OperasyonIptalEdildi = -1
        <System.ComponentModel.Description("Önceki Operasyonlarda")>
        OncekiOperasyonlarda = 0
        <System.ComponentModel.Description("Operasyona Alınabilir")>
        OperasyonaAlinabilir
        <System.ComponentModel.Description("Operasyon Tamamlandı")>
        OperasyonTamamlandi
        <System.ComponentModel.Description("Operasyon Kısmi Tamamlandı")>
        OperasyonKismiTamamlandi
        <System.ComponentModel.Description("Operasyonda")>
        Operasyonda
        <System.ComponentModel.Description("Malzeme Bekliyor")>
        MalzemeBekliyor
        <System.ComponentModel.Description("Satınalma Talebi Oluşturuldu")>
        SatinAlmaTalebiOlusturuldu

    End Enum

    ''' <summary>
    ''' Implicit numbers in written order: Kesim 0, Bukum 1, Diger 2, Kaynak 3, so Diger is not the
    ''' last value and a new kind placed before Kaynak would change Kaynak's number.
    ''' </summary>
    Public Enum MesMakTipi
        Kesim
        Bukum
        Diger
        Kaynak
    End Enum

    ''' <summary>
    ''' Three part stages counted 0 to 2 in written order, with no captions, so they display by
    ''' name.
    ''' </summary>
    Public Enum MesNestingParca
        Bekliyor
        Basladi
        Bitti
    End Enum

    ''' <summary>
    ''' Six sheet stages counted 0 to 5 in written order, from Bekliyor 0 to KesimTamamlandi 5.
    ''' </summary>
    Public Enum MesNestingSac
        Bekliyor
        KesimEmriVerildi
        TalepBekliyor
        TalepKarsilandi
        KesimBasladi
        KesimTamamlandi
    End Enum

    ''' <summary>
    ''' Operator events counted 0 to 5: GirisYapildi 0, CikisYapildi 1, Basladi 2, Tamamladi 3,
    ''' Durus 4, TanimsizDurus 5.
    ''' </summary>
    Public Enum MesOperatorState
        GirisYapildi
        CikisYapildi
        Basladi
        Tamamladi
        Durus
        TanimsizDurus
    End Enum
    ''' <summary>
    ''' Station states counted 0 to 3, with Bosta at 0 and so the value of an unset variable.
    ''' </summary>
    Public Enum MesIstasyonState
        Bosta
        Calisiyor
        Arizali
        Durus
    End Enum

    ''' <summary>
    ''' Arac 1 and Sofor 2, pinned; 0 names no member.
    ''' </summary>
    Public Enum AracKonu
        <System.ComponentModel.Description("Araç")>
        Arac = 1
        <System.ComponentModel.Description("Şoför")>
        Sofor = 2

    End Enum

    ''' <summary>
    ''' Genel is pinned to 1 and the rest count on, so Girdi is 2, Proses 3 and Final 4.
    ''' </summary>
    Public Enum KaliteKategori
        Genel = 1
        Girdi
        Proses
        Final
    End Enum

    ''' <summary>
    ''' Same pattern as KaliteKategori: Kalibrasyon 1, Bakim 2, Dof 3, Dokuman 4.
    ''' </summary>
    Public Enum KaliteKonu
        Kalibrasyon = 1
        Bakim
        Dof
        Dokuman
    End Enum

    ''' <summary>
    ''' Reconciliation states pinned 0 to 3; Bekliyor and CevapBekliyor are separate values 0 and 1
    ''' with similar captions.
    ''' </summary>
    Public Enum MutabakatStates
        <System.ComponentModel.Description("Bekliyor")>
        Bekliyor = 0
        <System.ComponentModel.Description("Cevap Bekliyor")>
        CevapBekliyor = 1
        <System.ComponentModel.Description("Mutabık")>
        Mutabık = 2
        <System.ComponentModel.Description("Red Edildi")>
        RedEdildi = 3
    End Enum

    ''' <summary>
    ''' Pinned at 1 for TalepOlusturuldu and counting on to TeklifOnayaGonderildi at 12, with
    ''' OnGorulenSiparisTarihi set apart at 1000. The names echo SatinAlmaTalepleri but the numbers
    ''' differ: TalepRedEdildi is 3 here and 2 there, and this type has no TeklifOnayBekliyor, so
    ''' TeklifOnaylandi is 6 in both.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum SatinalmaLogKonu
        <System.ComponentModel.Description("Talep Oluşturuldu")>
        TalepOlusturuldu = 1
        <System.ComponentModel.Description("Talep Onaylandi")>
        TalepOnaylandi
        <System.ComponentModel.Description("Talep Red Edildi")>
        TalepRedEdildi
        <System.ComponentModel.Description("Teklif Hazırlandı")>
        TeklifHazirlandi
        <System.ComponentModel.Description("Teklif Fiyat Alındı")>
        TeklifFiyatAlindi
        <System.ComponentModel.Description("Teklif Onaylandı")>
        TeklifOnaylandi
        <System.ComponentModel.Description("Teklif Red Edildi")>
        TeklifRedEdildi
        <System.ComponentModel.Description("Sipariş Verildi")>
        SiparisVerildi
        <System.ComponentModel.Description("Teslim Alındı")>
        TeslimAlindi
        <System.ComponentModel.Description("Talep İptal Edildi")>
        TalepIptal
        <System.ComponentModel.Description("Talep Durumu Güncellendi")>
        TalepDurumuGuncellendi
        <System.ComponentModel.Description("Teklif Onaya Gönderildi")>
        TeklifOnayaGonderildi
        <System.ComponentModel.Description("Ön Görülen Sipariş Tarihi")>
        OnGorulenSiparisTarihi = 1000
    End Enum

    ''' <summary>
    ''' Five log events pinned 1 to 5; BankaLogKonu and CekSenetLogKonu use the same order, so the
    ''' same number means card created, card deleted, slip created, slip deleted and slip updated in
    ''' all three.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum KasaLogKonu
        <System.ComponentModel.Description("Kasa Kartı Oluşturuldu")>
        KasaKartiOlusturuldu = 1
        <System.ComponentModel.Description("Kasa Kartı Silindi")>
        KasaKartiSilindi = 2
        <System.ComponentModel.Description("Kasa Fişi Oluşturuldu")>
        KasaFisiOlusturuldu = 3
        <System.ComponentModel.Description("Kasa Fişi Silindi")>
        KasaFisiSilindi = 4
        <System.ComponentModel.Description("Kasa Fişi Güncellendi")>
        KasaFisiGuncellendi = 5
    End Enum

    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum BankaLogKonu
        <System.ComponentModel.Description("Banka Kartı Oluşturuldu")>
        BankaKartiOlusturuldu = 1
        <System.ComponentModel.Description("Banka Kartı Silindi")>
        BankaKartiSilindi = 2
        <System.ComponentModel.Description("Banka Fişi Oluşturuldu")>
        BankaFisiOlusturuldu = 3
        <System.ComponentModel.Description("Banka Fişi Silindi")>
        BankaFisiSilindi = 4
        <System.ComponentModel.Description("Banka Fişi Güncellendi")>
        BankaFisiGuncellendi = 5
    End Enum

    ''' <summary>
    ''' Only card created (1) and card deleted (2); no update event is defined here.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum CariLogKonu
        <System.ComponentModel.Description("Cari Kart Oluşturuldu")>
        CariKartOlusturuldu = 1
        <System.ComponentModel.Description("Cari Kart Silindi")>
        CariKartSilindi = 2
    End Enum

    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum CekSenetLogKonu
        <System.ComponentModel.Description("Çek / Senet Kartı Oluşturuldu")>
        CekSenetKartiOlusturuldu = 1
        <System.ComponentModel.Description("Çek / Senet Kartı Silindi")>
        CekSenetKartiSilindi = 2
        <System.ComponentModel.Description("Çek / Senet Fişi Oluşturuldu")>
        CekSenetFisiOlusturuldu = 3
        <System.ComponentModel.Description("Çek / Senet Fişi Silindi")>
        CekSenetFisiSilindi = 4
        <System.ComponentModel.Description("Çek / Senet Fişi Güncellendi")>
        CekSenetFisiGuncellendi = 5
    End Enum

    ''' <summary>
    ''' Four events pinned 1 to 4: odd values are customer events and even values
    ''' prospective-customer events, first for creation and then for reminders.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum CrmLogKonu
        <System.ComponentModel.Description("Müşteri Aktivitesi Oluşturuldu")>
        MusteriAktivitesiOlusturuldu = 1
        <System.ComponentModel.Description("Müşteri Aday Aktivitesi Oluşturuldu")>
        MusteriAdayAktivitesiOlusturuldu = 2
        <System.ComponentModel.Description("Müşteri Aktivitesi Hatırlatma")>
        MusteriAktivitesiHatirlatma = 3
        <System.ComponentModel.Description("Müşteri Aday Aktivitesi Hatırlatma")>
        MusteriAdayAktivitesiHatirlatma = 4
    End Enum

    ''' <summary>
    ''' The invoice, dispatch note, order and quote logs share one shape: created 1, deleted 2,
    ''' updated 3.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum FaturaLogKonu
        <System.ComponentModel.Description("Fatura Oluşturuldu")>
        FaturaOlusturuldu = 1
        <System.ComponentModel.Description("Fatura Silindi")>
        FaturaSilindi = 2
        <System.ComponentModel.Description("Fatura Güncellendi")>
        FaturaGuncellendi = 3
    End Enum

    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum IrsaliyeLogKonu
        <System.ComponentModel.Description("İrsaliye Oluşturuldu")>
        IrsaliyeOlusturuldu = 1
        <System.ComponentModel.Description("İrsaliye Silindi")>
        IrsaliyeSilindi = 2
        <System.ComponentModel.Description("İrsaliye Güncellendi")>
        IrsaliyeGuncellendi = 3
    End Enum

    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum SiparisLogKonu
        <System.ComponentModel.Description("Sipariş Fişi Oluşturuldu")>
        SiparisFisiOlusturuldu = 1
        <System.ComponentModel.Description("Sipariş Fişi Silindi")>
        SiparisFisiSilindi = 2
        <System.ComponentModel.Description("Sipariş Fişi Güncellendi")>
        SiparisFisiGuncellendi = 3
    End Enum

    ''' <summary>
    ''' Card created 1 and deleted 2, with the two level warnings set apart at 1000 and 1001; their
    ''' captions end with a space, which shows up in any text built from them.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum StokLogKonu
        <System.ComponentModel.Description("Stok Kartı Oluşturuldu")>
        StokKartiOlusturuldu = 1
        <System.ComponentModel.Description("Stok Kartı Silindi")>
        StokKartiSilindi = 2
        <System.ComponentModel.Description("Kritik Seviye ")>
        KritikSeviye = 1000
        <System.ComponentModel.Description("Optimal Seviye ")>
        OptimalSeviye = 1001
    End Enum

    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum TeklifLogKonu
        <System.ComponentModel.Description("Teklif Fişi Oluşturuldu")>
        TeklifFisiOlusturuldu = 1
        <System.ComponentModel.Description("Teklif Fişi Silindi")>
        TeklifFisiSilindi = 2
        <System.ComponentModel.Description("Teklif Fişi Güncellendi")>
        TeklifFisiGuncellendi = 3
    End Enum

    ''' <summary>
    ''' Three inspection outcomes pinned 1 to 3: accept, reject, conditional accept.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum KaliteLogKonu
        <System.ComponentModel.Description("Kalite Kontrol Kabul Yapıldı")>
        KaliteKontrolKabul = 1
        <System.ComponentModel.Description("Kalite Kontrol Ret Yapıldı")>
        KaliteKontrolRet = 2
        <System.ComponentModel.Description("Kalite Kontrol Şartlı Kabul Yapıldı")>
        KaliteKontrolSartliKabul = 3
    End Enum

    ''' <summary>
    ''' Two work order states, 0 while production continues and 1 when finished, so an unset
    ''' variable reads as still in progress.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum UretimEmriDurum
        <System.ComponentModel.Description("Üretim Devam Ediyor")>
        UretimDevamEdiyor = 0
        <System.ComponentModel.Description("Üretim Tamamlandı")>
        UretimTamamlandi = 1
    End Enum

    ''' <summary>
    ''' Declared Friend, so only code in the same assembly can use it; Durus is 0 and Ariza 1.
    ''' </summary>
    Friend Enum IsEmriKapamaFormTipi
        Durus = 0
        Ariza = 1
    End Enum

End Namespace
