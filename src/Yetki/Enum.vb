' Defines one enumeration per functional area. Each one lists action identifiers whose Integer
' values come from declaration order, and each member's Description attribute holds a Turkish
' display label that can differ from the member name. Counting starts at 0 and goes up by one per
' member, except where an explicit assignment restarts it. The Fiş blocks at 100 in Stok, Kasa and
' Muhasebe are examples. Because a member's number depends on every member above it, reordering or
' inserting members renumbers the ones after them. The types share no state and have no methods.
Imports System.ComponentModel

Namespace Yetki
''' <summary>
''' The members run from 0 to 11: SiparisYonetimi is 0 and MusteriMemnuniyetAnketRaporu is 11.
''' Satinalma reuses several of these names at other numbers. SiparisIptal is 9 here but 23 there,
''' so a bare Integer only identifies an action when it is paired with its enum type.
''' </summary>
Public Enum Siparis
    <Description("Sipariş Yönetimi")> SiparisYonetimi
    <Description("Yeni Sipariş")> YeniSiparis
    <Description("Eski Sipariş")> EskiSiparis
    <Description("Sipariş Sil")> SiparisSil
    <Description("Sipariş Listesi")> SiparisListesi
    <Description("Sipariş Yazdır")> SiparisYazdir
    <Description("Görüntüle")> Goruntule
    <Description("Sipariş Fiş Listesi Fiyat Gör")> SiparisFisListesiFiyatGor
    <Description("Sipariş Kalem Listesi Fiyat Gör")> SiparisKalListesiFiyatGor
    <Description("Sipariş İptal")> SiparisIptal
    <Description("Sipariş Rapor")> SiparisRapor
    <Description("Müşteri Memnuniyet Anket Raporu")> MusteriMemnuniyetAnketRaporu
End Enum

''' <summary>
''' Counting runs 0 to 5 through ServisTalebiYazdir. The explicit 7 on YeniServisHareket leaves 6
''' without a name, and counting then resumes from 7.
''' </summary>
Public Enum Servis
    <Description("Servis Yönetimi")> ServisYonetimi
    <Description("Yeni Servis Talebi")> YeniServisTalebi
    <Description("Eski Servis Talebi")> EskiServisTalebi
    <Description("Servis Talebi Sil")> ServisTalebiSil
    <Description("Servis Talebi Listesi")> ServisTalebiListesi
    <Description("Servis Talebi Yazdır")> ServisTalebiYazdir
    ''' <summary>
    ''' This is set to 7 rather than the 6 that implicit counting would give. ServisHareketListesi
    ''' is therefore 8, ServisHareketiYazdir is 9 and ServisTanimlari is 10.
    ''' </summary>
    <Description("Yeni Servis Hareket")> YeniServisHareket = 7
    <Description("Servis Hareket Listesi")> ServisHareketListesi
    <Description("Servis Hareketi Yazdır")> ServisHareketiYazdir
    <Description("Servis Tanımları")> ServisTanimlari
    ''' <summary>
    ''' The Teklif members here continue the count from 11, so their numbers differ from the
    ''' standalone Teklif enum. TeklifOnay is 19 here and 9 in Teklif, and Goruntule is 16 here and
    ''' 6 in Teklif.
    ''' </summary>
    <Description("Yeni Teklif")> YeniTeklif
    <Description("Eski Teklif")> EskiTeklif
    <Description("Teklif Sil")> TeklifSil
    <Description("Teklif Listesi")> TeklifListesi
    <Description("Teklif Yazdır")> TeklifYazdir
    <Description("Görüntüle")> Goruntule
    <Description("Teklif Fiş Listesi Fiyat Gör")> TeklifFisListesiFiyatGor
    <Description("Teklif Kalem Listesi Fiyat Gör")> TeklifKalListesiFiyatGor
    <Description("Teklif Onay")> TeklifOnay
End Enum

''' <summary>
''' Three members numbered 0 to 2, with PDKSYonetimi first.
''' </summary>
Public Enum PDKS
    <Description("PDKS Yönetimi")> PDKSYonetimi
    <Description("Giriş / Çıkış Kaydet")> GirisCikisKaydet
    <Description("Giriş / Çıkış Listesi")> GirisCikisListele
End Enum

''' <summary>
''' The first block runs from 0 (StokYonetimi) to 12 (StokTanimlari). The Fiş block restarts at 100,
''' leaving 13 to 99 free for new non-Fiş members without renumbering the Fiş ones.
''' </summary>
Public Enum Stok
    <Description("Stok Yönetimi")> StokYonetimi
    <Description("Yeni")> Yeni
    <Description("Düzenleme")> Duzenleme
    <Description("Sil")> Sil
    <Description("Liste")> Liste
    <Description("Detay Bilgi")> DetayBilgi
    <Description("Yazdır")> Yazdir
    <Description("Yeni Fiyat")> YeniFiyat
    <Description("Fiyat Düzenle")> FiyatDuzenle
    <Description("Fiyat Gör")> FiyatGor
    <Description("Görüntüle")> Goruntule
    <Description("Kod Değişikliği")> KodDegisikligi
    ''' <summary>
    ''' StokTanimlari is 12. If 87 more members were added after it, the 88th would reach 100 and
    ''' share a value with YeniFis. Visual Basic accepts duplicate enum values without an error.
    ''' </summary>
    <Description("Stok Tanımları")> StokTanimlari
    '###########################################################################################################################################
    'FİŞ ########################################################################################################################################
    '###########################################################################################################################################
    <Description("Yeni Fiş")> YeniFis = 100
    ''' <summary>
    ''' This follows the explicit YeniFis = 100 and is therefore 101. FisListesi is 102, Fisiptal
    ''' 103, FisYazdir 104, FisListesiFiyatGor 105 and FisGoruntule 106.
    ''' </summary>
    <Description("Fiş Düzenleme")> FisDuzenleme
    <Description("Fiş Listesi")> FisListesi
    <Description("Fiş İptal")> Fisiptal
    <Description("Fiş Yazdır")> FisYazdir
    <Description("Fiş Listesi Fiyat Gör")> FisListesiFiyatGor
    <Description("Fiş Görüntüle")> FisGoruntule

End Enum

''' <summary>
''' Three members numbered 0 to 2, with MarkaTanimlari as 0.
''' </summary>
Public Enum Servis_Tanimlari
    <Description("Marka Tanımları")> MarkaTanimlari
    <Description("Periyodik Bakım Tanımları")> PeriyodikBakimTanimlari
    <Description("Cihaz Tanımları")> CihazTanimlari

End Enum

''' <summary>
''' The first member has the same name as the type. Outside the enum it is written Sevkiyat.Sevkiyat
''' and has the value 0; AmbarKarti is 4.
''' </summary>
Public Enum Sevkiyat
    <Description("Sevkiyat")> Sevkiyat
    <Description("Yeni Sevkiyat Emri")> YeniSevkiyatEmri
    <Description("Sevkiyat Emirleri")> SevkiyatEmirleri
    <Description("Bekleyen Sevkiyat Listesi")> BekelyenSevkiyatListesi
    <Description("Ambar Kartı")> AmbarKarti
End Enum

''' <summary>
''' The members are numbered 0 to 25. Talep actions occupy 1 to 5, Sipariş actions 6 to 9, and
''' Teklif actions 10 to 15. Later additions are appended in no grouping: TalepOnayRed is 16 and
''' TedarikciDegerlendirme is 25. Position, not topic, fixes each number.
''' </summary>
Public Enum Satinalma
    <Description("Satınalma Yönetimi")> SatinalmaYonetimi
    <Description("Yeni Talep")> YeniTalep
    <Description("Eski Talep")> EskiTalep
    <Description("Talep Görüntüle")> GoruntuleTalep
    <Description("Talep Sil")> TalepSil
    <Description("Talep Listesi")> TalepListesi
    <Description("Yeni Sipariş")> YeniSiparis
    <Description("Eski Sipariş")> EskiSiparis
    <Description("Sipariş Sil")> SiparisSil
    <Description("Sipariş Listesi")> SiparisListesi
    <Description("Yeni Teklif")> YeniTeklif
    <Description("Eski Teklif")> EskiTeklif
    <Description("Teklif Sil")> TeklifSil
    <Description("Teklif Görüntüle")> TeklifGoruntule
    <Description("Teklif Listesi")> TeklifListesi
    <Description("Teklif Karşılaştırma")> TeklifKarsilastirma
    <Description("Talep Onay / Red")> TalepOnayRed
    <Description("Talep Yazdır")> TalepYazdir
    <Description("Teklif Yazdır")> TeklifYazdir
    <Description("Sipariş Yazdır")> SiparisYazdir
    ''' <summary>
    ''' The member name Goruntule carries the label "Sipariş Görüntüle" and has the value 20. It is
    ''' separate from GoruntuleTalep (3) and TeklifGoruntule (13), so code that finds a member by
    ''' its label text gets a different name than code that finds it by member name.
    ''' </summary>
    <Description("Sipariş Görüntüle")> Goruntule
    <Description("Sipariş Fiş Listesi Fiyat Gör")> SiparisFisListesiFiyatGor
    <Description("Sipariş Kalem Listesi Fiyat Gör")> SiparisKalListesiFiyatGor
    <Description("Sipariş İptal")> SiparisIptal
    <Description("Talep İptal")> TalepIptal
    <Description("Tedarikçi Değerlendirme")> TedarikciDegerlendirme
End Enum

''' <summary>
''' Fourteen members numbered 0 (UretimYonetimi) to 13 (UretimTanimlari), with no explicit values.
''' </summary>
Public Enum Uretim
    <Description("Üretim Yönetimi")> UretimYonetimi
    <Description("Yeni Reçete")> YeniRecete
    <Description("Reçete Listesi")> ReceteListesi
    <Description("Reçete Bileşen Listesi")> ReceteBilesenListesi
    <Description("Yeni Üretim Emri")> YeniUretimEmri
    <Description("Üretim Emir Listesi")> UretimEmirListesi
    <Description("Üretim Emir Onay")> UretimEmirOnay
    <Description("Üretim Operasyon")> UretimOperasyon
    <Description("İş Emir Listesi")> IsEmirListesi
    <Description("İş Emir Operasyon")> IsEmirOperasyon
    <Description("Fason MRP")> FasonMrp
    <Description("Satınalma MRP")> SatinalmaMrp
    <Description("İş Emir Mrp")> IsEmirMrp
    <Description("Üretim Tanımları")> UretimTanimlari
End Enum

''' <summary>
''' ObredexTeklif and Teklif declare the same members in the same order, so each name has the same
''' number in both; TeklifOnay is 9 in each. They remain distinct types, and an edit to one is not
''' reflected in the other.
''' </summary>
Public Enum ObredexTeklif
    <Description("Teklif Yönetimi")> TeklifYonetimi
    <Description("Yeni Teklif")> YeniTeklif
    <Description("Eski Teklif")> EskiTeklif
    <Description("Teklif Sil")> TeklifSil
    <Description("Teklif Listesi")> TeklifListesi
    <Description("Teklif Yazdır")> TeklifYazdir
    <Description("Görüntüle")> Goruntule
    <Description("Teklif Fiş Listesi Fiyat Gör")> TeklifFisListesiFiyatGor
    <Description("Teklif Kalem Listesi Fiyat Gör")> TeklifKalListesiFiyatGor
    <Description("Teklif Onay")> TeklifOnay
End Enum

''' <summary>
''' Teklif.Goruntule is 6 and TeklifOnay is 9. These differ from the members of the same names in
''' Servis, which are 16 and 19.
''' </summary>
Public Enum Teklif
    <Description("Teklif Yönetimi")> TeklifYonetimi
    <Description("Yeni Teklif")> YeniTeklif
    <Description("Eski Teklif")> EskiTeklif
    <Description("Teklif Sil")> TeklifSil
    <Description("Teklif Listesi")> TeklifListesi
    <Description("Teklif Yazdır")> TeklifYazdir
    <Description("Görüntüle")> Goruntule
    <Description("Teklif Fiş Listesi Fiyat Gör")> TeklifFisListesiFiyatGor
    <Description("Teklif Kalem Listesi Fiyat Gör")> TeklifKalListesiFiyatGor
    <Description("Teklif Onay")> TeklifOnay
End Enum

''' <summary>
''' The card actions run from 0 (KasaYonetimi) to 6 (KasaDefteri). The Kasa Fişi block restarts at
''' 100, so 7 to 99 are free.
''' </summary>
Public Enum Kasa
    <Description("Kasa Yönetimi")> KasaYonetimi
    <Description("Yeni")> Yeni
    <Description("Düzenleme")> Duzenleme
    <Description("Kart Sil")> KartSil
    <Description("Kart Listesi")> KartListesi
    <Description("Görüntüle")> Goruntule
    <Description("Kasa Defteri")> KasaDefteri
    '##############################################################################
    '##############################################################################
    ' ### KASA FİŞLERİ ############
    '##############################################################################
    <Description("Yeni Kasa Fişi")> YeniKasaFisi = 100
    ''' <summary>
    ''' This follows YeniKasaFisi = 100 and is therefore 101. The sequence goes on with
    ''' EntegreliKasaFisiDuzenle 102, Fisiptal 103, EntegreFisiptal 104, KasaFisListesi 105,
    ''' KasaFisYazdir 106 and KasaFisiGoruntule 107.
    ''' </summary>
    <Description("Kasa Fişi Düzenle")> KasaFisiDuzenle
    <Description("Entegreli Kasa Fişi Düzenle")> EntegreliKasaFisiDuzenle
    ''' <summary>
    ''' Kasa.Fisiptal is 103, the same number as Stok.Fisiptal, while Muhasebe.Fisiptal is 105.
    ''' Equal names or equal numbers across enums do not imply the same action.
    ''' </summary>
    <Description("Fiş İptal")> Fisiptal
    <Description("Entegre Fiş İptal")> EntegreFisiptal
    <Description("Kasa Fiş Listesi")> KasaFisListesi
    <Description("Kasa Fiş Yazdır")> KasaFisYazdir
    <Description("Kasa Fişi Görüntüle")> KasaFisiGoruntule

End Enum

''' <summary>
''' The account actions are 0 to 6, and the Fiş block restarts at 100. Within that block a second
''' explicit value skips one number.
''' </summary>
Public Enum Muhasebe
    <Description("Muhasebe Yönetimi")> MuhasebeYonetimi
    <Description("Yeni Hesap")> YeniHesap
    <Description("Eski Hesap")> EskiHesap
    <Description("Hesap Sil")> HesapSil
    <Description("Hesap Listesi")> HesapListesi
    <Description("Muavin Defteri")> MuavinDefteri
    <Description("Görüntüle")> Goruntule
    '##############################################################################
    '##############################################################################
    ' ## FİŞLER ####################
    '##############################################################################
    '##############################################################################
    <Description("Yeni Fiş")> YeniFis = 100
    <Description("Eski Fiş")> EskiFis
    ''' <summary>
    ''' The explicit 103 leaves 102 without a name, since EskiFis is 101. The members below then
    ''' continue as EskiEntegreliFis 104, Fisiptal 105, EntegreFisiptal 106 and FisGoruntule 107.
    ''' Stok.FisListesi, by contrast, is 102.
    ''' </summary>
    <Description("Fiş Listesi")> FisListesi = 103
    <Description("Eski Entegreli Fiş")> EskiEntegreliFis
    <Description("Fiş İptal")> Fisiptal
    <Description("Entegre Fiş İptal")> EntegreFisiptal
    <Description("Fiş Görüntüle")> FisGoruntule
End Enum

''' <summary>
''' The first member shares the type's name, so it is referenced as OnlineMutabakat.OnlineMutabakat,
''' with the value 0. DizaynTanimi is 4.
''' </summary>
Public Enum OnlineMutabakat
    <Description("Online Mutabakat")> OnlineMutabakat
    <Description("İceri Aktar")> IceriAktar
    <Description("Mutabakat Listesi")> MutabakatListesi
    <Description("Firma Bilgileri")> FirmaBilgileri
    <Description("Dizayn Tanımı")> DizaynTanimi


End Enum

''' <summary>
''' The only member is set explicitly to 1, so no member has the value 0. A Nestning variable that
''' is never assigned holds 0, which matches no name, and its ToString returns "0".
''' </summary>
Public Enum Nestning
    <Description("Yeni")> Yeni = 1
End Enum

''' <summary>
''' Rota.Rota is 0 and RotaList is 1.
''' </summary>
Public Enum Rota
    <Description("Rota")> Rota
    <Description("Rota Listesi")> RotaList
End Enum

''' <summary>
''' Six members numbered 0 to 5. Parti.Parti is 0, with the same name as the type, and Goruntule is
''' 5.
''' </summary>
Public Enum Parti
    <Description("Parti")> Parti
    <Description("Yeni Parti Kartı")> YeniParti
    <Description("Parti Listesi")> PartiListesi
    <Description("Parti Bakiye Listesi")> PartiBakiyeListesi
    <Description("Parti Sil")> PartiSil
    <Description("Görüntüle")> Goruntule

End Enum

''' <summary>
''' All eighty members are implicit and run from 0 (PersonelYonetimi) to 79 (PersonelPuantajKaydet).
''' PersonelListe, for example, is 3. Inserting a member anywhere above the end shifts every member
''' after it by one, so new actions are appended last.
''' </summary>
Public Enum Personel
    <Description("Personel Yönetimi")> PersonelYonetimi
    <Description("Personel Ekle")> PersonelEkle
    <Description("Personel Sil")> PersonelSil
    <Description("Personel Liste")> PersonelListe
    <Description("Personel Liste Yazdır")> PersonelYazdir
    <Description("Personel Görüntüleme")> PersonelGoruntuleme
    <Description("Personel Düzenle")> PersonelDuzenle
    <Description("Personel Aile Ekle")> PersonelAileEkle
    <Description("Personel Aile Sil")> PersonelAileSil
    ''' <summary>
    ''' PersonelAileDüzenle and PersonelAileGörüntüle contain ü and ö, which Visual Basic accepts in
    ''' identifiers. References must use exactly these characters, while neighbouring members such
    ''' as PersonelAileSil use plain ASCII.
    ''' </summary>
    <Description("Personel Aile Düzenle")> PersonelAileDüzenle
    <Description("Personel Aile Liste")> PersonelAileListe
    <Description("Personel Aile Görüntüle")> PersonelAileGörüntüle
    <Description("Personel Özlük Ekle")> PersonelOzlukEkle
    <Description("Personel Özlük Sil")> PersonelOzlukSil
    <Description("Personel Özlük Yazdır")> PersonelOzlukYazdir
    <Description("Personel Özlük Görüntüle")> PersonelOzlukGoruntule
    <Description("Personel Kesinti Ekle")> PersonelKesintiEkle
    <Description("Personel Kesinti Sil")> PersonelKesintiSil
    <Description("Personel Kesinti Düzenle")> PersonelKesintiDuzenle
    <Description("Personel Kesinti Görüntüle")> PersonelKesintiGoruntule
    <Description("Personel Kesinti Yazdır")> PersonelKesintiYazdir
    <Description("Personel İzin Ekle")> PersonelIzinEkle
    <Description("Personel İzin Sil")> PersonelIzinSil
    <Description("Personel İzin Görüntüle")> PersonelIzinGoruntule
    <Description("Personel İzin Düzenle")> PersonelIzinDuzenle
    <Description("Personel İzin Yazdır")> PersonelIzinYazdir
    <Description("Personel Zimmet Ekle")> PersonelZimmetEkle
    <Description("Personel Zimmet Sil")> PersonelZimmetSil
    <Description("Personel Zimmet Görüntüle")> PersonelZimmetGoruntule
    <Description("Personel ZimmetDuzenle")> PersonelZimmetDuzenle
    <Description("Personel Zimmet Yazdır")> PersonelZimmetYazdir
    <Description("Personel Tutanak Ekle")> PersonelTutanakEkle
    <Description("Personel Tutanak Sil")> PersonelTutanakSil
    <Description("Personel Tutanak Görüntüle")> PersonelTutanakGoruntule
    <Description("Personel Tutanak Düzenle")> PersonelTutanakDuzenle
    <Description("Personel Tutanak Liste")> PersonelTutanakListe
    <Description("Personel Tutanak Yazdır")> PersonelTutanakYazdir
    <Description("Personel Kaza Ekle")> PersonelKazaEkle
    <Description("Personel Kaza Yazdır")> PersonelKazaYazdir
    <Description("Personel Kaza Görüntüle")> PersonelKazaGoruntule
    <Description("Personel Kaza Sil")> PersonelKazaSil
    <Description("Personel Maaş Görüntüle")> PersonelMaasGoruntule
    <Description("Personel Maaş Liste")> PersonelMaasListe
    <Description("Personel Maaş Düzenleme")> PersonelMaasDuzenle
    <Description("Personel Maaş Yazdır")> PersonelMaasYazdir
    <Description("Personel Maaş Dışa Aktar")> PersonelMaasDisaAktar
    <Description("Personel Eğitim Ekle")> PersonelEgitimEkle
    <Description("Personel Eğitim Sil")> PersonelEgitimSil
    <Description("Personel Eğitim Yazdır")> PersonelEgitimYazdir
    <Description("Personel Egitim Görüntüleme")> PersonelEgitimGoruntule
    <Description("Personel Aile Yazdır")> PersonelAileYazdir
    <Description("Personel Tanımları")> PersonelTanim
    <Description("Personel Masraf Talep Yönetimi")> PersonelMasrafTalepYonetimi
    <Description("Personel Masraf Talep Ekle")> PersonelMasrafTalepEkle
    <Description("Personel Masraf Talep Liste")> PersonelMasrafTalepListe
    <Description("Personel Masraf Talep Görüntüle")> PersonelMasrafTalepGoruntule
    <Description("Personel Masraf Talep Düzenle")> PersonelMasrafTalepDuzenle
    <Description("Personel Masraf Talep Onayla")> PersonelMasrafTalepOnayla
    <Description("Personel Masraf Talep Reddet")> PersonelMasrafTalepReddet
    <Description("Personel Masraf Talep Dışa Aktar")> PersonelMasrafTalepDisaAktar
    <Description("Personel Masraf Talep Ödeme Ekle")> PersonelMasrafTalepOdemeEkle
    <Description("Personel Masraf Talep Ödemeleri Görüntüle")> PersonelMasrafTalepOdemeGoruntule
    <Description("Personel Masraf Talep İşlem Geçmişi Görüntüle")> PersonelMasrafTalepIslemGecmisiGoruntule
    <Description("Personel Masraf Talep Doküman Görüntüle")> PersonelMasrafTalepDokumanGoruntule
    <Description("Personel Masraf Talep Doküman Ekle")> PersonelMasrafTalepDokumanEkle
    <Description("Personel Masraf Talep Doküman Sil")> PersonelMasrafTalepDokumanSil

    ''' <summary>
    ''' Blank lines do not affect numbering. This follows PersonelMasrafTalepDokumanSil (65) and is
    ''' therefore 66, and the Türü block runs up to PersonelMasrafTalepTuruDisaAktar at 72.
    ''' </summary>
    <Description("Personel Masraf Talep Türü Yönetimi")> PersonelMasrafTalepTuruYonetimi
    <Description("Personel Masraf Talep Türü Ekle")> PersonelMasrafTalepTuruEkle
    <Description("Personel Masraf Talep Türü Liste")> PersonelMasrafTalepTuruListe
    <Description("Personel Masraf Talep Türü Görüntüle")> PersonelMasrafTalepTuruGoruntule
    <Description("Personel Masraf Talep Türü Düzenle")> PersonelMasrafTalepTuruDuzenle
    <Description("Personel Masraf Talep Türü Sil")> PersonelMasrafTalepTuruSil
    <Description("Personel Masraf Talep Türü Dışa Aktar")> PersonelMasrafTalepTuruDisaAktar
    '25.10.2024 <e
    <Description("Personel Tüm Masraf Taleplerini Görüntüle")> PersonelMasrafTalepTumTalepleriGoruntule
    '>
    '29.10.2024  <e
    <Description("Başka Personel Adına Masraf Talep Ekle")> PersonelMasrafTalepBaskaPersonelAdinaEkle
    ''' <summary>
    ''' The two members added here after the Masraf Talep additions (73 and 74) take 75 and 76. They
    ''' sit apart from the other İzin members, such as PersonelIzinEkle at 21, because appending
    ''' keeps earlier numbers fixed.
    ''' </summary>
    <Description("Personel İzin Onayla/Reddet")> PersonelIzinOnaylaReddet
    <Description("Personel İzin Tüm İzinleri Görüntüle")> PersonelIzinTumIzinleriGoruntule
    '>
    '23.05.2025 <e
    <Description("Personel Puantaj Görüntüle")> PersonelPuantajGoruntule
    <Description("Personel Puantaj Hesapla")> PersonelPuantajHesapla
    <Description("Personel Puantaj Kaydet")> PersonelPuantajKaydet
    '>
End Enum

''' <summary>
''' Two members: YerlesimAnalizi.YerlesimAnalizi is 0 and YeniMusteriTalep is 1.
''' </summary>
Public Enum YerlesimAnalizi
    <Description("Yerleşim Analizi")> YerlesimAnalizi
    <Description("Yeni Müşteri Talep")> YeniMusteriTalep
End Enum

''' <summary>
''' Maliyet.Maliyet is 0 and MaliyetHesaplama is 1.
''' </summary>
Public Enum Maliyet
    <Description("Maliyet")> Maliyet
    <Description("Maliyet Hesaplama")> MaliyetHesaplama
End Enum

''' <summary>
''' The first member shares the type's name and has the value 0, and FisSilme is 1.
''' </summary>
Public Enum MAGTeknikServis
    <Description("MAGTeknikServis")> MAGTeknikServis
    <Description("Fiş Silme")> FisSilme
End Enum

''' <summary>
''' The members are numbered 0 to 6. IseAlim.PersonelListe is 6 while Personel.PersonelListe is 3,
''' so the two must not be converted into each other through their Integer values.
''' </summary>
Public Enum IseAlim
    <Description("İşe Alım Yönetimi")> IseAlimYonetimi
    <Description("Personel Aday Kaydet")> PersonelAdayKaydet
    <Description("Personel Aday Sil")> PersonelAdaySil
    <Description("Personel Aday Liste")> PersonelAdayListe
    <Description("Personel Aday Yazdır")> PersonelAdayYazdir
    <Description("Personel Aday Görüntüle")> PersonelAdayGoruntule
    <Description("Personel Liste")> PersonelListe
End Enum

''' <summary>
''' KurumsalRaporlama.KurumsalRaporlama is 0 and KurumsalRaporlamaRapor is 1.
''' </summary>
Public Enum KurumsalRaporlama
    <Description("Kurumsal Raporlama")> KurumsalRaporlama
    <Description("Rapor")> KurumsalRaporlamaRapor
End Enum

''' <summary>
''' Five members numbered 0 (PuantajYonetimi) to 4 (PuantajAktar).
''' </summary>
Public Enum Puantaj
    <Description("Puantaj Yönetimi")> PuantajYonetimi
    <Description("Puantaj Liste")> PuantajListe
    <Description("Puantaj Görüntüle")> PuantajGoruntule
    <Description("Puantaj Yazdır")> PuantajYazdir
    <Description("Puantaj Aktar")> PuantajAktar
End Enum

''' <summary>
''' Fifteen members numbered 0 (KaliteYonetimi) to 14 (KaliteTanimlari), with no explicit values.
''' </summary>
Public Enum Kalite
    <Description("Kalite Yönetimi")> KaliteYonetimi
    <Description("Kalibrasyon")> Kalibrasyon
    <Description("Kalibrasyon Listesi")> KalibrasyonListesi
    ''' <summary>
    ''' BakımOnarim and BakımOnarimListesi (3 and 4) use the Turkish dotless ı after "Bak", so a
    ''' reference typed with a plain i does not compile.
    ''' </summary>
    <Description("Bakım / Onarım")> BakımOnarim
    <Description("Bakım / Onarım Listesi")> BakımOnarimListesi
    <Description("Kalite Kontrol Tanımları")> KaliteKontrolTanimlari
    <Description("Kalite Kabul")> KaliteKabul
    <Description("Kalite Kontrol Listesi")> KaliteKontrolListesi
    <Description("Yeni Toplantı")> YeniToplanti
    <Description("Toplantı Listesi")> ToplantiListesi
    <Description("Toplantı Karar Yanıtları")> ToplantiKararYanitlari
    <Description("Yeni Eğitim")> YeniEgitim
    <Description("Doküman Yönetimi")> DokumanYonetimi
    <Description("Doküman Klasör Tanımlama")> DokumanKlasorTanimlama
    <Description("Kalite Tanımları")> KaliteTanimlari
End Enum

End Namespace
