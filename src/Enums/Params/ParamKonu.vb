' Declares integer enums, one per business area, whose members pair a parameter number with a
' Turkish label supplied through the Description attribute from the namespace imported here. All
' of them are nested in ParamKonu, so callers reach them as ParamKonu.Cari, ParamKonu.Stok and so
' on. The same number appears in several enums with different labels: 3 is Vade Farkı Grup Kodu in
' Cari and Banka Ters Bakiye Kontrolü in Banka, so a value is identified only by its enum type and
' its number together. Inside most enums, members whose names start with G count up from 1 and
' members starting with K count up from 1001. There is no logic here, so changing a number changes
' every cast, comparison or stored integer that uses that member.
Imports System.ComponentModel

Namespace Enums.Params
''' <summary>
''' ParamKonu has no fields, methods or constructor of its own and serves only to scope the enum
''' names. Because the enums are nested in a class, a reference must be qualified with the class
''' name, as in ParamKonu.Kasa.KKasaKodu (value 1008), unless a file imports ParamKonu itself.
''' </summary>
Public Class ParamKonu
    ''' <summary>
    ''' Cari's G members use 1 to 85, with 7, 46, 78 and 79 left unassigned, and its K members run
    ''' from 1001 to 1038 without holes. The next number above each block is therefore 86 for G and
    ''' 1039 for K. A new member that takes one of the unassigned G numbers must be checked against
    ''' the whole list, because the entries are not declared in numeric order.
    ''' </summary>
    Public Enum Cari
        ''' <summary>
        ''' No type follows the enum name, so the underlying type is Integer.
        ''' CInt(ParamKonu.Cari.GDonemBasTar) gives 1. Casting an integer that no member holds, such
        ''' as CType(7, ParamKonu.Cari), still succeeds: its ToString returns "7" and it has no
        ''' Description attribute to read.
        ''' </summary>
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        ''' <summary>
        ''' Declaration order differs from value order here: this flag pair takes 16 and 17, and the
        ''' entries declared after it restart at 3. Enum.GetValues returns members sorted by value,
        ''' so a list built from it puts these two after GDevirFisTipi (15), not next to the two
        ''' date entries.
        ''' </summary>
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 16
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 17
        ''' <summary>
        ''' Values resume at 3 after the flag pair and climb in order, except that 7 is skipped
        ''' between GRiskAnalizindeOdendiMi (6) and GMuhasebeKaydiYapilsinMi (8).
        ''' </summary>
        <Description("Vade Farkı Grup Kodu")> GVadeFarkiGrupKodu = 3
        <Description("Son Kaydedilen Cari Kart Kodu")> GSonKaydedilenCariKartKodu = 4
        <Description("Muafiyet Uygula")> GMuafiyetUygula = 5
        <Description("Risk Analizinde Ödendi Mi?")> GRiskAnalizindeOdendiMi = 6
        ''' <summary>
        ''' The label "Muhasebe Kaydı Yapılsın Mı?" also appears in Banka as 6, in Kasa as 6 and in
        ''' Fatura as 8. Turning a label back into a number is therefore only meaningful inside one
        ''' enum type.
        ''' </summary>
        <Description("Muhasebe Kaydı Yapılsın Mı?")> GMuhasebeKaydiYapilsinMi = 8
        <Description("Muhasebe Bağlantı Şekli")> GMuhasebeBaglantiSekli = 9
        <Description("Müşteri Muhasebe Kodu")> GMusteriMuhasebeKodu = 10
        <Description("Satıcı Muhasebe Kodu")> GSaticiMuhasebeKodu = 11
        <Description("Muhasebe Fiş Ön İzleme Formu")> GMuhasebeFisOnIzlemeFormu = 12
        <Description("Muhasebe Grup Kodu (Mevcut Değil)")> GMuhasebeGrupKoduMevcutDegil = 13
        <Description("Kara Liste Onayı")> GKaraListeOnayi = 14
        <Description("Devir Fiş Tipi")> GDevirFisTipi = 15
        ''' <summary>
        ''' Members 18 to 21 fill the numbers left free after the flag pair took 16 and 17, so
        ''' values from 1 through 45 are continuous except for 7.
        ''' </summary>
        <Description("Kredi Limit Kontrolü Onay Flagı")> GKrediLimitKontroluOnayFlagi = 18
        <Description("Risk Limit Kontrolü Onay Flagı")> GRiskLimitKontroluOnayFlagi = 19
        <Description("Alış Sip.Limit Kontrolü Onay Flagı")> GAlisSipLimitKontroluOnayFlagi = 20
        <Description("Satış Sip.Limit Kontrolü Onay Flagı")> GSatisSipLimitKontroluOnayFlagi = 21
        <Description("Faturalaşacak Giren İrsaliyeler")> GFaturalasacakGirenIrsaliyeler = 22
        <Description("Faturalaşacak Çıkan İrsaliyeler")> GFaturalasacakCikanIrsaliyeler = 23
        <Description("Karşılanacak Alış Siparişleri")> GKarsilanacakAlisSiparisleri = 24
        <Description("Karşılanacak Satış Siparişleri")> GKarsilanacakSatisSiparisleri = 25
        <Description("Teminat Kontrolü")> GTeminatKontrolu = 26
        ''' <summary>
        ''' The Borç and Alacak variants of the fiş kalem label sit at 27 and 28, so the Alacak
        ''' member is the Borç member plus 1. The same Borç/Alacak pairing appears in Banka (15,
        ''' 16), Kasa (16, 17) and Fatura (28, 29), each at its own numbers.
        ''' </summary>
        <Description("Muhasebe Fiş Kalem Açıklaması (Borç)")> GMuhasebeFisKalemAciklamasiBorc = 27
        <Description("Muhasebe Fiş Kalem Açıklaması (Alacak)")> GMuhasebeFisKalemAciklamasiAlacak = 28
        <Description("Özel Devir Fiş Tipi")> GOzelDevirFisTipi = 29
        <Description("Vade Farkı Muhasebe Kodu")> GVadeFarkiMuhasebeKodu = 30
        ''' <summary>
        ''' The Kar and Zarar variants of Kur Farkı Muhasebe Kodu are ten apart, at 31 and 41, not
        ''' adjacent. Code that handles them as a pair has to name both members rather than add 1 to
        ''' one of them.
        ''' </summary>
        <Description("Kur Farkı Muhasebe Kodu (Kar)")> GKurFarkiMuhasebeKoduKar = 31
        ''' <summary>
        ''' Members 32 to 38 form an unbroken run of seven values whose labels end in "Farklı
        ''' Olanları Birleştir". A range test such as value &gt;= 32 AndAlso value &lt;= 38 selects
        ''' exactly this group within Cari.
        ''' </summary>
        <Description("İşlem Cinsi Farklı Olanları Birleştir")> GIslemCinsiFarkliOlanlariBirlestir = 32
        <Description("Cari Kodu Farklı Olanları Birleştir")> GCariKoduFarkliOlanlariBirlestir = 33
        <Description("Döviz Kodu Farklı Olanları Birleştir")> GDovizKoduFarkliOlalariBirlestir = 34
        <Description("Döviz Cinsi Farklı Olanları Birleştir")> GDovizCinsiFarkliOlanlariBirlestir = 35
        <Description("Ödendi Mi Farklı Olanları Birleştir")> GOdendiMiFarkliOlanlariBirlestir = 36
        <Description("İade İşlem Farklı Olanları Birleştir")> GIadeIslemFarkliOlanlariBirlestir = 37
        <Description("Kendi Ç/S Farklı Olanları Birleştir")> GKendiCSFarkliOlanlariBirlestir = 38
        <Description("Müşteri Kart Kodu Evrak No (Mevcut Değil)")> GMusteriKartKoduEvrakNoMevcutDegil = 39
        <Description("Satıcı Kart Kodu Evrak No(Mevcut Değil)")> GSaticiKartKoduEvrakNoMevcutDegil = 40
        <Description("Kur Farkı Muhasebe Kodu (Zarar)")> GKurFarkiMuhasebeKoduZarar = 41
        ''' <summary>
        ''' The three Adres Seçimi members take 42, 43 and 44 in the order Yazışma, Fatura, Sevk, so
        ''' each is 41 plus its position in that list.
        ''' </summary>
        <Description("Cari Kart Adres Seçimi (Yazışma)")> GCariKartAdresSecimiYazisma = 42
        <Description("Cari Kart Adres Seçimi (Fatura)")> GCariKartAdresSecimiFatura = 43
        <Description("Cari Kart Adres Seçimi (Sevk)")> GCariKartAdresSecimiSevk = 44
        <Description("Vade Farkı Raporunda Erken Ödeme Oranını Kullan")> GVadeFarkiRaporundaErkenOdemeOraniniKullan = 45
        ''' <summary>
        ''' 46 is skipped: the member before this one holds 45 and this one holds 47.
        ''' </summary>
        <Description("Devir Fişlerinde Kart Çalışma Kontrolü")> GDevirFislerindeKartCalismaKontrolu = 47
        ''' <summary>
        ''' Fiş özel kod N takes 47 + N and fiş açıklama N takes 50 + N. For example, N = 2 gives 49
        ''' for GFisOzelKodZorunlu2 and 52 for GFisAciklamaZorunlu2.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 48
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 49
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 50
        <Description("Fiş Açıklama 1 Zorunlu")> GFisAciklamaZorunlu1 = 51
        <Description("Fiş Açıklama 2 Zorunlu")> GFisAciklamaZorunlu2 = 52
        <Description("Fiş Açıklama 3 Zorunlu")> GFisAciklamaZorunlu3 = 53
        ''' <summary>
        ''' Kart özel kod N takes 53 + N and kart açıklama N takes 58 + N. For N = 5 these give 58
        ''' and 63.
        ''' </summary>
        <Description("Kart Özel Kod 1 Zorunlu")> GKartOzelKodZorunlu1 = 54
        <Description("Kart Özel Kod 2 Zorunlu")> GKartOzelKodZorunlu2 = 55
        <Description("Kart Özel Kod 3 Zorunlu")> GKartOzelKodZorunlu3 = 56
        <Description("Kart Özel Kod 4 Zorunlu")> GKartOzelKodZorunlu4 = 57
        <Description("Kart Özel Kod 5 Zorunlu")> GKartOzelKodZorunlu5 = 58
        <Description("Kart Açıklama 1 Zorunlu")> GKartAciklamaZorunlu1 = 59
        <Description("Kart Açıklama 2 Zorunlu")> GKartAciklamaZorunlu2 = 60
        <Description("Kart Açıklama 3 Zorunlu")> GKartAciklamaZorunlu3 = 61
        <Description("Kart Açıklama 4 Zorunlu")> GKartAciklamaZorunlu4 = 62
        <Description("Kart Açıklama 5 Zorunlu")> GKartAciklamaZorunlu5 = 63
        ''' <summary>
        ''' Members 64 to 67 close the run of Zorunlu entries that began at 48, so Zorunlu members
        ''' in Cari cover the whole range 48 to 67.
        ''' </summary>
        <Description("Vergi Dairesi Zorunlu")> GVergiDaireZorunlu = 64
        <Description("Ödeme Günü Zorunlu")> GOdemeGunZorunlu = 65
        <Description("Ödeme Şekli Zorunlu")> GOdemeSekliZorunlu = 66
        <Description("Teslimat Şekli Zorunlu")> GTeslimatSekliZorunlu = 67
        ''' <summary>
        ''' Girişe İzin Verme members follow the same numbering as the Zorunlu ones but in a later
        ''' range: fiş özel kod N is 67 + N and kart özel kod N is 70 + N. For example, kart N = 3
        ''' gives 73.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 68
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 69
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 70
        <Description("Kart Özel Kod 1 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme1 = 71
        <Description("Kart Özel Kod 2 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme2 = 72
        <Description("Kart Özel Kod 3 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme3 = 73
        <Description("Kart Özel Kod 4 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme4 = 74
        <Description("Kart Özel Kod 5 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme5 = 75
        ''' <summary>
        ''' After the Girişe İzin Verme block ends at 75, the last G members use 76 to 85. 78 and 79
        ''' are skipped between GAdresZorunlu (77) and GIlZorunlu (80).
        ''' </summary>
        <Description("Yetkili Zorunlu")> GYetkiliZorunlu = 76
        <Description("Adres Zorunlu")> GAdresZorunlu = 77
        ''' <summary>
        ''' GUlkeZorunlu is declared before the İl and İlçe members but holds the larger number, 82.
        ''' Sorted by value, the order is İl (80), İlçe (81), Ülke (82).
        ''' </summary>
        <Description("Ülke Zorunlu")> GUlkeZorunlu = 82
        <Description("İl Zorunlu")> GIlZorunlu = 80
        <Description("İlçe Zorunlu")> GIlceZorunlu = 81
        <Description("E-posta Zorunlu")> GEpostaZorunlu = 83
        <Description("Bölge Kodu Zorunlu")> GBolgeKoduZorunlu = 84
        <Description("Sektör Kodu Zorunlu")> GSektorKoduZorunlu = 85

        ''' <summary>
        ''' The K block starts at 1001. Every G value in Cari is below 100, so value &gt;= 1000
        ''' separates the two blocks in this enum.
        ''' </summary>
        <Description("Borç Hareketleri Evrak Numarası")> KBorcHareketleriEvrakNumarasi = 1001
        <Description("Alacak Hareketleri Evrak Numarası")> KAlacakHareketleriEvrakNumarasi = 1002
        <Description("İndirim Oranı")> KIndirimOrani = 1003
        <Description("Muafiyet Gün")> KMuafiyetGun = 1004
        <Description("Kredi Limiti")> KKrediLimiti = 1005
        <Description("Risk Limiti")> KRiskLimiti = 1006
        <Description("Ödendi Mi?")> KOdendiMi = 1007
        <Description("Etiket Sıra Aralığı")> KEtiketSiraAraligi = 1008
        <Description("Etiket Kolon Aralığı")> KEtiketKolonAraligi = 1009
        <Description("Etiket Adedi")> KEtiketAdedi = 1010
        <Description("Etiket Yanyana Adet")> KEtiketYanyanaAdet = 1011
        <Description("Etiket Sıra Kaydırma")> KEtiketSiraKaydirma = 1012
        <Description("Etiket Kolon Kaydırma")> KEtiketKolonKaydirma = 1013
        <Description("Default Fiş Tipi")> KDefaultFisTipi = 1014
        <Description("Eski Fiş Arama Dönemi")> KEskiFisAramaDonemi = 1015
        ''' <summary>
        ''' The two conversion directions sit next to each other, Döviz/TL at 1016 and TL/Döviz at
        ''' 1017. Banka and Kasa use the same adjacent pairing at their own numbers: 1005 and 1006
        ''' in both.
        ''' </summary>
        <Description("Döviz /TL Çevrimi")> KDovizTlCevrimi = 1016
        <Description("TL/Döviz Çevrimi")> KTlDovizCevrimi = 1017
        <Description("Müşteri Kart Kodu Evrak Numarası")> KMusteriKartKoduEvrakNumarasi = 1018
        <Description("Satıcı Kart Kodu Evrak Numarası")> KSaticiKartKoduEvrakNumarasi = 1019
        <Description("Konumlanacak Bölüm")> KKonumlanacakBolum = 1020
        <Description("Karşı Döviz Çevrimi Uygula")> KKarsiDovizCevrimiUygula = 1021
        <Description("Karşı Döviz Bilgilerini Sat.Al")> KKarsiDovizBilgileriniSatAl = 1022
        ''' <summary>
        ''' Fiş özel kod ön değer N takes 1022 + N, so özel kod 3 is 1025.
        ''' </summary>
        <Description("Fiş Özel Kod Ön Değ. Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1023
        <Description("Fiş Özel Kod Ön Değ. Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1024
        <Description("Fiş Özel Kod Ön Değ. Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1025

        ''' <summary>
        ''' Fiş açıklama ön değer N takes 1025 + N, continuing directly from the özel kod entries
        ''' above.
        ''' </summary>
        <Description("Fiş Açıklama Ön Değ. Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1026
        <Description("Fiş Açıklama Ön Değ. Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1027
        <Description("Fiş Açıklama Ön Değ. Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1028

        ''' <summary>
        ''' Kart özel kod ön değer N takes 1028 + N. For N = 5 this gives 1033.
        ''' </summary>
        <Description("Kart Özel Kod Ön Değ. Özel Kod 1")> KKartOzelKodOnDegerOzelKod1 = 1029
        <Description("Kart Özel Kod Ön Değ. Özel Kod 2")> KKartOzelKodOnDegerOzelKod2 = 1030
        <Description("Kart Özel Kod Ön Değ. Özel Kod 3")> KKartOzelKodOnDegerOzelKod3 = 1031
        <Description("Kart Özel Kod Ön Değ. Özel Kod 4")> KKartOzelKodOnDegerOzelKod4 = 1032
        <Description("Kart Özel Kod Ön Değ. Özel Kod 5")> KKartOzelKodOnDegerOzelKod5 = 1033

        ''' <summary>
        ''' Kart açıklama ön değer N takes 1033 + N and ends at 1038, the highest value in Cari.
        ''' </summary>
        <Description("Kart Açıklama Ön Değ. Açıklama 1")> KKartAciklamaOnDegerAciklama1 = 1034
        <Description("Kart Açıklama Ön Değ. Açıklama 2")> KKartAciklamaOnDegerAciklama2 = 1035
        <Description("Kart Açıklama Ön Değ. Açıklama 3")> KKartAciklamaOnDegerAciklama3 = 1036
        <Description("Kart Açıklama Ön Değ. Açıklama 4")> KKartAciklamaOnDegerAciklama4 = 1037
        <Description("Kart Açıklama Ön Değ. Açıklama 5")> KKartAciklamaOnDegerAciklama5 = 1038

    End Enum
    ''' <summary>
    ''' In Banka the G prefix also appears above 1000: the members from
    ''' GTahsilHareketKalemleriEvrakNosu to GKonumlanilacakBolum hold 1001 to 1009, and the K prefix
    ''' only starts at 1010. For Banka the prefix alone does not show which block a member belongs
    ''' to; the number does.
    ''' </summary>
    Public Enum Banka
        ''' <summary>
        ''' Banka's low block runs from 1 to 37 with 29 unassigned. It has its own flag numbers, 13
        ''' and 14, where Cari uses 16 and 17.
        ''' </summary>
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Banka Ters Bakiye Kontrolü")> GBankayaTersBakiyeKontrolu = 3
        <Description("Tarih Kontrolü")> GTarihKontrolu = 4
        <Description("Cari Kaydı Yapılsın mı?")> GCariKaydiYapilsinMi = 5
        <Description("Muhasebe Kaydı Yapılsın Mı?")> GMuhasebeKaydiYapilsinMi = 6
        <Description("Kasa Kaydı Yapılsın Mı?")> GKasaKaydiYapilsinMi = 7
        <Description("Son Kaydedilen Banka Kart Kodu")> GSonKaydedilenBankaKartKodu = 8
        <Description("Muhasebe Fiş Ön İzleme Formu")> GMuhasebeFisOnIzlemeFormu = 9
        <Description("Mahsup Fişi Tipi İlk Değer")> GMahsupFisiTipiIlkDeger = 10
        <Description("Muhasebe Grup Kodu")> GMuhasebeGrupKodu = 11
        <Description("Devir Fiş Tipi")> GDevirFisTipi = 12
        ''' <summary>
        ''' The flag pair is declared in its numeric place here, after GDevirFisTipi (12), unlike in
        ''' Cari where it is declared near the top but numbered later.
        ''' </summary>
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 13
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 14
        ''' <summary>
        ''' The fiş kalem label pairs for muhasebe, cari and kasa take 15 to 20 in Borç, Alacak
        ''' order. Each Alacak member is therefore its Borç member plus 1, for example 19 to 20 for
        ''' kasa.
        ''' </summary>
        <Description("Muhasebe Fiş Kalem Açıklaması (Borç)")> GMuhasebeFisKalemAciklamasiBorc = 15
        <Description("Muhasebe Fiş Kalem Açıklaması (Alacak)")> GMuhasebeFisKalemAciklamasiAlacak = 16
        <Description("Cari Fiş Kalem Açıklaması (Borç)")> GCariFisKalemAciklamasiBorc = 17
        <Description("Cari Fiş Kalem Açıklaması (Alacak)")> GCariFisKalemAciklamasiAlacak = 18
        <Description("Kasa Fiş Kalem Açıklaması (Borç)")> GKasaFisKalemAciklamasiBorc = 19
        <Description("Kasa Fiş Kalem Açıklaması (Alacak)")> GKasaFisKalemAciklamasiAlacak = 20
        <Description("Özel Devir Fiş Tipi")> GOzelDevirFisTipi = 21
        ''' <summary>
        ''' The six Birleşsin members take 22 to 27 without a gap. Their label ending differs from
        ''' Cari's ("Birleşsin" here, "Birleştir" there), so matching on the label text has to allow
        ''' for both endings.
        ''' </summary>
        <Description("İşlem Cinsi Farklı Olanlar Birleşsin")> GIslemCinsiFarkliOlanlarBirlessin = 22
        <Description("Kart Kodu Farklı Olanlar Birleşsin")> GKartKoduFarkliOlanlarBirlessin = 23
        <Description("Döviz Kodu Farklı Olanlar Birleşsin")> GDovizKoduFarkliOlanlarBirlessin = 24
        <Description("Döviz Cinsi Farklı Olanlar Birleşsin")> GDovizCinsiFarkliOlanlarBirlessin = 25
        <Description("Masraf Merkezi Farklı Olanlar Birleşsin")> GMasrafMerkeziFarkliOlanlarBirlessin = 26
        <Description("Banka Hes.Kodu Farklı Olanlar Birleşsin")> GBankaHesKoduFarkliOlanlarBirlessin = 27
        <Description("Kredi Kartlı Satış Fiş Tipi")> GKrediKartilSatisFisTipi = 28
        ''' <summary>
        ''' 29 is skipped between GKrediKartilSatisFisTipi (28) and this member (30).
        ''' </summary>
        <Description("Cari Hareket Satır Açıklama1-3")> GCariHareketSatirAciklamasi = 30
        <Description("Muhasebe Fişi Satır Birleştirme")> GMuhasebeFisSatirBirlestirme = 31
        ''' <summary>
        ''' Fiş özel kod N Zorunlu takes 31 + N and the matching Girişe İzin Verme member takes 34 +
        ''' N. For example, N = 1 gives 32 and 35.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 32
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 33
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 34
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 35
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 36
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 37

        ''' <summary>
        ''' The upper block of Banka starts with G-prefixed names at 1001. Code that picks members
        ''' by name prefix would count these nine as low-block entries even though their values are
        ''' above 1000.
        ''' </summary>
        <Description("Tahsil Hareket Kalemleri Evrak No'su")> GTahsilHareketKalemleriEvrakNosu = 1001
        <Description("Tediye Hareket Kalemleri Evrak No'su")> GTediyeHareketKalemleriEvrakNosu = 1002
        <Description("Default Fiş Tipi")> GDefaultFisTipi = 1003
        <Description("Eski Fiş Arama Dönemi")> GEskiFisAramaDonemi = 1004
        <Description("Döviz/TL Çevrimi")> GDovizTlCevrimi = 1005
        <Description("TL/Döviz Çevrimi")> GTlDovizCevrimi = 1006
        <Description("Banka Hesap Kodu")> GBankaHesapKodu = 1007
        <Description("Karşı Döviz Çevrimi Uygula")> GKarsiDovizCevrimiUygula = 1008
        <Description("Konumlanılacak Bölüm")> GKonumlanilacakBolum = 1009
        ''' <summary>
        ''' K-prefixed members begin here at 1010. Fiş açıklama ön değer N takes 1009 + N and fiş
        ''' özel kod ön değer N takes 1012 + N, so özel kod 3 is 1015.
        ''' </summary>
        <Description("Fiş Açıklama Ön Değ. Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1010
        <Description("Fiş Açıklama Ön Değ. Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1011
        <Description("Fiş Açıklama Ön Değ. Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1012
        <Description("Fiş Özel Kod Ön Değer Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1013
        <Description("Fiş Özel Kod Ön Değer Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1014
        <Description("Fiş Özel Kod Ön Değer Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1015
    End Enum
    ''' <summary>
    ''' CRM has a single member with value 1, the same number that GDonemBasTar holds in most other
    ''' enums. Only the enum type keeps the two apart.
    ''' </summary>
    Public Enum CRM
        <Description("Departman Parametre Gör")> GDepartmanAktiviteGor = 1
    End Enum
    ''' <summary>
    ''' Depo numbers its low block from 1 to 30 and its K block from 1001 to 1011, both without
    ''' gaps.
    ''' </summary>
    Public Enum Depo
        <Description("Depo Modülü Flagı")> GDepoModuluFlag = 1
        <Description("Renk/Beden Flagı")> GRenkBedenFlag = 2
        <Description("Seri No Flagı")> GSeriNoFlag = 3
        <Description("Parti Takibi Flagı")> GPartiTakibiFlag = 4
        ''' <summary>
        ''' Each boyut has a Kodu member at 2N + 3 and an Açıklaması member at 2N + 4. For N = 3
        ''' that gives 9 and 10; for N = 5 it gives 13 and 14.
        ''' </summary>
        <Description("Boyut 1 Kodu (Renk)")> GBoyut1KoduRenk = 5
        <Description("Boyut 1 Açıklaması")> GBoyut1Aciklamasi = 6
        <Description("Boyut 2 Kodu (Beden)")> GBoyut2KoduBeden = 7
        <Description("Boyut 2 Açıklaması")> GBoyut2Aciklamasi = 8
        <Description("Boyut 3 Kodu")> GBoyut3Kodu = 9
        <Description("Boyut 3 Açıklaması")> GBoyut3Aciklamasi = 10
        <Description("Boyut 4 Kodu")> GBoyut4Kodu = 11
        <Description("Boyut 4 Açıklaması")> GBoyut4Aciklamasi = 12
        <Description("Boyut 5 Kodu")> GBoyut5Kodu = 13
        <Description("Boyut 5 Açıklaması")> GBoyut5Aciklamasi = 14
        ''' <summary>
        ''' The labels on this member and several below contain a typographic apostrophe (’), not
        ''' the ASCII one. A string comparison against the Description text has to use the same
        ''' character.
        ''' </summary>
        <Description("Parti Takibi Evrak No’su")> GPartiTakibiEvrakNo = 15
        <Description("Seri No Evrak No’su")> GSeriNoEvrakNo = 16
        <Description("Seri-2 No Evrak No’su")> GSeri2NoEvrakNo = 17
        <Description("Renk/Bedensiz Kayıt Kontrolü")> GRenkBedensizKayitKontrolu = 18
        <Description("Miktar Eşeleme Takibi")> GMiktarEselemeTakibi = 19
        <Description("Seri No’suz Kayıt Kontrolü")> GSeriNosuzKayitKontrolu = 20
        <Description("Renk/Beden Devrini Fişten Al")> GRenkBedenDevriniFistenAl = 21
        ''' <summary>
        ''' Tanımsız Parti No giriş and çıkış take 22 and 23, and the Renk/Beden seçimi members
        ''' below take 24 (çıkış) and 25 (giriş). The direction order is reversed between the two
        ''' pairs.
        ''' </summary>
        <Description("Tanımsız Parti No Giriş/Alış Kont.")> GTanimsizPartiNoGirisAlisKont = 22
        <Description("Tanımsız Parti No Çıkış/Satış Kont.")> GTanimsizPartiNoCikisSatisKont = 23
        <Description("Çıkış İşlem. Renk/Beden Seçimi")> GCikisIslemRenkBedenSecimi = 24
        <Description("Giriş İşlem. Renk/Beden Seçimi")> GGirisIslemRenkBedenSecimi = 25
        <Description("Otomatik Birim Dönüştürme")> GOtomatikBirimDonusum = 26
        <Description("Depo Talep Takip No")> GDepoTalepTakipNo = 27
        <Description("Depo Parti Kodu Takip No Olsun")> GDepoPartiKoduTakipNoOlsun = 28
        <Description("Depo Talep Karşılama Takip No Zorunlu")> GDepoTalepKarsilamaTakipNoZorunlu = 29
        <Description("Depo Alış Siparişi Miktar Farkı")> GDepoAlisSiparisMiktarFarki = 30
        ''' <summary>
        ''' The K block lists depo codes: main and counter depot at 1001 and 1002, and their "Boş
        ''' Olabilir" counterparts at 1003 and 1004. Each Boş Olabilir member is therefore its code
        ''' member plus 2.
        ''' </summary>
        <Description("Ana Depo Kodu")> KAnaDepoKodu = 1001
        <Description("Karşı Depo Kodu")> KKarsiDepoKodu = 1002
        <Description("Ana Depo Kodu Boş Olabilir")> KAnaDepoKoduBosOlabilir = 1003
        <Description("Karşı Depo Kodu Boş Olabilir")> KKarsiDepoKoduBosOlabilir = 1004
        ''' <summary>
        ''' Members 1005 to 1011 run in unbroken order. The three Kalite variants (1009 to 1011)
        ''' follow the same Red, Kabul, Şartlı Kabul order as the plain ones (1006 to 1008), so each
        ''' Kalite member is its plain counterpart plus 3.
        ''' </summary>
        <Description("Rezerve Depo Kodu")> KRezerveDepoKodu = 1005
        <Description("Red Depo Kodu")> KRedDepoKodu = 1006
        <Description("Kabul Depo Kodu")> KKabulDepoKodu = 1007
        <Description("Şartlı Kabul Depo Kodu")> KSartliKabulDepoKodu = 1008
        <Description("Kalite Red Depo Kodu")> KKaliteRedDepoKodu = 1009
        <Description("Kalite Kabul Depo Kodu")> KKaliteKabulDepoKodu = 1010
        <Description("Kalite Şartlı Kabul Depo Kodu")> KKaliteSartliKabulDepoKodu = 1011
    End Enum
    ''' <summary>
    ''' EFatura's low block is sparse: 1 to 10, 34 to 37, 40 to 43, 50 to 53, 77 to 79, 92 to 94,
    ''' and then 500, 512, 522, 523 and 526 to 529. Its K block covers 1001 to 1049 with 1018
    ''' unassigned. The G values stay below 1000, so value &gt;= 1000 still separates the blocks,
    ''' but value &lt; 100 does not describe the G block here.
    ''' </summary>
    Public Enum EFatura
        ''' <summary>
        ''' The two date members keep 1 and 2, as in most other enums, even though the rest of this
        ''' low block is scattered.
        ''' </summary>
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("E-Fatura Uygula")> GEFaturaUygula = 3
        <Description("Şirket Kodu")> GSirketKodu = 4
        <Description("Vergi Hesap No")> GGVergiHesapNo = 5
        <Description("Giden Mühürsüz")> GGidenMuhursuz = 6
        <Description("Giden Mühürlü")> GGidenMuhurlu = 7
        <Description("Giden Paket")> GGidenPaket = 8
        <Description("Giden Arsiv")> GGidenArsiv = 9
        <Description("Şema Dosyası")> GSemaDosyasi = 10
        ''' <summary>
        ''' Gelen folder members take 34 to 37 and continue at 52 and 53 for the kabul and red
        ''' entries. The incoming set is therefore not one contiguous range.
        ''' </summary>
        <Description("Gelen İndirilen")> GGelenIndirilen = 34
        <Description("Gelen Paket")> GGelenPaket = 35
        <Description("Gelen Onay Bekleyen")> GGelenOnayBekleyen = 36
        <Description("Gelen Arsiv")> GGelenArsiv = 37
        ''' <summary>
        ''' The EFatura entegrator quartet at 40 to 43 and the EArsiv quartet at 526 to 529 keep the
        ''' same internal order (firma, üye kodu, kullanıcı, şifre). Each EArsiv member is its
        ''' EFatura counterpart plus 486; for example, 43 + 486 = 529.
        ''' </summary>
        <Description("EFatura Entegrator Firma")> GEFaturaEntegratorFirma = 40
        <Description("EFatura Üye Kodu")> GEFaturaUyeKodu = 41
        <Description("EFatura Entegrator Kullanıcı")> GEFaturaEntegratorKullanici = 42
        <Description("EFatura Entegrator Şifre")> GEFaturaEntegratorSifre = 43
        <Description("Son İşlem Gören Fatura")> GSonIslemGorenFatura = 50
        <Description("Paket Dosya Dizini")> GPaketDosyaDizini = 51
        <Description("Gelen Kabul Edilen")> GGelenKabulEdilen = 52
        <Description("Gelen Red Edilen")> GGelenRedEdilen = 53
        ''' <summary>
        ''' The three giriş kontrolü members take 77 to 79 here, while the same labels in EIrsaliye
        ''' take 6 to 8.
        ''' </summary>
        <Description("Miktarsız Giriş Kontrolü")> GMiktarsizGirisKontrolu = 77
        <Description("Fiyatsız Giriş Kontrolü")> GFiyatsizGirisKontrolu = 78
        <Description("Tutarsız Giriş Kontrolü")> GTutarsizGirisKontrolu = 79
        <Description("Uluslararası Dosya Formatı")> GUluslararasiDosyaFormati = 92
        <Description("UBL-TR 1.2 Başlama Tarihi")> GUBLTR12BaslamaTarihi = 93
        <Description("Giden İndirilen")> GGidenIndirilen = 94
        ''' <summary>
        ''' Values jump from 94 to 500 here, and the EArsiv members that follow use 512, 522, 523
        ''' and 526 to 529.
        ''' </summary>
        <Description("EArsiv Uygula")> GEArsivUygula = 500
        <Description("Fatura Şema")> GFaturaSema = 512
        <Description("EArsiv Giden")> GEArsivGiden = 522
        ''' <summary>
        ''' This member name contains the dotless ı in "Icın", so string lookups such as Enum.Parse
        ''' must use that exact character rather than a plain i.
        ''' </summary>
        <Description("Earsiv İçin Aşağıdaki Parametreleri Kullan")> GEarsivIcınAsagidakiParametreleriKullan = 523
        <Description("EArsiv Entegrator Firma")> GEArsivEntegratorFirma = 526
        <Description("EArsiv Üye Kodu")> GEArsivUyeKodu = 527
        <Description("EArsiv Entegrator Kullanıcı")> GEArsivEntegratorKullanici = 528
        <Description("EArsiv Entegrator Şifre")> GEArsivEntegratorSifre = 529

        ''' <summary>
        ''' The K block is declared out of numeric order: 1032 to 1036 come before 1013.
        ''' Enum.GetValues, which sorts by value, returns a different order from the source listing.
        ''' </summary>
        <Description("Senaryo Tipi")> KSenaryoTipi = 1001
        <Description("Belge Düzenlemesi")> KBelgeDuzenlemesi = 1002
        <Description("Dövizli Belge")> KDovizliBelge = 1032
        <Description("Belge Tipi")> KBelgeTipi = 1033
        <Description("belge Ek Tipi")> KBelgeEkTipi = 1034
        <Description("Vergi İstisna Kodu")> KVergiIstisnaKodu = 1035
        <Description("Menşei(Ülke Kodu)")> KMenseiUlkeKodu = 1036
        ''' <summary>
        ''' This label and the next end with a space, and an exact comparison against the
        ''' Description text must include it.
        ''' </summary>
        <Description("Belge ID No(Fatura No) Kontrolü ")> KBelgeIDNoKontrolu = 1013
        <Description("E-Fatura Bilgileri Kontrolü ")> KEFaturaBilgileriKontrolu = 1014
        <Description("E-Fatura Yazdırma")> KEFaturaYazdirma = 1017
        <Description("Görüntüleyici Seçimi Tarayıcı")> KGoruntuleyiciSecimiTarayici = 1016
        <Description("Görüntüleyici Seçimi")> KGoruntuleyiciSecimi = 1019
        <Description("ÖKC Kullanımı")> KOKCKullanimi = 1020
        <Description("Ökc Seri No")> KOKCSeriNo = 1021
        <Description("Fiş Tipi")> KFisTipi = 1022
        ''' <summary>
        ''' The Ad and Açık pairs for the oluştur, mühür, paket, gönder and sorgu steps take 1003 to
        ''' 1012 in that order. The pair for step N is 1001 + 2N and 1002 + 2N; N = 4 (gönder) gives
        ''' 1009 and 1010.
        ''' </summary>
        <Description("Oluştur Ad")> KOlusturAd = 1003
        <Description("Oluştur Açık")> KOlusturAcik = 1004
        <Description("Mühür Adı")> KMuhurAd = 1005
        <Description("Mühür Açık")> KMuhurAcik = 1006
        <Description("Paket Adı")> KPaketAd = 1007
        <Description("Paket Açık")> KPaketAcik = 1008
        <Description("Gönder Adı")> KGonderAd = 1009
        <Description("Gönder Açık")> KGonderAcik = 1010
        <Description("Sorgu Adı")> KSorguAd = 1011
        <Description("Sorgu Açık")> KSorguAcik = 1012
        ''' <summary>
        ''' Each Farkliysa member below is its plain counterpart plus 5 (1023 to 1028, up to 1026 to
        ''' 1031). 1027 sits between the two groups and belongs to KEFaturaListelemeYontemi,
        ''' declared further down. Each pair shares identical label text, so the Description alone
        ''' cannot tell a plain member from its Farkliysa counterpart.
        ''' </summary>
        <Description("Üye Kod")> KUyeKod = 1023
        <Description("Kullanıcı")> KKullanici = 1024
        <Description("Şifre")> KSifre = 1025
        <Description("Kullanıcı Bazlı Bağlantı Uygula")> KKullaniciBazliBaglantiUygula = 1026
        <Description("Üye Kod")> KUyeKodFarkliysa = 1028
        <Description("Kullanıcı")> KKullaniciFarkliysa = 1029
        <Description("Şifre")> KSifreFarkliysa = 1030
        <Description("Kullanıcı Bazlı Bağlantı Uygula")> KKullaniciBazliBaglantiUygulaFarkliysa = 1031
        <Description("E-Fatura Listeleme Yöntemi")> KEFaturaListelemeYontemi = 1027
        <Description("Kullanıcı Bazlı Dizin Uygula")> KKullaniciBazliDizinUygula = 1037
        ''' <summary>
        ''' The giden file members take 1038 to 1042.
        ''' </summary>
        <Description("İndirilen Dosya")> KGidenIndirilenDosya = 1038
        <Description("Mühürsüz XML")> KMuhursuzXML = 1039
        <Description("Mühürlü XML")> KMuhurluXML = 1040
        <Description("Paket Dosya")> KPaketDos = 1041
        <Description("Giden Arşivlenen Dosya")> KGidenArsivlenenDos = 1042
        ''' <summary>
        ''' KGelenIndirilenDos holds 1015, filling a slot left in the middle of the earlier numbers,
        ''' while the other gelen file members continue from 1043 to 1047.
        ''' </summary>
        <Description("Gelen İndirilen Dosya")> KGelenIndirilenDos = 1015
        <Description("Gelen Paket Dosya")> KGelenPaketDos = 1043
        <Description("Gelen Onay Bekleyen")> KGelenOnayBekleyen = 1044
        <Description("Gelen Kabul Edilen Dosya")> KGelenKabulEdilenDos = 1045
        <Description("Gelen Red Dosya")> KGelenRedDos = 1046
        <Description("Gelen Arşivlenen Dosya")> KGelenArsivlenenDos = 1047
        ''' <summary>
        ''' The last two members, 1048 and 1049, are the highest values in EFatura.
        ''' </summary>
        <Description("Giden E-Arşivlenen")> KGidenEArsivlenen = 1048
        <Description("E-Fatura Şirket Ana Dizin")> KEFatSirAnaDizin = 1049
    End Enum
    ''' <summary>
    ''' EIrsaliye's low block uses 1 to 25, 73 to 76, 88 and 500 to 504, and its K block runs from
    ''' 1001 to 1036 without gaps.
    ''' </summary>
    Public Enum EIrsaliye
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("E-Irsaliye Uygula")> GEIrsaliyeUygula = 3
        <Description("Uluslararası Dosya Formatı")> GUluslararasiDosyaFormati = 4
        <Description("Son İşlem Gören İrsaliye")> GSonIslemGorenIrsaliye = 5
        <Description("Miktarsız Giriş Kontrolü")> GMiktarsizGirisKontrolu = 6
        <Description("Fiyatsız Giriş Kontrolü")> GFiyatsizGirisKontrolu = 7
        <Description("Tutarsız Giriş Kontrolü")> GTutarsizGirisKontrolu = 8
        ''' <summary>
        ''' The four fiş tipi members take 9 to 12 in the order Alış, Satış, Alış İade, Satış İade.
        ''' Each İade member is its plain counterpart plus 2.
        ''' </summary>
        <Description("Alış Fiş Tipi")> GAlisFisTipi = 9
        <Description("Satış Fiş Tipi")> GSatisFisTipi = 10
        <Description("Alış İade Fiş Tipi")> GAlisIadeFisTipi = 11
        <Description("Satış İade Fiş Tipi")> GSatisIadeFisTipi = 12
        ''' <summary>
        ''' Giden folder members take 13 to 17 and gelen folder members take 18 to 23. The gelen
        ''' side has one more member (Arşivlenen at 23).
        ''' </summary>
        <Description("E-İrsaliye Giden İndirilen")> GGidenIndirilen = 13
        <Description("E-İrsaliye Giden Mühürsüz XML")> GGidenMuhursuz = 14
        <Description("E-İrsaliye Giden Mühürlü XML")> GGidenMuhurlu = 15
        <Description("E-İrsaliye Giden Paket")> GGidenPaket = 16
        <Description("E-İrsaliye Giden Arşivlenen")> GGidenArsiv = 17
        <Description("E-İrsaliye Gelen İndirilen")> GGelenIndirilen = 18
        <Description("E-İrsaliye Gelen Paket")> GGelenPaket = 19
        <Description("E-İrsaliye Gelen Onay Bekleyen")> GGelenOnayBekleyen = 20
        <Description("E-İrsaliye Gelen Kabul Edilen")> GGelenKabulEdilen = 21
        <Description("E-İrsaliye Gelen Red Edilen")> GGelenRedEdilen = 22
        <Description("E-İrsaliye Gelen Arşivlenen")> GGelenArsivlenen = 23
        <Description("Şema Dosyası")> GSemaDosyasi = 24
        <Description("Paket Dosya Dizini")> GPaketDosyaDizini = 25
        ''' <summary>
        ''' After 25 the numbers jump to 73 for the entegratör quartet, which follows the same
        ''' firma, üye kodu, kullanıcı, şifre order as EFatura's 40 to 43.
        ''' </summary>
        <Description("Entegratör Firma")> GEntegratorFirma = 73
        <Description("Entegratör Üye Kodu")> GEntegratorUyeKodu = 74
        <Description("Entegratör Kullanıcı Adı")> GEntegratorKullaniciAdi = 75
        <Description("Entegratör Şifre")> GEntegratorSifre = 76
        ''' <summary>
        ''' 88 is the only low-block value between 76 and 500 in this enum.
        ''' </summary>
        <Description("E-İrsaliye E-Irsaliye Entegratör Farklıysa")> GEFaturaEIrsaliyeEntFarkliysa = 88

        ''' <summary>
        ''' The E-Arşiv members use 500 to 504, starting at the same number, 500, as EFatura's
        ''' GEArsivUygula.
        ''' </summary>
        <Description("E-Arşiv Uygula")> GEArsivUygula = 500
        <Description("E-Arşiv Giden Arşivlenen")> GEArsivGiden = 501
        <Description("E-Arşiv Nüsha Gönderim Şekli")> GEArsivNushaGonderimSekli = 502
        <Description("E-Arşiv Cari Kart E-Posta Tip")> GEArsivCariKartEPostaTip = 503
        <Description("E-Arşiv İrsaliye Şema")> GEArsivIrsaliyeSema = 504

        <Description("Senaryo tipi")> KSenaryoTipi = 1001
        <Description("Belge Düzenleme Tipi")> KBelgeDuzenlemeTipi = 1002
        ''' <summary>
        ''' The Ad-Soyad and Açıklama pairs take the same numbers as EFatura's Ad/Açık pairs: 1003
        ''' to 1012, with step N at 1001 + 2N and 1002 + 2N. A number that means "gönder" in one
        ''' enum therefore means "gönderme" in the other.
        ''' </summary>
        <Description("Oluşturma Ad-Soyad")> KOlusturmaAdSoyad = 1003
        <Description("Oluşturma Açıklama")> KOlusturmaAciklama = 1004
        <Description("Mühürleme Ad-Soyad")> KMuhurlemeAdSoyad = 1005
        <Description("Mühürleme Açıklama")> KMuhurlemeAciklama = 1006
        <Description("Paketleme Ad-Soyad")> KPaketlemeAdSoyad = 1007
        <Description("Paketleme açıklama")> KPaketlemeAciklama = 1008
        <Description("Gönderme Ad-Soyad")> KGondermeAdSoyad = 1009
        <Description("Gönderme Açıklama")> KGondermeAciklama = 1010
        <Description("Sorgulama Ad-Soyad")> KSorgulamaAdSoyad = 1011
        <Description("Sorgulama Açıklama")> KSorgulamaAciklama = 1012
        <Description("Belge ID No")> KBelgeIDNoKontrol = 1013
        ''' <summary>
        ''' Several labels from here to 1021 end with a trailing space, which is part of the
        ''' Description text and matters in exact string matches.
        ''' </summary>
        <Description("E-İrsaliye Bilgileri Kontrol ")> KEIrsaliyeBilgileriKontrol = 1014
        <Description("E-İrsaliye Yazdırma ")> KEIrsaliyeYazdirma = 1015
        <Description("E-İrsaliye Listeleme Yöntemi ")> KEIrsaliyeListelemeYontemi = 1016
        <Description("E-İrsaliye Üye Kod ")> KEIrsUyeKod = 1017
        <Description("E-İrsaliye Kullanıcı ")> KEIrsaliyeKullanici = 1018
        <Description("E-İrsaliye Şifre")> KEIrsaliyeSifre = 1019
        <Description("E-İrsaliye Kullanıcı Bazlı Uygulama")> KEIrsaliyeKulBazUyg = 1020
        <Description("Kullanıcı Bazlı Dizin Uygula ")> KKullaniciBazliDizinUygula = 1021
        ''' <summary>
        ''' Giden file members take 1022 to 1026 and gelen file members 1027 to 1032. The labels
        ''' repeat across the two sides ("İndirilen Dosyalar" appears at both 1022 and 1027), so the
        ''' member name or number, not the label, identifies the direction.
        ''' </summary>
        <Description("İndirilen Dosyalar")> KGidenIndirilenDosyalar = 1022
        <Description("Mühürsüz XML Dosyaları")> KGidenMuhursuzXMLDosyalari = 1023
        <Description("Mühürlü XML Dosyaları")> KGidenMuhurluXMLDosyalari = 1024
        <Description("Paket (ZIP) Dosyaları")> KGidenPaketDosyalari = 1025
        <Description("Arşivlenen Dosyalar")> KGidenArsivlenenDosyalar = 1026
        <Description("İndirilen Dosyalar")> KGelenIndirilenDosyalar = 1027
        <Description("Paket (ZIP) Dosyaları")> KGelenPaketDosyalar = 1028
        <Description("Onay Bekleyen Dosyalar")> KGeleNonayBekleyenDosyalar = 1029
        <Description("Kabul Edilen Dosyalar")> KGelenKabulEdilenDosyalar = 1030
        <Description("Red Edilen Dosyalar")> KGelenRedEdilenDosyalar = 1031
        <Description("Arşivlenen Dosyalar")> KGelenArsivlenenDosyalar = 1032
        ''' <summary>
        ''' After the giden and gelen groups, the last four members continue without a gap from 1033
        ''' to 1036.
        ''' </summary>
        <Description("Arşivlenen")> KArsivlenendosyalar = 1033
        <Description("E-İrsaliye Browser")> KEIrsaliyeBrowser = 1034
        <Description("E-İrsaliye Görüntüleyici Seç")> KEIrsaliyeGoruntuleyiciSec = 1035
        <Description("E-İrsaliye Şirket Ana Dizini")> KSirketAnaDizini = 1036

    End Enum
    ''' <summary>
    ''' YerlesimTeklif has no dönem members, unlike most enums here. Its low block begins directly
    ''' with the özel kod members at 1 and runs to 11; its K block covers 1001 to 1003.
    ''' </summary>
    Public Enum YerlesimTeklif
        ''' <summary>
        ''' Zorunlu N takes N and Girişe İzin Verme N takes 3 + N, so özel kod 2 maps to 2 and 5.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 1
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 2
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 3
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 4
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 5
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 6
        ''' <summary>
        ''' The ön değer members take 7 to 11. The member name order (lazer, büküm, fire, tevfikat,
        ''' oksijen) matches the numeric order.
        ''' </summary>
        <Description("Fiş Ön Değer Lazer Fiyat")> GFisLazerOnDegerFiyat = 7
        <Description("Fiş Ön Değer Büküm Fiyat")> GFisBukumOnDegerFiyat = 8
        <Description("Fiş Ön Değer Fire Fiyat")> GFisFireOnDegerFiyat = 9
        <Description("Fiş Ön Değer Tevfikat Kod")> GFisTevfikatOnDegerKod = 10
        <Description("Fiş Ön Değer Oksjien Fiyat")> GFisOksijenOnDegerFiyat = 11

        ''' <summary>
        ''' K members hold fiş özel kod ön değer N at 1000 + N.
        ''' </summary>
        <Description("Fiş Özel Kod Ön Değer Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1001
        <Description("Fiş Özel Kod Ön Değer Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1002
        <Description("Fiş Özel Kod Ön Değer Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1003
    End Enum
    ''' <summary>
    ''' ServisTeklif has the same member names and values as Teklif further down, except that Teklif
    ''' also has GSatisTeklifOdemePlaniZorunlu at 21. Values from one can be cast to the other only
    ''' for numbers both define.
    ''' </summary>
    Public Enum ServisTeklif
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 3
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 4
        ''' <summary>
        ''' The alış pair takes 5 and 6 and the satış pair 7 and 8. In each pair the Miktarsız entry
        ''' is first and the Bedelsiz entry is its value plus 1.
        ''' </summary>
        <Description("Alış Teklif Miktarsız Girişe İzin Ver")> GAlisTeklifMiktarsizGiriseIzinVer = 5
        <Description("Alış  Teklif Bedelsiz Girişe İzin Ver")> GAlisTeklifBedelsizGiriseIzinVer = 6
        <Description("Satış Teklif Miktarsız Girişe İzin Ver")> GSatisTeklifMiktarsizGiriseIzinVer = 7
        <Description("Satış Teklif Bedelsiz Girişe İzin Ver")> GSatisTeklifBedelsizGiriseIzinVer = 8
        ''' <summary>
        ''' Özel kod Zorunlu N takes 8 + N and Girişe İzin Verme N takes 13 + N. The plasiyer and
        ''' ihraç kayıtlı members at 12 and 13 sit between the two runs.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 9
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 10
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 11
        <Description("Plasiyer Kodu Zorunlu")> GPlasiyerKoduZorunlu = 12
        <Description("İhraç Kayıtlı Zorunlu")> GIhracKayitliZorunlu = 13
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 14
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 15
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 16
        <Description("İhraç Kayıtlı KDV Dahil Mi")> GFisIhracKayitliKdvVarMi = 17
        <Description("Plasiyer Erişim Kısıtlaması")> GPlasiyerErisimKisitlama = 18
        <Description("İhraç Kayıtlı KDV Dahil Mi")> GPlasiyerBaskaPlasiyerKayitİzinVerme = 19
        <Description("Evrak No Kontrolü")> GEvrakNoKontrolu = 20

        ''' <summary>
        ''' The K block runs from 1001 to 1012 with 1008 unassigned, between
        ''' KFisAciklamaOnDegerAciklama3 (1007) and KTeslimatSekli (1009).
        ''' </summary>
        <Description("Varsayılan Cari")> KDefaultCari = 1001
        <Description("Fiş Özel Kod Ön Değer Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1002
        <Description("Fiş Özel Kod Ön Değer Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1003
        <Description("Fiş Özel Kod Ön Değer Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1004
        <Description("Fiş Açıklama Ön Değ. Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1005
        <Description("Fiş Açıklama Ön Değ. Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1006
        <Description("Fiş Açıklama Ön Değ. Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1007
        <Description("Teslimat Şekli")> KTeslimatSekli = 1009
        <Description("İhraç Kayıtlı")> KIhracKayitli = 1010
        <Description("Satınalma Talep Oluştur")> KSatinalmaTalepOlustur = 1011
        <Description("Plasiyer Kodu")> KPlasiyerKodu = 1012
    End Enum
    ''' <summary>
    ''' Fatura's low block is continuous from 1 to 90. Its K block covers 1001 to 1040 with 1004
    ''' unassigned.
    ''' </summary>
    Public Enum Fatura
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        ''' <summary>
        ''' The five Ödeme Planı members take 3 to 7. The TL and Döviz yuvarlama tutarı entries are
        ''' adjacent at 4 and 5.
        ''' </summary>
        <Description("Ödeme Planı Vade Tarihi Yuvarlama")> GOdemePlaniVadeTarihiYuvarlama = 3
        <Description("Ödeme Planı Yuvarlama Tutarı TL")> GOdemePlaniYuvarlamaTutariTl = 4
        <Description("Ödeme Planı Yuvarlama Tutarı Döviz")> GOdemePlaniYuvarlamaTutariDoviz = 5
        <Description("Ödeme Planı Yuvarlama Şekli")> GOdemePlaniYuvarlamaSekli = 6
        <Description("Ödeme Planı Yuvarlama Yeri")> GOdemePlaniYuvarlamaYeri = 7
        <Description("Muhasebe Kaydı Yapılsın Mı?")> GMuhasebeKaydiYapilsinMi = 8
        <Description("Muh.İşlerken İskontolar Düşülsün Mü?")> GMuhIslerkenIskontolarDusulsunMu = 9
        <Description("Muh.İşlerken Stok SMM Yansıtması Yap")> GMuhIslerkenStokSMMYansitmasiYap = 10
        <Description("Muh.Miktar Entegrasyonu")> GMuhMiktarEntegrasyonu = 11
        ''' <summary>
        ''' Kasa and Banka each have a kaydı, seçimi and kart kodu triple, at 12 to 14 and 15 to 17.
        ''' Each Banka member is its Kasa counterpart plus 3.
        ''' </summary>
        <Description("Kasa Kaydı")> GKasaKaydi = 12
        <Description("Kasa Seçimi")> GKasaSecimi = 13
        <Description("Kasa Kart Kodu")> GKasaKartKodu = 14
        <Description("Banka Kaydı")> GBankaKaydi = 15
        <Description("Banka Seçimi")> GBankaSecimi = 16
        <Description("Banka Kart Kodu")> GBankaKartKodu = 17
        <Description("Tahsilat Kapama Kontrolü")> GTahsilatKapamaKontrolu = 18
        <Description("Muhasebe Hesapları Birleştir")> GMuhasebeHesaplariBirlestir = 19
        <Description("Muhasebe Fiş Ön İzleme Formu")> GMuhasebeFisOnIzlemeFormu = 20
        <Description("Mahsup Fişi Tipi İlk Değer")> GMahsupFisiTipiIlkDeger = 21
        <Description("Kapalı Faturayı Cariye İşle")> GKapaliFaturayiCariyeIsle = 22
        <Description("Muhasebe Bağlantısında Kasa Seçimi")> GMuhasebeBaglantisindaKasaSecimi = 23
        <Description("Default Muhasebe Kasa Kodu")> GDefaultMuhasebeKasaKodu = 24
        <Description("Muhasebe Grup Kodu")> GMuhasebeGrupKodu = 25
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 26
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 27
        ''' <summary>
        ''' These two member names contain the dotless ı in "Aciklaması", while the matching members
        ''' in Cari, Banka and Kasa use a plain i. Code written against one enum's spelling does not
        ''' compile against another's.
        ''' </summary>
        <Description("Muhasebe Fiş Kalem Açıklaması (Borç)")> GMuhasebeFisKalemAciklamasıBorc = 28
        <Description("Muhasebe Fiş Kalem Açıklaması (Alacak)")> GMuhasebeFisKalemAciklamasıAlacak = 29
        ''' <summary>
        ''' The açıklama pairs for cari fiş, cari kapama, kasa and banka take 30 to 37, each as a
        ''' Borç/Alacak pair with Alacak at Borç plus 1.
        ''' </summary>
        <Description("Cari Fiş Kalem Açıklaması (Borç)")> GCariFisKalemAciklamasiBorc = 30
        <Description("Cari Fiş Kalem Açıklaması (Alacak)")> GCariFisKalemAciklamasiAlacak = 31
        <Description("Cari Kapama Açıklaması (Borç)")> GCariKapamaAciklamasiBorc = 32
        <Description("Cari Kapama Açıklaması (Alacak)")> GCariKapamaAciklamasiAlacak = 33
        <Description("Kasa Kalem Açıklaması (Borç)")> GKasaKalemAciklamasiBorc = 34
        <Description("Kasa Kalem Açıklaması (Alacak)")> GKasaKalemAciklamasiAlacak = 35
        <Description("Banka Kalem Açıklaması (Borç)")> GBankaKalemAciklamasiBorc = 36
        <Description("Banka Kalem Açıklaması (Alacak)")> GBankaKalemAciklamasiAlacak = 37
        <Description("Yuvarlama Üst Limiti")> GYuvarlamaUstLimiti = 38
        ''' <summary>
        ''' Members 39 through 53 form an unbroken run of fifteen Birleşsin switches.
        ''' gSerNoBilgileriFarkliOlanlarBirlessin at 76 carries the same label ending but sits
        ''' outside this range.
        ''' </summary>
        <Description("Depo Kodu Farklı Olanlar Birleşsin")> GDepoKoduFarkliOlanlarBirlessin = 39
        <Description("Döviz Kodu Farklı Olanlar Birleşsin")> GDovizKoduFarkliOlanlarBirlessin = 40
        <Description("Döviz Cinsi Farklı Olanlar Birleşsin")> GDovizCinsiFarkliOlanlarBirlessin = 41
        <Description("Barkod Kodu Farklı Olanlar Birleşsin")> GBarkodKoduFarkliOlanlarBirlessin = 42
        <Description("Parti Kodu Farklı Olanlar Birleşsin")> GPartiKoduFarkliOlanlarBirlessin = 43
        <Description("KDV Oranı Farklı Olanlar Birleşsin")> GKDVOraniFarkliOlanlarBirlessin = 44
        <Description("Renk/Beden Kodları Farklı Olanlar Birleşsin")> GRenkBedenKodlariFarkliOlanlarBirlessin = 45
        <Description("Fiyat Numarası Farklı Olanlar Birleşsin")> GFiyatNumarasiFarkliOlanlarBirlessin = 46
        <Description("Fiyatı Farklı Olanlar Birleşsin")> GFiyatiFarkliOlanlarBirlessin = 47
        <Description("Döviz Fiyatı Farklı Olanlar Birleşsin")> GDovizFiyatiFarkliOlanlarBirlessin = 48
        <Description("İskonto Oranları Farklı Olanlar Birleşsin")> GIskontoOraniFarkliOlanlarBirlessin = 49
        <Description("İskonto Tutarları Farklı Olanlar Birleşsin")> GIskontoTutariFarkliOlanlarBirlessin = 50
        <Description("Vade Tarihi Farklı Olanlar Birleşsin")> GVadeTarihiFarkliOlanlarBirlessin = 51
        <Description("Masraf Merkezi Farklı Olanlar Birleşsin")> GMasrafMerkeziFarkliOlanlarBirlessin = 52
        <Description("ÖTV Bilgileri Farklı Olanlar Birleşsin")> GOTVBilgileriFarkliOlanlarBirlessin = 53
        <Description("Miktar Hesaplama Formülü")> GMiktarHesaplamaFormulu = 54
        <Description("Kalem İskontolarını Yuvarla")> GKalemIskontolariniYuvarla = 55
        <Description("Cari Hareket Satırı Özel Kod")> GCariHareketSatiriOzelKod = 56
        <Description("Alış Faturasında Detaylı Cari Kaydı")> GAlisFaturasindaDetayliCariKaydi = 57
        <Description("Satış Faturasında Detaylı Cari Kaydı")> GSatisFaturasindaDetayliCariKaydi = 58
        <Description("Otomatik Ortalama Vade Hesaplama")> GOtomatikOrtalamaVadeHesaplama = 59
        <Description("Kalem Satır Sayısı")> GKalemSatiriSayisi = 60
        <Description("Kapalın Fişlerde Kredi/Risk Limiti Kontrolü")> GKapalinFislerdeKrediRiskLimitiKontrolu = 61
        <Description("Cari İskonto Oranını Kredi Limitine Göre Taşı")> GCariIskontoOraniniKrediLimitineGoreTasi = 62
        <Description("KDV Detaylarını Yuvarla")> GKDVDetaylariniYuvarla = 63
        <Description("Kredi Risk Limitini Aşan Satıra Git")> GKrediRiskLimitiAsanSatiraGit = 64
        <Description("Hesaplanacak Miktar No")> GHesaplanacakMiktarNo = 65
        <Description("Net Tutarı Açıklama Sahasına Aktar")> GNetTutariAciklamaSahasinaAktar = 66
        <Description("Sıfır Tutarlı Fatura İçin Cari Kaydı")> GSifirTutarliFaturaIcinCariKaydi = 67
        <Description("Kayıttan Önce Yazdırma")> GKayittanOnceYazdirma = 68
        <Description("KDV Tutarlarını Değiştir")> GKDVTutarlariniDegistir = 69
        ''' <summary>
        ''' Müstahsil Makbuzu Fiş Tipi N takes 69 + N, from 70 to 72.
        ''' </summary>
        <Description("Müstahsil Makbuzu Fiş Tipi 1")> GMuhtahsilMakbuzuFisTipi1 = 70
        <Description("Müstahsil Makbuzu Fiş Tipi 2")> GMuhtahsilMakbuzuFisTipi2 = 71
        <Description("Müstahsil Makbuzu Fiş Tipi 3")> GMuhtahsilMakbuzuFisTipi3 = 72
        <Description("Fiyat Değ.İnd.Oranı Sahası Doluysa")> GFiyatDegIndOraniSahasiDoluysa = 73
        <Description("Tek Dövizli Faturada Döv. Hesaplama Şekli")> GTekDovizliFaturadaDovHesaplamaSekli = 74
        <Description("Fişte Tutarı Miktar ve Fiyattan Oto.Hesapla")> GFisteTutariMiktarVeFiyattanOtoHesapla = 75
        ''' <summary>
        ''' This name starts with a lowercase g. VB identifiers are case-insensitive, so a reference
        ''' written with a capital G still compiles, but ToString returns
        ''' "gSerNoBilgileriFarkliOlanlarBirlessin" and a case-sensitive Enum.Parse needs the
        ''' lowercase spelling.
        ''' </summary>
        <Description("Ser No Bilgileri Farklı Olanlar Birleşsin")> gSerNoBilgileriFarkliOlanlarBirlessin = 76
        <Description("Fatura Girişinde Vade Tarihi Kont.")> GFaturaGirisindeVadeTarihiKont = 77
        <Description("Muh.Entegrasyon Par./Tahsil Fiş Tipi")> GMuhEntegrasyonParTahsilFisTipi = 78
        <Description("Muh.Entegrasyon Par./Tediye Fiş Tipi")> GMuhEntegrasyonParTediyeFisTipi = 79
        <Description("(SMM Yansıtma)Fatura Fiş Tipleri")> GSMMYansitmaFaturaFisTipleri = 80
        ''' <summary>
        ''' Özel kod Zorunlu N takes 80 + N. The four Girişe İzin Ver members at 84 to 87 come next,
        ''' followed by özel kod Girişe İzin Verme N at 87 + N.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 81
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 82
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 83
        ''' <summary>
        ''' The alış Miktarsız and Bedelsiz entries take 84 and 85, and the satış ones take 86 and
        ''' 87. Each satış member is its alış counterpart plus 2.
        ''' </summary>
        <Description("Alış Fatura Miktarsız Girişe İzin Ver")> GAlisFaturaMiktarsizGiriseIzinVer = 84
        <Description("Alış Fatura Bedelsiz Girişe İzin Ver")> GAlisFaturaBedelsizGiriseIzinVer = 85
        <Description("Satış Fatura Miktarsız Girişe İzin Ver")> GSatisFaturaMiktarsizGiriseIzinVer = 86
        <Description("Satış Fatura Bedelsiz Girişe İzin Ver")> GSatisFaturaBedelsizGiriseIzinVer = 87
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 88
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 89
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 90

        ''' <summary>
        ''' 1004 is skipped between KSatisFisEvrakKontrolu (1003) and KKayitOncesindeOdemePlanGirisi
        ''' (1005).
        ''' </summary>
        <Description("Fatura Default Kdv Kısım No")> KFaturaDefaultKdvKisimNo = 1001
        <Description("Alış Fiş Evrak Kontrolü")> KAlisFisEvrakKontrolu = 1002
        <Description("Satış Fiş Evrak No Kontrolü")> KSatisFisEvrakKontrolu = 1003
        <Description("Kayıt Öncesinde Ödeme Plan Girişi")> KKayitOncesindeOdemePlanGirisi = 1005
        <Description("Ödeme Plan Grup No")> KOdemePlanGrupNo = 1006
        <Description("Taksitlendirme Grup No")> KTaksitlendirmeGrupNo = 1007
        <Description("Vade Farkı Grup No")> KVadeFarkiGrupNo = 1008
        <Description("Default Fatura Kalemleri Satır Tipi")> KDefaultFaturaKalemleriSatirTipi = 1009
        <Description("Default Fiş Tipi")> KDefaultFisTipi = 1010
        <Description("Eski Fiş Arama Dönemi")> KEskiFisAramaDonemi = 1011
        <Description("Otomatik Formül Uygula")> KOtomatikFormulUygula = 1012
        <Description("Fiş Özel Kod Ön Değer Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1013
        <Description("Fiş Özel Kod Ön Değer Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1014
        <Description("Fiş Özel Kod Ön Değer Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1015
        ''' <summary>
        ''' The transfer file-name members use 1016 to 1019 in the order fişten dizayn, fişten data,
        ''' dosyadan dizayn, dosyadan data. The same order appears in Irsaliye at 1010 to 1013 and
        ''' in Siparis at 1010 to 1013.
        ''' </summary>
        <Description("Fişten Dosyaya Transfer Dizayn Dosya Adı")> KFistenDosyayaTransferDizaynDosyaAdi = 1016
        <Description("Fişten Dosyaya Transfer Data Dosya Adı")> KFistenDosyayaTransferDataDosyaAdi = 1017
        <Description("Dosyadan Fişe Transfer Dizayn Dosya Adı")> KDosyadanFiseTransferDizaynDosyaAdi = 1018
        <Description("Dosyadan Fişe Transfer Data Dosya Adı")> KDosyadanFiseTransferDataDosyaAdi = 1019
        <Description("Alış Fiş Evrak Kontrol Şekli")> KAlisFisEvrakKontrolSekli = 1020
        <Description("Satış Fiş Evrak Kontrol Şekli")> KSatisFisEvrakKontrolSekli = 1021
        <Description("İptal Fatura Girildiğinde Uyarı Yap")> KIptalFaturaGirildigindeUyariYap = 1022
        <Description("Fiş Tipi Kullanım Şekli")> KFisTipiKullanimSekli = 1023
        ''' <summary>
        ''' This name contains dotless ı characters ("Tanımsız"), while the similar Irsaliye member
        ''' KTanimsizSaticiKartKoduKontrolu uses plain i. Each has to be spelled as declared.
        ''' </summary>
        <Description("Tanımsız Satıcı Kart Kontrolü")> KTanımsızSaticiKartKontrolu = 1024
        <Description("Nakli Yekün Evrak No Taşı")> KNakliYekunEvrakNoTasi = 1025
        <Description("Nakli Yekün Evrak Taşıma Tipi")> KNakliYekunEvrakTasimaTipi = 1026
        <Description("Ödeme Tip Özel Kodu")> KOdemeTipOzelKodu = 1027
        <Description("Konumlanılacak Bölüm")> KKonumlanacakBolum = 1028
        <Description("Muhasebe Kaydı")> KMuhasebeKaydi = 1029
        <Description("Alış Fiş Yazıldı Kontrolü")> KAlisFisYazildiKontrolu = 1030
        <Description("Satış Fiş Yazıldı Kontrolü")> KSatisFisYazildiKontrolu = 1031

        ''' <summary>
        ''' Fiş açıklama ön değer N takes 1031 + N, and fiş özel kod ön değer N further up takes
        ''' 1012 + N.
        ''' </summary>
        <Description("Fiş Açıklama Ön Değer Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1032
        <Description("Fiş Açıklama Ön Değer Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1033
        <Description("Fiş Açıklama Ön Değ. Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1034

        ''' <summary>
        ''' The defaults run alış fiş tipi, satış fiş tipi, alış cari, satış cari at 1035 to 1038.
        ''' Siparis lists the fiş tipi pair in satış-then-alış order instead, so the pattern of
        ''' values differs between the two enums.
        ''' </summary>
        <Description("Default Alış Fiş Tipi")> KDefaultAlisFisTipi = 1035
        <Description("Default Satış Fiş Tipi")> KDefaultSatisFisTipi = 1036
        <Description("Default Alış Cari")> KDefaultAlisCari = 1037
        <Description("Default Satış Cari")> KDefaultSatisCari = 1038
        ''' <summary>
        ''' The last two members, 1039 and 1040, are the highest K values in Fatura.
        ''' </summary>
        <Description("Alış Fatura Evrak No Kontrolü")> KAlisFaturaEvrakNoKontrolu = 1039
        <Description("Satış Fatura Evrak No Kontrolü")> KSatisFaturaEvrakNoKontrolu = 1040

    End Enum
    ''' <summary>
    ''' Irsaliye's low block runs from 1 to 19 and its K block from 1001 to 1028, both without gaps.
    ''' Shared labels land on different numbers than in Fatura; for example, KDefaultFisTipi is 1005
    ''' here and 1010 there.
    ''' </summary>
    Public Enum Irsaliye
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 3
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 4
        <Description("Kalem Satır Sayısı")> GKalemSatirSayisi = 5
        <Description("İrsaliye Fiş. Kredi/Risk Lim.Kontrolü")> GIrsaliyeFisKrediRiskLimKontrolu = 6
        <Description("Fatura Fişinde Adres")> GFaturaFisineAdres = 7
        <Description("Net Tutarı Açıklama Sahasına Aktar")> GNetTutariAciklamaSahasinaAktar = 8
        <Description("Kayıt Öncesi Yazdırma")> GKayitOncesiYazdirma = 9
        ''' <summary>
        ''' Özel kod Zorunlu N takes 9 + N and Girişe İzin Verme N takes 16 + N. The four alış/satış
        ''' Girişe İzin Ver entries at 13 to 16 sit between them.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 10
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 11
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 12
        <Description("Alış Irsaliye Miktarsız Girişe İzin Ver")> GAlisIrsaliyeMiktarsizGiriseIzinVer = 13
        <Description("Alış Irsaliye Bedelsiz Girişe İzin Ver")> GAlisIrsaliyeBedelsizGiriseIzinVer = 14
        <Description("Satış Irsaliye Miktarsız Girişe İzin Ver")> GSatisIrsaliyeMiktarsizGiriseIzinVer = 15
        <Description("Satış Irsaliye Bedelsiz Girişe İzin Ver")> GSatisIrsaliyeBedelsizGiriseIzinVer = 16
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 17
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 18
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 19

        ''' <summary>
        ''' The evrak no kontrolü pair takes 1002 and 1003, while the kontrol şekli pair below takes
        ''' 1014 and 1015. Each şekli member is its kontrolü counterpart plus 12.
        ''' </summary>
        <Description("İrsaliye Default Kdv Kısım No")> KIrsaliyeDefaultKDVKisimNo = 1001
        <Description("Alış İrsaliye Evrak No Kontrolü")> KAlisIrsaliyeEvrakNoKontrolu = 1002
        <Description("Satış İrsaliye Evrak No Kontrolü")> KSatisIrsaliyeEvrakNoKontrolu = 1003
        <Description("Plan Girişi")> KPlanGirisi = 1004
        <Description("Default Fiş Tipi")> KDefaultFisTipi = 1005
        <Description("Eski Fiş Arama Dönemi")> KEskiFisAramaDonemi = 1006
        ''' <summary>
        ''' Fiş özel kod ön değer N takes 1006 + N and fiş açıklama ön değer N takes 1021 + N.
        ''' </summary>
        <Description("Fiş Özel Kod Ön Değer Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1007
        <Description("Fiş Özel Kod Ön Değer Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1008
        <Description("Fiş Özel Kod Ön Değer Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1009
        <Description("Fişten Dosyaya Transfer Dizayn Dosya Adı")> KFistenDosyayaTransferDizaynDosyaAdi = 1010
        <Description("Fişten Dosyaya Transfer Data Dosya Adı")> KFistenDosyayaTransferDataDosyaAdi = 1011
        <Description("Dosyadan Fişe Transfer Dizayn Dosya Adı")> KDosyadanFiseTransferDizaynDosyaAdi = 1012
        <Description("Dosyadan Fişe Transfer Data Dosya Adı")> KDosyadanFiseTransferDataDosyaAdi = 1013
        <Description("Alış İrsaliye Evrak No Kontrol Şekli")> KAlisIrsaliyeEvrakNoKontrolSekli = 1014
        <Description("Satış İrsaliye Evrak No Kontrol Şekli")> KSatisIrsaliyeEvrakNoKontrolSekli = 1015
        <Description("İptal İrs. Girildiğinde Uyarı Yap")> KIptalIrsGirildigindeUyariYap = 1016
        <Description("Fiş Tipi Kullanım Şekli")> KFisTipiKullanimSekli = 1017
        <Description("Tanımsız Satıcı Kart Kodu Kontrolü")> KTanimsizSaticiKartKoduKontrolu = 1018
        <Description("Nakli Yekün Evrak No Taşı")> KNakliYekunEvrakNoTasi = 1019
        <Description("Nakli Yekün Evrak No Taşıma Tipi")> KNakliYekunEvrakNoTasimaTipi = 1020
        <Description("Konumlanacak Bölüm")> KKonumlanacakBolum = 1021
        <Description("Fiş Açıklama Ön Değer Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1022
        <Description("Fiş Açıklama Ön Değer Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1023
        <Description("Fiş Açıklama Ön Değer Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1024
        ''' <summary>
        ''' The defaults follow the same alış fiş tipi, satış fiş tipi, alış cari, satış cari order
        ''' as Fatura, here at 1025 to 1028.
        ''' </summary>
        <Description("Default Alış Fiş Tipi")> KDefaultAlisFisTipi = 1025
        <Description("Default Satış Fiş Tipi")> KDefaultSatisFisTipi = 1026
        <Description("Default Alış Cari")> KDefaultAlisCari = 1027
        <Description("Default Satış Cari")> KDefaultSatisCari = 1028

    End Enum
    ''' <summary>
    ''' Kasa's low block runs from 1 to 38 without gaps. Its K block covers 1001 to 1009 and then
    ''' jumps to 1026 to 1033, leaving 1010 to 1025 unassigned.
    ''' </summary>
    Public Enum Kasa
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Kasa Ters Bakiye Kontrolü")> GKasaTersBakiyeKontrolu = 3
        <Description("Tarih Kontrolü")> GTarihKontrolu = 4
        <Description("Cari Kaydı Yapılsın Mı?")> GCariKaydiYapilsinMi = 5
        <Description("Muhasebe Kaydı Yapılsın Mı?")> GMuhasebeKaydiYapilsinMi = 6
        <Description("Son Kaydedilen Kasa Kart Kodu")> GSonKaydedilenKasaKartKodu = 7
        <Description("Muhasebe Fiş Ön İzleme Formu")> GMuhasebeFisOnIzlemeFormu = 8
        <Description("Mahsup Fişi Tipi İlk Değer")> GMahsupFisiTipiIlkDeger = 9
        <Description("Muhasebe Grup Kodu")> GMuhasebeGrupKodu = 10
        ''' <summary>
        ''' The gelir and gider makbuzu muhasebe hesap kodu members take 11 and 12.
        ''' </summary>
        <Description("Gelir Makbuzu Muhasebe Hesap Kodu")> GGelirMakbuzuMuhasebeHesapKodu = 11
        <Description("Gider Makbuzu Muhasebe Hesap Kodu")> GGiderMakbuzuMuhasebeHesapKodu = 12
        <Description("Devir Fiş Tipi")> GDevirFisTipi = 13
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 14
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 15
        <Description("Muhasebe Fiş Kalem Açıklaması (Borç)")> GMuhasebeFisKalemAciklamasiBorc = 16
        <Description("Muhasebe Fiş Kalem Açıklaması (Alacak)")> GMuhasebeFisKalemAciklamasiAlacak = 17
        <Description("Cari Fiş Kalem Açıklaması (Borç)")> GCariFisKalemAciklamasiBorc = 18
        <Description("Cari Fiş Kalem Açıklaması (Alacak)")> GCariFisKalemAciklamasiAlacak = 19
        <Description("Özel Devir Fiş Tipi")> GOzelDevirFisTipi = 20
        <Description("İşlem Cinsi Farklı Olanlar Birleşsin")> GIslemCinsiFarkliOlanlarBirlessin = 21
        ''' <summary>
        ''' The döviz kodu and cinsi members alternate for sets 1 and 2: kodu N at 20 + 2N and cinsi
        ''' N at 21 + 2N. For N = 2 this gives 24 and 25.
        ''' </summary>
        <Description("Döv. Kodu 1 Farklı Olanlar Birleşsin")> GDovKodu1FarkliOlanlarBirlessin = 22
        <Description("Döv. Cinsi 1 Farklı Olanlar Birleşsin")> GDovCinsi1FarkliOlanlarBirlessin = 23
        <Description("Döv. Kodu 2 Farklı Olanlar Birleşsin")> GDovKodu2FarkliOlanlarBirlessin = 24
        <Description("Döv. Cinsi 2 Farklı Olanlar Birleşsin")> GDovCinsi2FarkliOlanlarBirlessin = 25
        <Description("Cari Kodu Farklı Olanlar Birleşsin")> GCariKoduFarkliOlanlarBirlessin = 26
        <Description("Masraf Mer. Farklı Olanlar Birleşsin")> GMasrafMerFarkliOlanlarBirlessin = 27
        <Description("Kasa Kodu Farklı Olanlar Birleşsin")> GKasaKoduFarkliOlanlarBirlessin = 28
        <Description("Eski Fiş Tarih Değiştirme")> GEskiFisTarihiDegistirme = 29
        <Description("Fişlerde Cari Kodsuz Giriş Kont.")> GFislerdeCariKodsuzGirisKont = 30
        <Description("Cari Bağ.Bil./Cari Hareket Sat. Açk.")> GCariBagBilCariHareketSatAcik = 31
        <Description("Muhasebe Fişi Satır Birleştirme")> GMuhasebeFisiSatirBirlestirme = 32
        ''' <summary>
        ''' Özel kod Zorunlu N takes 32 + N and Girişe İzin Verme N takes 35 + N, which closes the
        ''' low block at 38.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 33
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 34
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 35
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 36
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 37
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 38

        <Description("Tahsil Hareket Kalemleri Evrak No'su")> KTahsilHareketKalemleriEvrakNosu = 1001
        <Description("Tediye Hareket Kalemleri Evrak No'su")> KTediyeHareketKalemleriEvrakNosu = 1002
        <Description("Default Fiş Tipi")> KDefaultFisTipi = 1003
        <Description("Eski Fiş Arama Dönemi")> KEskiFisAramaDonemi = 1004
        <Description("Döviz/TL Çevrimi")> KDovizTlCevrimi = 1005
        <Description("TL/Döviz Çevrimi")> KTlDovizCevrimi = 1006
        <Description("Karşı Döviz Çevrimi Uygula")> KKarsiDovizCevrimiUygula = 1007
        <Description("Kasa Kodu")> KKasaKodu = 1008
        ''' <summary>
        ''' This name contains the dotless ı ("Konumlanılacak"), while Cari and Fatura spell the
        ''' similar member KKonumlanacakBolum. Code moving between enums cannot reuse the same
        ''' identifier.
        ''' </summary>
        <Description("Konumlanılacak Bölüm")> KKonumlanılacakBolum = 1009
        ''' <summary>
        ''' Values jump from 1009 to 1026 here. The remaining members run without gaps to 1033, with
        ''' açıklama ön değer N at 1027 + N and özel kod ön değer N at 1030 + N.
        ''' </summary>
        <Description("Şirket Kodu")> KSirketKodu = 1026
        <Description("Şirket Dönemi")> KSirketDonemi = 1027
        <Description("Fiş Açıklama Ön Değ. Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1028
        <Description("Fiş Açıklama Ön Değ. Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1029
        <Description("Fiş Açıklama Ön Değ. Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1030
        <Description("Fiş Özel Kod Ön Değer Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1031
        <Description("Fiş Özel Kod Ön Değer Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1032
        <Description("Fiş Özel Kod Ön Değer Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1033
    End Enum
    ''' <summary>
    ''' Muhasebe's low block runs from 1 to 42 without gaps. Its K block covers 1001 to 1050 with
    ''' 1042 unassigned.
    ''' </summary>
    Public Enum Muhasebe
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Ara Hesaba Fiş Girişi")> GAraHesabaFisGirisi = 3
        <Description("Dengesiz Fiş Kaydı")> GDengesizFisKaydi = 4
        <Description("Yevmiye Onay Tarihi")> GYevmiyeOnayTarihi = 5
        <Description("Onaylı Yevmiye Borç Toplamı")> GOnayliYevmiyeBorcToplami = 6
        <Description("Onaylı Yevmiye Alacak Toplamı")> GOnayliYevmiyeAlacakToplami = 7
        <Description("Yevmiye Madde No")> GYevmiyeMaddeNo = 8
        <Description("Açılış Fiş Tipi")> GAcilisFisTipi = 9
        <Description("Kapanış Fiş Tipi")> GKapanisFisTipi = 10
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 11
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 12
        <Description("Miktarlı Muhasebe Takibi")> GMiktarliMuhasebeTakibi = 13
        <Description("Kur Farkı Fiş Tipi")> GKurFarkiFisTipi = 14
        ''' <summary>
        ''' The Kar and Zarar kur farkı hesap kodu members sit next to each other at 15 and 16,
        ''' unlike Cari, where the similar pair is at 31 and 41.
        ''' </summary>
        <Description("Kur Farkı Hesap Kodu (Kar)")> GKurFarkiHesapKoduKar = 15
        <Description("Kur Farkı Hesap Kodu (Zarar)")> GKurFarkiHesapKoduZarar = 16
        <Description("Formda Düzeltme Yapılsın Mı?")> GFormdaDuzeltmeYapilsinMi = 17
        <Description("Satır Sıralama Kod ve Açıklamaya Göre Yapılsın")> GSatirSiralamaKodVeAciklamayaGoreYapilsin = 18
        <Description("Geçmiş Yıl Değerlerinin Alınacağı Şirket Kodu - Şirket Dönemi")> GGecmisYilDegerlerininAlinacagiSirketKoduSirketDonemi = 19
        <Description("Dönem Sonu Envanteri/Mallara Göre Ara Toplam")> GDonemSonuEnvanteriMallaraGoreAraToplam = 20
        <Description("Satışların Mal. Tab. Virman İşlemleri/Virman Tutar Girişi")> GSatislerinMalTabVirmanIslemleriVirmanTutarGirisi = 21
        <Description("Geçersiz Evrak Tarihi")> GGercersizEvrakTarihi = 22
        <Description("Genişletilmiş Açk. Param./En Çok Satır Sayısı")> GGenisletilmilAckParamEnCokSatirSayisi = 23
        <Description("Genişletilmiş Açk. Param./Kolon Genişliği")> GGenisletilmisAckParamKolonGenisligi = 24
        ''' <summary>
        ''' Genişletilmiş açıklama parametreleri N takes 24 + N, from 25 for N = 1 to 32 for N = 8.
        ''' </summary>
        <Description("Genişletilmiş Açk. Parametreleri 1")> GGenisletilmisAckParametreleri1 = 25
        <Description("Genişletilmiş Açk. Parametreleri 2")> GGenisletilmisAckParametreleri2 = 26
        <Description("Genişletilmiş Açk. Parametreleri 3")> GGenisletilmisAckParametreleri3 = 27
        <Description("Genişletilmiş Açk. Parametreleri 4")> GGenisletilmisAckParametreleri4 = 28
        <Description("Genişletilmiş Açk. Parametreleri 5")> GGenisletilmisAckParametreleri5 = 29
        <Description("Genişletilmiş Açk. Parametreleri 6")> GGenisletilmisAckParametreleri6 = 30
        <Description("Genişletilmiş Açk. Parametreleri 7")> GGenisletilmisAckParametreleri7 = 31
        <Description("Genişletilmiş Açk. Parametreleri 8")> GGenisletilmisAckParametreleri8 = 32
        ''' <summary>
        ''' The Birleşsin switches take 33 to 42. Açıklama N Farklı Olanlar Birleşsin takes 38 + N,
        ''' so açıklama 3 is 41.
        ''' </summary>
        <Description("Açıklama Farklı Olanlar Birleşsin")> GAciklamaFarkliOlanlarBirlessin = 33
        <Description("Döviz Kodu Farklı Olanlar Birleşsin")> GDovizKoduFarkliOlanlarBirlessin = 34
        <Description("Döviz Türü Farklı Olanlar Birleşsin")> GDovizTuruFarkliOlanlarBirlessin = 35
        <Description("Evrak No Farklı Olanlar Birleşsin")> GEvrakNoFarkliOlanlarBirlessin = 36
        <Description("Özel Kod Farklı Olanlar Birleşsin")> GOzelKodFarkliOlanlarBirlessin = 37
        <Description("Masraf Merkezi Farklı Olanlar Birleşsin")> GMasrafMerkeziFarkliOlanlarBirlessin = 38
        <Description("Açıklama 1 Farklı Olanlar Birleşsin")> GAciklama1FarkliOlanlarBirlessin = 39
        <Description("Açıklama 2 Farklı Olanlar Birleşsin")> GAciklama2FarkliOlanlarBirlessin = 40
        <Description("Açıklama 3 Farklı Olanlar Birleşsin")> GAciklama3FarkliOlanlarBirlessin = 41
        <Description("Evrak Tarihi Farklı Olanlar Birleşsin")> GEvrakTarihiFarkliOlanlarBirlessin = 42

        <Description("Fiş Kayıttan Önce Sıralama")> KFisKayittanOnceSiralama = 1001
        <Description("Fiş Kayıttan Önce Yazdirma")> KFisKayittanOnceYazdirma = 1002
        <Description("Fiş Yazdırma Kontrolü")> KFisYazdirmaKontrolu = 1003
        <Description("Çalışılan Ay Kontrolü")> KCalisilanAyKontrolu = 1004
        <Description("Kayıt Öncesi Fiş No Kontrolü")> KKayitOncesiFisNoKontrolu = 1005
        <Description("Kasa Ters Bakiye Kontrolü")> KKasaTersBakiyeKontrolu = 1006
        <Description("Döviz/TL Otomatik Çevrim")> KDovizTlOtomatikCevrim = 1007
        <Description("TL/Döviz Otomatik Çevrim")> KTlDovizOtomatikCevrim = 1008
        <Description("Kebirleri Koyu Yaz")> KKebirleriKoyuYaz = 1009
        <Description("Muavin ve Kebirde Fiş Tipi Yaz")> KMuavinVeKebirdeFisTipiYaz = 1010
        <Description("Fişte KDV İşlemleri")> KFisteKDVIslemleri = 1011
        <Description("Fişte/Yevmiyede Kırılma Seviyesi")> KFisteYevmiyedeKirilmaSeviyesi = 1012
        <Description("Fişte İmza Satırı")> KFisteImzaSatiri = 1013
        <Description("Yazıcıda No")> KYazicidaNo = 1014
        ''' <summary>
        ''' The Yevmiye print members take 1015 to 1022 without gaps. KYevmiyeSayfaGenisligi's label
        ''' ends with the literal text "nnn", which appears in any display of the Description.
        ''' </summary>
        <Description("Yevmiye Fiş Toplamı")> KYevmiyeFisToplami = 1015
        <Description("Yevmiye Ara Toplamı")> KYevmiyeAraToplami = 1016
        <Description("Yevmiye Müfredat")> KYevmiyeMufredat = 1017
        <Description("Yevmiye Detay Liste")> KYevmiyeDetayListe = 1018
        <Description("Yevmiye Satır Toplamı")> KYevmiyeSatirToplami = 1019
        <Description("Yevmiye Fiş No")> KYevmiyeFisNo = 1020
        <Description("Yevmiye Uzun Hesap İsmi")> KYevmiyeUzunHesapIsmi = 1021
        <Description("Yevmiye Sayfa Genişliği nnn")> KYevmiyeSayfaGenisligi = 1022
        <Description("Yevmiye/Kebir Detay Açıklaması")> KYevmiyeKebirDetayAciklamasi = 1023
        <Description("Kasa Tahsil Fişi Otomatik Açıklama")> KKasaTahsilFisiOtomatikAciklama = 1024
        <Description("Kasa Tediye Fişi Otomatik Açıklama")> KKasaTediyeFisiOtomatikAciklama = 1025
        <Description("Default Kasa Kodu")> KDefaultKasaKodu = 1026
        <Description("Default Fiş Tipi")> KDefaultFisTipi = 1027
        <Description("Eski Fiş Arama Dönemi")> KEskiFisAramaDonemi = 1028
        <Description("Fiş Basma Dizayn Şekli")> KFisBasmaDizaynSekli = 1029
        <Description("Fiş Girişte Kullanılacak İlk Saha")> KFisGiristeKullanilacakIlkSaha = 1030
        ''' <summary>
        ''' The Borç and Alacak evrak no kontrolü members are adjacent at 1031 and 1032.
        ''' </summary>
        <Description("Evrak No Kontrolü (Borç)")> KEvrakNoKontoluBorc = 1031
        <Description("Evrak No Kontrolü (Alacak)")> KEvrakNoKontoluAlacak = 1032
        <Description("Kebir Satırlarını Ayır")> KKebirSatirlariniAyir = 1033
        <Description("Muavin Hesapları İçeriden Yaz")> KMuavinHesaplariniIceridenYaz = 1034
        <Description("Bağlı KADV İşlemleri")> KBagliKADVIslemleri = 1035
        <Description("KDV Dahil/Hariç")> KKDVDahilHaric = 1036
        <Description("Fiş Tipi Kullanım Şekli")> KFisTipiKullanimSekli = 1037
        <Description("Sisteme Kayıtlı Genel Açıklamalar")> KSistemeKayitliGenelAciklamalar = 1038
        <Description("Sisteme Kayıtlı Özel Açıklamalar")> KSistemeKayitliOzelAciklamalar = 1039
        <Description("Hızlı Hesap Kodu/Unvan Arama")> KHizliHesapKoduUnvanArama = 1040
        <Description("İşlemlerde Küçük Büyük Harf Duyarlı")> KIslemlerdeKucukBuyukHarfDuyarli = 1041
        ''' <summary>
        ''' 1042 is skipped between KIslemlerdeKucukBuyukHarfDuyarli (1041) and this member (1043).
        ''' </summary>
        <Description("Boş Açıklama Kontrolü")> KBosAciklamaKontrolu = 1043
        <Description("Sıralama Sonrası Bağlı KDV İşl.")> KSiralamaSonrasiBagliKDVIsl = 1044
        ''' <summary>
        ''' Muh. Açıklama N Genel takes 1043 + 2N and the matching Şirkete Özel member takes 1044 +
        ''' 2N. N = 1 gives 1045 and 1046; N = 3 gives 1049 and 1050, the highest values in
        ''' Muhasebe.
        ''' </summary>
        <Description("Muh. Açıklama 1/Genel")> KMuhAciklama1Genel = 1045
        <Description("Muh. Açıklama 1/Şirkete Özel")> KMuhAciklama1SirketeOzel = 1046
        <Description("Muh. Açıklama 2/Genel")> KMuhAciklama2Genel = 1047
        <Description("Muh. Açıklama 2/Şirkete Özel")> KMuhAciklama2SirketeOzel = 1048
        <Description("Muh. Açıklama 3/Genel")> KMuhAciklama3Genel = 1049
        <Description("Muh. Açıklama 3/Şirkete Özel")> KMuhAciklama3SirketeOzel = 1050
    End Enum
    Public Enum Satinalma
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 3
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 4

        <Description("Talep Stok Kontrol Kullan")> GTalepStokKontrolKullan = 4
        <Description("Talep Onay Doküman Zorunlu")> GTalepOnayDokumanZorunlu = 5
        ''' <summary>
        ''' This member has no G or K prefix and its name contains the dotless ı in "Satınalma".
        ''' String-based lookups must use that exact spelling, and a filter by name prefix does not
        ''' include it.
        ''' </summary>
        <Description("Satınalma Miktar Değişiklik İzin Ver")> SatınalmaMiktarDegisiklikIzinVer = 6
    End Enum
    ''' <summary>
    ''' Siparis's low block runs from 1 to 65 without gaps. Its K block covers 1001 and then 1004 to
    ''' 1031, leaving 1002 and 1003 unassigned.
    ''' </summary>
    Public Enum Siparis
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 3
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 4
        ''' <summary>
        ''' The eksik and fazla kapama kontrolü members take 5 and 6, and the karşı sipariş
        ''' kopyalama flag follows at 7.
        ''' </summary>
        <Description("Eksik Sip. Kapama Kontrolü Onay Flag")> GEksikSipKapamaKontroluOnay = 5
        <Description("Fazla Sip. Kapama Kontrolü Onay Flag")> GFazlaSipKapamaKontroluOnay = 6
        <Description("Karşı Sip. Kopyalama Flag")> GKarsiSipKopyalamaFlag = 7
        <Description("Alış Takip No Evrak Noları")> GAlisTakipNoEvrakNolari = 8
        <Description("Satış Takip No Evrak Noları")> GSatisTakipNoEvrakNolari = 9
        <Description("Stok Kart Bakiye Kontrolü")> GStokKartBakiyeKontrolu = 10
        <Description("Depo Kart Bakiye Kontrolü")> GDepoKartBakiyeKontrolu = 11
        <Description("Kritik Seviye Kontrolü")> GKritikSeviyeKontrolu = 12
        <Description("Renk/Beden Bakiye Kontrolü")> GRenkBedenBakiyeKontrolu = 13
        <Description("Otomatik Sıradan Kapatma")> GOtomatikSiranadanKapatma = 14
        <Description("Kapama Fişinde Evrak No Kontrolü")> GKapamaFisindeEvrakNoKontrolu = 15
        <Description("Kalem Satır Sayısı")> GKalemSatirSayisi = 16
        ''' <summary>
        ''' The kredi/risk limit kontrolü members for açma and kapama fişleri are adjacent at 17 and
        ''' 18.
        ''' </summary>
        <Description("Sip. Açma Fiş. Kredi/Risk Lim. Kontrolu")> GSipAcmaFisKrediRiskLimKontrolu = 17
        <Description("Sip. Kapama Fiş. Kredi/Risk Lim. Kontrolu")> GSipKapamaFisKrediRiskLimKontrolu = 18
        <Description("Miktar Hesaplama Formülü")> GMiktarHesaplamaFormulu = 19
        ''' <summary>
        ''' The adres members for irsaliye, fatura and kapama fişi take 20 to 22 in that order.
        ''' </summary>
        <Description("İrsaliye Fişinde Adres")> GIrsaliyeFisindeAdres = 20
        <Description("Fatura Fişinde Adres")> GFaturaFisindeAdres = 21
        <Description("Kapama Fişinde Adres")> GKapamaFisindeAdres = 22
        <Description("Hesaplanacak Miktar No")> GHesaplanacakMiktarNo = 23
        ''' <summary>
        ''' Members 24 through 39 form an unbroken run of sixteen Birleşsin switches.
        ''' GSeriNoBilgileriFarkliOlanlarBirlessin, with the same label ending, sits apart at 44.
        ''' </summary>
        <Description("Depo Kodu Farklı Olanlar Birleşsin")> GDepoKoduFarkliOlanlarBirlessin = 24
        <Description("Döviz Kodu Farklı Olanlar Birleşsin")> GDovizKoduFarkliOlanlarBirlessin = 25
        <Description("Döviz Cinsi Farklı Olanlar Birleşsin")> GDovizCinsiFarkliOlanlarBirlessin = 26
        <Description("Barkod Kodu Farklı Olanlar Birleşsin")> GBarkodKoduFarkliOlanlarBirlessin = 27
        <Description("Parti Kodu Farklı Olanlar Birleşsin")> GPartiKoduFarkliOlanlarBirlessin = 28
        <Description("KDV Oranı Farklı Olanlar Birleşsin")> GKDVOraniFarkliOlanlarBirlessin = 29
        <Description("Renk/Beden Kodları Farklı Olanlar Birleşsin")> GRenkBedenKodlariFarkliOlanlarBirlessin = 30
        <Description("Fiyat Numarası Farklı Olanlar Birleşsin")> GFiyatNumarasiFarkliOlanlarBirlessin = 31
        <Description("Fiyatı Farklı Olanlar Birleşsin")> GFiyatiFarkliOlanlarBirlessin = 32
        <Description("Döviz Fiyatı Farklı Olanlar Birleşsin")> GDovizFiyatiFarkliOlanlarBirlessin = 33
        <Description("İskonto Oranı Farklı Olanlar Birleşsin")> GIskontoOraniFarkliOlanlarBirlessin = 34
        <Description("İskonto Tutarları Farklı Olanlar Birleşsin")> GIskontoTutarlariFarkliOlanlarBirlessin = 35
        <Description("Vade Tarihi Farklı Olanlar Birleşsin")> GVadeTarihiFarkliOlanlarBirlessin = 36
        <Description("Masraf Merkezi Farklı Olanlar Birleşsin")> GMasrafMerkeziFarkliOlanlarBirlessin = 37
        <Description("ÖTV Bilgileri Farklı Olanlar Birleşsin")> GOTVBilgileriFarkliOlanlarBirlessin = 38
        <Description("Teslim Tarihi Farklı Olanlar Birleşsin")> GTeslimTarihiFarkliOlanlarBirlessin = 39
        <Description("Net Tutarı Açıklama Sahasına Aktar")> GNetTutariAciklamaSahasinaAktar = 40
        <Description("Kayıt Öncesi Yazdırma")> GKayitOncesiYazdirma = 41
        <Description("Sipariş Ort. Vade Hesaplama Şekli")> GSiparisOrtVadeHesaplamaSekli = 42
        <Description("Stok Kart Sipariş Rezerv Bakiye Kont.")> GStokKartSiparisRezervBakiyeKont = 43
        <Description("Seri No Bilgileri Farklı Olanlar Birleşsin")> GSeriNoBilgileriFarkliOlanlarBirlessin = 44
        ''' <summary>
        ''' The alış triple (miktarsız, bedelsiz, termin tarihi) takes 45 to 47 and the satış triple
        ''' takes 48 to 50. Each satış member is its alış counterpart plus 3.
        ''' </summary>
        <Description("Alış Siparişi Miktarsız Girişe İzin Ver")> GAlisSiparisiMiktarsizGiriseIzinVer = 45
        <Description("Alış Siparişi Bedelsiz Girişe İzin Ver")> GAlisSiparisiBedelsizGiriseIzinVer = 46
        <Description("Alış Siparişi Termin Tarihi Zorunlu")> GAlisSiparisiTerminTarihiZorunlu = 47
        <Description("Satış Siparişi Miktarsız Girişe İzin Ver")> GSatisSiparisiMiktarsizGiriseIzinVer = 48
        <Description("Satış Siparişi Bedelsiz Girişe İzin Ver")> GSatisSiparisiBedelsizGiriseIzinVer = 49
        <Description("Satış Siparişi Termin Tarihi Zorunlu")> GSatisSiparisiTerminTarihiZorunlu = 50
        ''' <summary>
        ''' Özel kod Zorunlu N takes 50 + N and Girişe İzin Verme N takes 55 + N. The ihraç kayıtlı
        ''' and plasiyer entries at 54 and 55 sit between the two runs.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 51
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 52
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 53
        <Description("İhraç Kayıtlı Zorunlu")> GIhracKayitliZorunlu = 54
        <Description("Plasiyer Kodu Zorunlu")> GPlasiyerKoduZorunlu = 55
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 56
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 57
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 58
        ''' <summary>
        ''' The alış and satış evrak no kontrolü members take 59 and 60. The finans yayın pair
        ''' follows at 61 and 62, in the same alış-then-satış order.
        ''' </summary>
        <Description("Alış Sipariş Evrak No Kontrolü")> GAlisSiparisEvrakNoKontrolu = 59
        <Description("Satış Sipariş Evrak No Kontrolü")> GSatisSiparisEvrakNoKontrolu = 60
        <Description("Alış Sipariş Finans Yayınlansın Mı ?")> GAlisSiparisFinansYayinIzinVer = 61
        <Description("Satış Sipariş Finans Yayınlansın Mı ?")> GSatisSiparisFinansYayinIzinVer = 62
        <Description("Satış Sipariş Finans Yayınlansın Mı ?")> GSatisSiparisPartiGiriseIzinVer = 63
        <Description("Ödeme Planı Zorunlu")> GSatisOdemePlaniZorunlu = 64
        <Description("Satış Sipariş Teslimat Numune Onay Zorunlu")> GNumuneOnayZorunlu = 65

        ''' <summary>
        ''' 1002 and 1003 are skipped between this member (1001) and KKayitOncesindeOdemePlanGirisi
        ''' (1004).
        ''' </summary>
        <Description("Sipariş Default Kdv Kısım No")> KSiparisDefaultKdvKisimNo = 1001
        <Description("Kayıt Öncesinde Ödeme Plan Girişi")> KKayitOncesindeOdemePlanGirisi = 1004
        <Description("Default Fiş Tipi")> KDefaultFisTipi = 1005
        <Description("Eski Fiş Arama Dönemi")> KEskiFisAramaDonemi = 1006
        ''' <summary>
        ''' Fiş özel kod ön değer N takes 1006 + N and fiş açıklama ön değer N takes 1022 + N.
        ''' </summary>
        <Description("Fiş Özel Kod Ön Değ. Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1007
        <Description("Fiş Özel Kod Ön Değ. Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1008
        <Description("Fiş Özel Kod Ön Değ. Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1009
        <Description("Fişten Dosyaya Transfer Dizayn Dosya Adı")> KFistenDosyayaTransferDizaynDosyaAdi = 1010
        <Description("Fişten Dosyaya Transfer Data Dosya Adı")> KFistenDosyayaTransferDataDosyaAdi = 1011
        <Description("Dosyadan Fişe Transfer Dizayn Dosya Adı")> KDosyadanFiseTransferDizaynDosyaAdi = 1012
        <Description("Dosyadan Fişe Transfer Data Dosya Adı")> KDosyadanFiseTransferDataDosyaAdi = 1013
        ''' <summary>
        ''' The evrak no kontrol şekli pair takes 1014 (alış) and 1015 (satış).
        ''' </summary>
        <Description("Alış Sip. Evrak No Kontrol Şekli")> KAlisSipEvrakNoKontrolSekli = 1014
        <Description("Satış Sip. Evrak No Kontrol Şekli")> KSatisSipEvrakNoKontrolSekli = 1015
        <Description("Kesin Sipariş Onaylama Yetkisi")> KKesinSiparisOnaylamaYetkisi = 1016
        <Description("Fiş Tip Kullanım Şekli")> KFisTipKullanimSekli = 1017
        <Description("Tanımsız Satıcı K. Kontrolu")> KTanimsizSaticiKKontrolu = 1018
        <Description("Paket Kartı Seçiminde Barkod Taşı")> KPaketKartiSecimindeBarkodTasi = 1019
        <Description("Nakli Yekün Evrak No Taşı")> KNakliYekunEvrakNoTasi = 1020
        <Description("Nakli Yekün Evrak Taşıma Tipi")> KNakliYekunEvrakTasimaTipi = 1021
        <Description("Konumlanacak Bölüm")> KKonumlanacakBolum = 1022

        <Description("Fiş Açıklama Ön Değ. Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1023
        <Description("Fiş Açıklama Ön Değ. Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1024
        <Description("Fiş Açıklama Ön Değ. Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1025

        ''' <summary>
        ''' Here the satış fiş tipi default (1026) comes before the alış one (1027), the reverse of
        ''' Fatura and Irsaliye. The cari defaults that follow return to alış-then-satış order at
        ''' 1028 and 1029.
        ''' </summary>
        <Description("Default Satış Fiş Tipi")> KDefaultSatisFisTipi = 1026
        <Description("Default Alış Fiş Tipi")> KDefaultAlisFisTipi = 1027
        <Description("Default Alış Cari")> KDefaultAlisCari = 1028
        <Description("Default Satış Cari")> KDefaultSatisCari = 1029
        ''' <summary>
        ''' The last two members, 1030 and 1031, are the highest values in Siparis.
        ''' </summary>
        <Description("İhraç Kayıtlı")> KIhracKayitli = 1030
        <Description("Plasiyer Kodu")> KPlasiyerKodu = 1031

    End Enum
    ''' <summary>
    ''' IsletmeBilgileriParametre uses neither the G nor the K prefix. Its values run from 100 to
    ''' 159 without gaps, with labels in three families: Şirket Bilgileri (100 to 126, plus 146 and
    ''' 147), E-İmza Bilgileri (127 to 145) and Diğer (148 to 159).
    ''' </summary>
    Public Enum IsletmeBilgileriParametre
        ''' <summary>
        ''' The ad fields take 100 to 102 in the order Unvan, Soyad, Adı. The E-İmza versions at 143
        ''' to 145 keep that order, so each is its Şirket counterpart plus 43.
        ''' </summary>
        <Description("Şirket Bilgileri Unvan")> Unvan = 100
        <Description("Şirket Bilgileri Soyad")> Soyad = 101
        <Description("Şirket Bilgileri Adı")> Adi = 102
        <Description("Şirket Bilgileri Tc No")> TcNo = 103
        <Description("Şirket Bilgileri Ticaret Sicil No")> TicaretSicilNo = 104
        <Description("Şirket Bilgileri Yetkili")> Yetkili = 105
        <Description("Şirket Bilgileri Şirket Türü")> SirketTuru = 106
        <Description("Şirket Bilgileri Faaliyet Türü")> FaaliyetTuru = 107
        <Description("Şirket Bilgileri FA.Konusu")> FAKonusu = 108
        <Description("Şirket Bilgileri Vergi Dairesi Kodu")> VergiDairesiKodu = 109
        <Description("Şirket Bilgileri Vergi Dairesi Adı")> VergiDairesiAdi = 110
        <Description("Şirket Bilgileri Vergi Dairesi Hesap No")> VergiDairesiHesapNo = 111
        <Description("Şirket Bilgileri İşletme Merkezi")> IsletmeMerkezi = 112
        ''' <summary>
        ''' The Şirket address fields from BulvarCaddeSokak (113) to WebAdresi (125) map to E-İmza
        ''' fields from 130 to 142 in the same order. Each E-İmza member is its Şirket counterpart
        ''' plus 17; for example, Sehir 119 maps to EImzaSehir 136.
        ''' </summary>
        <Description("Şirket Bilgileri Bulvar/Cadde/Sokak")> BulvarCaddeSokak = 113
        <Description("Şirket Bilgileri Bina Adı")> BinaAdi = 114
        <Description("Şirket Bilgileri Bina No")> BinaNo = 115
        <Description("Şirket Bilgileri Kapı No")> KapiNo = 116
        ''' <summary>
        ''' This name contains the letter ö, while the E-İmza and Diğer counterparts are spelled
        ''' EImzaKasabaKoy and DigerKasaba. Generated or reflected names for the three differ in
        ''' more than their prefix.
        ''' </summary>
        <Description("Şirket Bilgileri Kasaba Köy")> KasabaKöy = 117
        <Description("Şirket Bilgileri Mahalle/Semt/İlçe")> MahalleSemtIlce = 118
        <Description("Şirket Bilgileri Şehir")> Sehir = 119
        <Description("Şirket Bilgileri Posta Kodu")> PostaKodu = 120
        <Description("Şirket Bilgileri Ülke")> Ulke = 121
        <Description("Şirket Bilgileri Telefon No")> TelefonNo = 122
        <Description("Şirket Bilgileri Faks No")> FaksNo = 123
        <Description("Şirket Bilgileri E-Posta Kodu")> EpostaKodu = 124
        <Description("Şirket Bilgileri Web Adresi")> WebAdresi = 125
        <Description("Şirket Bilgileri Kimlik Türü")> KimlikTuru = 126
        ''' <summary>
        ''' The E-İmza group starts at 127 with its own kimlik türü and TC no, directly after the
        ''' Şirket group's KimlikTuru at 126.
        ''' </summary>
        <Description("E-İmza Bilgileri Kimlik Türü")> EImzaKimlikTuru = 127
        <Description("E-İmza Bilgileri Tc No")> EImzaTcNo = 128
        <Description("E-İmza Bilgileri Vergi Hesap No")> EImzaVergiHesNo = 129
        <Description("E-İmza Bilgileri Bulvar/Cadde/Sokak")> EImzaBulvarCaddeSokak = 130
        <Description("E-İmza Bilgileri Bina Adı")> EImzaBinaAdi = 131
        <Description("E-İmza Bilgileri Bina No")> EImzaBinaNo = 132
        <Description("E-İmza Bilgileri Kapı No")> EImzaKapiNo = 133
        <Description("E-İmza Bilgileri Kasaba Köy")> EImzaKasabaKoy = 134
        <Description("E-İmza Bilgileri Mahalle/Semt/İlçe")> EImzaMahalleSemtIlce = 135
        <Description("E-İmza Bilgileri Şehir")> EImzaSehir = 136
        <Description("E-İmza Bilgileri Posta Kodu")> EImzaPostaKodu = 137
        <Description("E-İmza Bilgileri Ülke")> EImzaUlke = 138
        <Description("E-İmza Bilgileri Telefon No")> EImzaTelefonNo = 139
        <Description("E-İmza Bilgileri Faks No")> EImzaFaksNo = 140
        <Description("E-İmza Bilgileri E-Posta Kodu")> EImzaEpostaKodu = 141
        <Description("E-İmza Bilgileri Web Adresi")> EImzaWebAdresi = 142
        <Description("E-İmza Bilgileri Unvan")> EImzaUnvan = 143
        <Description("E-İmza Bilgileri Soyad")> EImzaSoyad = 144
        <Description("E-İmza Bilgileri Ad")> EImzaAd = 145
        ''' <summary>
        ''' Mersis no and merkez işyeri kodu carry Şirket Bilgileri labels but come after the E-İmza
        ''' block, at 146 and 147. A range test for the Şirket family must include these two besides
        ''' 100 to 126.
        ''' </summary>
        <Description("Şirket Bilgileri Mersis No")> MersisNo = 146
        <Description("Şirket Bilgileri Merkez İşyeri Kodu")> MerkezIsyeriKodu = 147
        ''' <summary>
        ''' The Diğer address fields from DigerBulvarCaddeSokak (151) to DigerUlke (159) follow the
        ''' Şirket order from BulvarCaddeSokak (113) to Ulke (121). Each is its Şirket counterpart
        ''' plus 38.
        ''' </summary>
        <Description("Diğer Unvan")> DigerUnvan = 148
        <Description("Diğer Vergi Hesap No")> DigerVergiHesapNo = 149
        <Description("Diğer E-Posta Adresi")> DigerEpostaAdresi = 150
        <Description("Diğer Bulvar/Cadde/Sokak")> DigerBulvarCaddeSokak = 151
        <Description("Diğer Bina Adı")> DigerBinaAdi = 152
        <Description("Diğer Bina No")> DigerBinaNo = 153
        <Description("Diğer Kapı No")> DigerKapiNo = 154
        <Description("Diğer Kasaba")> DigerKasaba = 155
        <Description("Diğer Mahalle/Semt/İlçe")> DigerMahalleSemtIlce = 156
        <Description("Diğer Şehir")> DigerSehir = 157
        <Description("Diğer Posta Kodu")> DigerPostaKodu = 158
        <Description("Diğer Ülke")> DigerUlke = 159
    End Enum
    ''' <summary>
    ''' Stok's G block runs from 1 to 110 and is followed by three unprefixed PDM members at 111 to
    ''' 113. Its K block runs from 1001 to 1031, with no gaps anywhere.
    ''' </summary>
    Public Enum Stok
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Son Kaydedilen Stok Kart Kodu")> GSonKaydedilenStokKartKodu = 3
        <Description("Sabit İsk. Tut. Önce İşlem Girecek Mı?")> GSabitIskTutOnceIslemGirecekMi = 4
        <Description("Yüzdelerde İsk. Üz. İsk. Yapılacak Mı?")> GYuzdelerdeIskUzIskYapilacakMi = 5
        <Description("Maliyette Kullanılacak Fiyat")> GMaliyetteKullanilacakFiyat = 6
        <Description("Muhasebe Bağlantı Şekli")> GMuhasebeBaglantiSekli = 7
        <Description("Muhasebe Grup Kodu")> GMuhasebeGrupKodu = 8
        <Description("Devir Fiş Tipi")> GDevirFisTipi = 9
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 10
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 11
        ''' <summary>
        ''' The bakiye and kritik seviye control flags take 12 to 15.
        ''' </summary>
        <Description("Stok Kart Bakiye Kontrolü Onay Flagı")> GStokKartBakiyeKontroluOnayFlagi = 12
        <Description("Depo Kart Bakiye Kontrolü Onay Flagı")> GDepoKartBakiyeKontroluOnayFlagi = 13
        <Description("Kritik Seviye Kontrolü Onay Flagı")> GKritikSeviyeKontroluKontroluOnayFlagi = 14
        <Description("Renk/Beden Boyut Bakiye Kontrolu")> GRenkBedenBoyutBakiyeKontrolu = 15
        ''' <summary>
        ''' The rezerv settings come as Flagı/Tipi pairs for alış sipariş, satış sipariş, giriş
        ''' üretim and çıkış üretim, at 16 to 23. Each Tipi member is its Flagı member plus 1, and
        ''' pair N starts at 14 + 2N.
        ''' </summary>
        <Description("Alış Sipariş Rezervi Uygula Flagı")> GAlisSiparisiRezerviUygulaFlagi = 16
        <Description("Alış Sipariş Rezervi Uygulama Tipi")> GAlisSiparisiRezerviUygulamaTipi = 17
        <Description("Satış Sipariş Rezervi Uygula Flagı")> GSatisSiparisiRezerviUygulaFlagi = 18
        ''' <summary>
        ''' This name contains ş in "Satış", while its Flagı partner just above is spelled
        ''' GSatisSiparisiRezerviUygulaFlagi with plain s. The two members of the pair cannot be
        ''' matched by a simple name substitution.
        ''' </summary>
        <Description("Satış Sipariş Rezervi Uygulama Tipi")> GSatışSiparisiRezerviUygulamaTipi = 19
        <Description("Giriş Üretim Rezervi Uygula Flagı")> GGirisUretimRezerviUygulaFlagi = 20
        <Description("Giriş Üretim Rezervi Uygulama Tipi")> GGirisUretimRezerviUygulamaTipi = 21
        <Description("Çıkış Üretim Rezervi Uygula Flagı")> GCikisUretimRezerviUygulaFlagi = 22
        <Description("Çıkış Üretim Rezervi Uygulama Tipi")> GCikisUretimRezerviUygulamaTipi = 23
        <Description("Özel Devir Fiş Tipi")> GOzelDevirFisTipi = 24
        ''' <summary>
        ''' Stok Kart İndirim Oranı N takes 24 + N, from 25 to 29.
        ''' </summary>
        <Description("Stok Kart İndirim Oranı-1")> GStokKartIndirimOrani1 = 25
        <Description("Stok Kart İndirim Oranı-2")> GStokKartIndirimOrani2 = 26
        <Description("Stok Kart İndirim Oranı-3")> GStokKartIndirimOrani3 = 27
        <Description("Stok Kart İndirim Oranı-4")> GStokKartIndirimOrani4 = 28
        <Description("Stok Kart İndirim Oranı-5")> GStokKartIndirimOrani5 = 29
        ''' <summary>
        ''' Birim 1 (30) has no çarpan or bölen member. For N from 2 to 5, Birim N takes 3N + 25,
        ''' its çarpan 3N + 26 and its bölen 3N + 27; for N = 4 these are 37, 38 and 39.
        ''' </summary>
        <Description("Stok Kart Birim-1")> GStokKartBirim1 = 30
        <Description("Stok Kart Birim-2")> GStokKartBirim2 = 31
        <Description("Stok Kart Birim-2 Çarpan Katsayısı")> GStokKartBirim2CarpanKatSayisi = 32
        <Description("Stok Kart Birim-2 Bölen Katsayısı")> GStokKartBirim2BolenKatSayisi = 33
        <Description("Stok Kart Birim-3")> GStokKartBirim3 = 34
        <Description("Stok Kart Birim-3 Çarpan Katsayısı")> GStokKartBirim3CarpanKatSayisi = 35
        <Description("Stok Kart Birim-3 Bölen Katsayısı")> GStokKartBirim3BolenKatSayisi = 36
        <Description("Stok Kart Birim-4")> GStokKartBirim4 = 37
        <Description("Stok Kart Birim-4 Çarpan Katsayısı")> GStokKartBirim4CarpanKatSayisi = 38
        <Description("Stok Kart Birim-4 Bölen Katsayısı")> GStokKartBirim4BolenKatSayisi = 39
        <Description("Stok Kart Birim-5")> GStokKartBirim5 = 40
        <Description("Stok Kart Birim-5 Çarpan Katsayısı")> GStokKartBirim5CarpanKatSayisi = 41
        <Description("Stok Kart Birim-5 Bölen Katsayısı")> GStokKartBirim5BolenKatSayisi = 42
        ''' <summary>
        ''' The sayım fiş tipi members take 43 to 45.
        ''' </summary>
        <Description("Sayım Fiş Tipi")> GSayimFisTipi = 43
        <Description("Sayım Farkı Alış Fiş Tipi")> GSayimFarkiAlisFisTipi = 44
        <Description("Sayım Farkı Satış Fiş Tipi")> GSayimFarkiSatisFisTipi = 45
        <Description("Fişlerde Fiyat Değişikliği")> GFislerdeFiyatDegisikligi = 46
        ''' <summary>
        ''' The Birleştir members run from 47 to 54 without gaps.
        ''' </summary>
        <Description("Depo Kodu Farklı Olan Satırlar")> GDepoKoduFarkliOlanSatirlar = 47
        <Description("Karşı Depo Kodu Farklı Olanlar Birleştir")> GKarsiDepoKoduFarkliOlanlarBirlestir = 48
        <Description("Döviz Kodu Farklı Olanlar Birleştir")> GDovizKoduFarkliOlanlariBirlestir = 49
        <Description("Döviz Cinsi Farklı Olanlar Birleitir")> GDovizCinsiFarkliOlanlarBirlestir = 50
        <Description("Barkod Kodu Farklı Olanlar Birleştir")> GBarkodKoduFarkliOlanlarBirlestir = 51
        <Description("Parti Kodu Farklı Olanlar Birleştir")> GPartiKoduFarkliOlanlarBirlestir = 52
        <Description("Kdv Oranı Farklı Olanlar Birleştir")> GKdvOraniFarkliOlanlarBirlestir = 53
        <Description("Renk Beden Farklı Olanlar Birleştir")> GRenkBedenFarkliOlanlarBirlestir = 54
        ''' <summary>
        ''' The fişlerde giriş kontrolü members take 55 to 57 in the order miktarsız, fiyatsız,
        ''' tutarsız. EFatura uses the same order at 77 to 79 and EIrsaliye at 6 to 8.
        ''' </summary>
        <Description("Fişlerde Miktarsız Giriş Kontrolü")> GFislerdeMiktarsizGirisKontrolu = 55
        <Description("Fişlerde Fiyatsız Giriş Kontrolü")> GFislerdeFiyatsizGirisKontrolu = 56
        <Description("Fişlerde Tutarsız Giriş Kontrolü")> GFislerdeTutarsizGirisKontrolu = 57
        <Description("Stok Kart Evrak No")> GStokKartEvrakNo = 58
        <Description("Miktar Hesaplama Formülü")> GMiktarHesaplamaFormulu = 59
        <Description("Fişlerde Satır Sayısı Kontrolü")> GFislerdeSatirSayisiKontrolu = 60
        <Description("Kart Fiyat Bilgilerinden Depo Kodunu Bul Taşı")> GKartFiyatBilgilerindenDepoKodunuBulTasi = 61
        <Description("Birimli Miktar Girişi Ekranı Otomatik Gelsin")> GBirimliMiktarGirisiEkraniOtomatikGelsin = 62
        ''' <summary>
        ''' The label for this member contains square brackets and a digit range as literal text,
        ''' which shows in any display of the Description.
        ''' </summary>
        <Description("Hes. Miktar No[0-5]")> GHesMiktarNo05 = 63
        <Description("Kontrolleri Eski Fişlerde Yap Flag")> GKontrolleriEskiFislerdeYapFlag = 64
        <Description("Kontrolleri Eski Fişlerde Yap Tipi")> GKontrolleriEskiFislerdeYapTipi = 65
        <Description("Alış İşlemleri")> GAlisIslemleri = 66
        <Description("Satış İşlemleri")> GSatisIslemleri = 67
        <Description("Sayım Fişinde Olmayan Stok. Fark Fişine Al")> GSayimFisindeOlmayanStokFarkFisineAl = 68
        <Description("Maliyet Fiyatı Hesap. Sıfır Tut.Hes.Dahil Et")> GMaliyetFiyatiHesapSifirTutHesDahilEt = 69
        <Description("Fiyat Kontrol Şekli")> GFiyatKontrolSekli = 70
        ''' <summary>
        ''' The four fiyat kontrol değeri labels use an en dash (–), not a hyphen, between their
        ''' parts. An exact string match on these Descriptions must use that character.
        ''' </summary>
        <Description("Fiyat Kontrol Değeri – Alış – En Az Değer")> GFiyatKontrolDegeriAlisEnAzDeger = 71
        <Description("Fiyat Kontrol Değeri – Alış – En Çok Değer")> GFiyatKontrolDegeriAlisEnCokDeger = 72
        <Description("Fiyat Kontrol Değeri – Satış – En Az Değer")> GFiyatKontrolDegeriSatisEnAzDeger = 73
        <Description("Fiyat Kontrol Değeri – Satış – En Çok Değer")> GFiyatKontrolDegeriSatisEncokDeger = 74
        ''' <summary>
        ''' The ülke, firma and başlangıç no members take 75 to 77, followed by the PLU members at
        ''' 78 to 80.
        ''' </summary>
        <Description("Ülke Kodu")> GUlkeKodu = 75
        <Description("Firma Kodu")> GFirmaKodu = 76
        <Description("Başlangıç No")> GBaslangicNo = 77
        <Description("PLU No Takibi")> GPLUNoTakibi = 78
        <Description("PLU No’sunun Takip Ed. Kart Açk. Kodu")> GPLUNosununTakipEdKartAckKodu = 79
        <Description("PLU No için Evrak No Grubu")> GPLUNoIcinEvrakNoGrubu = 80
        ''' <summary>
        ''' The yeni fişlerde Flag/Tipi pair takes 81 and 82. The eski fişlerde pair earlier takes
        ''' 64 and 65, so each yeni member is its eski counterpart plus 17.
        ''' </summary>
        <Description("Kontrolleri Yeni Fişlerde Yap Flag")> GKontrolleriYeniFislerdeYapFlag = 81
        <Description("Kontrolleri Yeni Fişlerde Yap Tipi")> GKontrolleriYeniFislerdeYapTipi = 82
        ''' <summary>
        ''' Fiş özel kod Zorunlu N takes 82 + N. The alış/satış Girişe İzin Ver members follow at 86
        ''' to 89, and fiş açıklama Zorunlu N takes 89 + N.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 83
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 84
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 85
        <Description("Alış Stok Fişi Miktarsız Girişe İzin Ver")> GAlisStokFisiMiktarsizGiriseIzinVer = 86
        <Description("Alış Stok Fişi Bedelsiz Girişe İzin Ver")> GAlisStokFisiBedelsizGiriseIzinVer = 87
        <Description("Satış Stok Fişi Miktarsız Girişe İzin Ver")> GSatisStokFisiMiktarsizGiriseIzinVer = 88
        <Description("Satış Stok Fişi Bedelsiz Girişe İzin Ver")> GSatisStokFisiBedelsizGiriseIzinVer = 89
        <Description("Fiş Açıklama 1 Zorunlu")> GFisAciklamaZorunlu1 = 90
        <Description("Fiş Açıklama 2 Zorunlu")> GFisAciklamaZorunlu2 = 91
        <Description("Fiş Açıklama 3 Zorunlu")> GFisAciklamaZorunlu3 = 92
        ''' <summary>
        ''' Kart özel kod Zorunlu N takes 92 + N and kart açıklama Zorunlu N takes 97 + N, ending at
        ''' 102.
        ''' </summary>
        <Description("Kart Özel Kod 1 Zorunlu")> GKartOzelKodZorunlu1 = 93
        <Description("Kart Özel Kod 2 Zorunlu")> GKartOzelKodZorunlu2 = 94
        <Description("Kart Özel Kod 3 Zorunlu")> GKartOzelKodZorunlu3 = 95
        <Description("Kart Özel Kod 4 Zorunlu")> GKartOzelKodZorunlu4 = 96
        <Description("Kart Özel Kod 5 Zorunlu")> GKartOzelKodZorunlu5 = 97
        <Description("Kart Açıklama 1 Zorunlu")> GKartAciklamaZorunlu1 = 98
        <Description("Kart Açıklama 2 Zorunlu")> GKartAciklamaZorunlu2 = 99
        <Description("Kart Açıklama 3 Zorunlu")> GKartAciklamaZorunlu3 = 100
        <Description("Kart Açıklama 4 Zorunlu")> GKartAciklamaZorunlu4 = 101
        <Description("Kart Açıklama 5 Zorunlu")> GKartAciklamaZorunlu5 = 102
        ''' <summary>
        ''' Fiş özel kod Girişe İzin Verme N takes 102 + N and kart özel kod Girişe İzin Verme N
        ''' takes 105 + N, which ends the G-prefixed range at 110.
        ''' </summary>
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 103
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 104
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 105
        <Description("Kart Özel Kod 1 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme1 = 106
        <Description("Kart Özel Kod 2 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme2 = 107
        <Description("Kart Özel Kod 3 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme3 = 108
        <Description("Kart Özel Kod 4 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme4 = 109
        <Description("Kart Özel Kod 5 Girişe İzin Verme")> GKartOzelKodGiriseIzinVerme5 = 110
        ''' <summary>
        ''' The PDM members have no G or K prefix but continue the low numbering at 111 to 113. A
        ''' filter by name prefix leaves them out, while a value range below 1000 includes them.
        ''' </summary>
        <Description("PDM Kasa Adı")> PDMKasaAdi = 111
        <Description("PDM Kullanıcı Adı")> PDMKullaniciAdi = 112
        <Description("PDM Kullanıcı Şifre")> PDMKullaniciSifre = 113
        ''' <summary>
        ''' The K block starts at 1001. The etiket members take 1006 to 1011 here, while Cari uses
        ''' 1008 to 1013 for the same labels.
        ''' </summary>
        <Description("Kart Kdv Kısım No")> KKartKdvKisimNo = 1001
        <Description("Mükerrer Barkod Kontrolü")> KMukerrerBarkodKontrolu = 1002
        <Description("Ekstrede Tutar")> KEkstredeTutar = 1003
        <Description("Girişte Kullanılacak Fiyat")> KGiristeKullanilacakFiyat = 1004
        <Description("Çıkışta Kullanılacak Fiyat")> KCikistaKullanilacakFiyat = 1005
        <Description("Etiket Sıra Aralığı")> KEtiketSiraAraligi = 1006
        <Description("Etiket Kolon Aralığı")> KEtiketKolonAraligi = 1007
        <Description("Etiket Adedi")> KEtiketAdedi = 1008
        <Description("Etiket Yanyana Adet")> KEtiketYanyanaAdet = 1009
        <Description("Etiket Sıra Kaydırma")> KEtiketSiraKaydirma = 1010
        <Description("Etiket Kolon Kaydırma")> KEtiketKolonKaydirma = 1011
        <Description("Default Fiş Tipi")> KDefaultFisTipi = 1012
        <Description("Eski Fiş Arama Dönemi")> KEskiFisAramaDonemi = 1013
        <Description("Stok Bakiye Gösterim Flagı")> KStokBakiyeGosterimFlagi = 1014
        ''' <summary>
        ''' The transfer file-name members at 1015 to 1018 follow the same dizayn, data, dizayn,
        ''' data order as in Fatura. Their labels, however, put the direction in parentheses after
        ''' the file kind.
        ''' </summary>
        <Description("Dizayn Dosya Adı(Fişten Dosyaya Tran.)")> KDizaynDosyaAdiFistenDosyayaTran = 1015
        <Description("Data Dosya Adı (Fişten Dosyaya Tran.)")> KDataDosyaAdiFistenDosyayaTran = 1016
        <Description("Dizayn Dosya Adı(Dosyadan Fişe Tran.)")> KDizaynDosyaAdiDosyadanFiseTran = 1017
        <Description("Data Dosya Adı (Dosyadan Fişe Tran.)")> KDataDosyaAdiDosyadanFiseTran = 1018
        <Description("Son Kullanım Bilgileri Sakla")> KSonKullanimBilgileriSakla = 1019
        <Description("Son Sayfa No")> KSonSayfaNo = 1020
        ''' <summary>
        ''' The son maliyet and son hareket fiyat tip sıra no members are adjacent at 1021 and 1022.
        ''' </summary>
        <Description("Son Maliyet Fiyat Tip Sıra No")> KSonMaliyetFiyatTipSiraNo = 1021
        <Description("Son Hareket Fiyat Tip Sıra No")> KSonHareketFiyatTipSiraNo = 1022
        <Description("Stok Kart Kodu")> KStokKartKodu = 1023
        <Description("Fişlerde Fiyat Değişikliği")> KFislerdeFiyatDegisikligi = 1024
        <Description("Konumlanılacak Bölüm")> KKonumlanilacakBolum = 1025
        ''' <summary>
        ''' Fiş özel kod ön değer N takes 1025 + N and fiş açıklama ön değer N takes 1028 + N,
        ''' closing Stok at 1031.
        ''' </summary>
        <Description("Fiş Özel Kod Ön Değer Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1026
        <Description("Fiş Özel Kod Ön Değer Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1027
        <Description("Fiş Özel Kod Ön Değer Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1028
        <Description("Fiş Açıklama Ön Değer Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1029
        <Description("Fiş Açıklama Ön Değer Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1030
        <Description("Fiş Açıklama Ön Değer Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1031
    End Enum
    ''' <summary>
    ''' Teklif repeats ServisTeklif's members and values one for one. Its low block is extended by
    ''' one member at 21, and its K block keeps the same unassigned 1008.
    ''' </summary>
    Public Enum Teklif
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 3
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 4
        ''' <summary>
        ''' The label on GAlisTeklifBedelsizGiriseIzinVer, the next member, contains two spaces
        ''' after "Alış", as in ServisTeklif, and that text appears wherever the Description is
        ''' shown.
        ''' </summary>
        <Description("Alış Teklif Miktarsız Girişe İzin Ver")> GAlisTeklifMiktarsizGiriseIzinVer = 5
        <Description("Alış  Teklif Bedelsiz Girişe İzin Ver")> GAlisTeklifBedelsizGiriseIzinVer = 6
        <Description("Satış Teklif Miktarsız Girişe İzin Ver")> GSatisTeklifMiktarsizGiriseIzinVer = 7
        <Description("Satış Teklif Bedelsiz Girişe İzin Ver")> GSatisTeklifBedelsizGiriseIzinVer = 8
        <Description("Fiş Özel Kod 1 Zorunlu")> GFisOzelKodZorunlu1 = 9
        <Description("Fiş Özel Kod 2 Zorunlu")> GFisOzelKodZorunlu2 = 10
        <Description("Fiş Özel Kod 3 Zorunlu")> GFisOzelKodZorunlu3 = 11
        <Description("Plasiyer Kodu Zorunlu")> GPlasiyerKoduZorunlu = 12
        <Description("İhraç Kayıtlı Zorunlu")> GIhracKayitliZorunlu = 13
        <Description("Fiş Özel Kod 1 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme1 = 14
        <Description("Fiş Özel Kod 2 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme2 = 15
        <Description("Fiş Özel Kod 3 Girişe İzin Verme")> GFisOzelKodGiriseIzinVerme3 = 16
        <Description("İhraç Kayıtlı KDV Dahil Mi")> GFisIhracKayitliKdvVarMi = 17
        <Description("Plasiyer Erişim Kısıtlaması")> GPlasiyerErisimKisitlama = 18
        <Description("İhraç Kayıtlı KDV Dahil Mi")> GPlasiyerBaskaPlasiyerKayitİzinVerme = 19
        <Description("Evrak No Kontrolü")> GEvrakNoKontrolu = 20
        ''' <summary>
        ''' This member at 21 is the only value Teklif has that ServisTeklif does not. Casting 21 to
        ''' ServisTeklif gives an unnamed value.
        ''' </summary>
        <Description("Satış Teklif Ödeme Planı Zorunlu")> GSatisTeklifOdemePlaniZorunlu = 21

        ''' <summary>
        ''' K values run from 1001 to 1012 without 1008, matching ServisTeklif exactly, so CInt on a
        ''' member of either enum gives the same number for the same name.
        ''' </summary>
        <Description("Varsayılan Cari")> KDefaultCari = 1001
        <Description("Fiş Özel Kod Ön Değer Özel Kod 1")> KFisOzelKodOnDegerOzelKod1 = 1002
        <Description("Fiş Özel Kod Ön Değer Özel Kod 2")> KFisOzelKodOnDegerOzelKod2 = 1003
        <Description("Fiş Özel Kod Ön Değer Özel Kod 3")> KFisOzelKodOnDegerOzelKod3 = 1004
        <Description("Fiş Açıklama Ön Değ. Açıklama 1")> KFisAciklamaOnDegerAciklama1 = 1005
        <Description("Fiş Açıklama Ön Değ. Açıklama 2")> KFisAciklamaOnDegerAciklama2 = 1006
        <Description("Fiş Açıklama Ön Değ. Açıklama 3")> KFisAciklamaOnDegerAciklama3 = 1007
        <Description("Teslimat Şekli")> KTeslimatSekli = 1009
        <Description("İhraç Kayıtlı")> KIhracKayitli = 1010
        <Description("Satınalma Talep Oluştur")> KSatinalmaTalepOlustur = 1011
        <Description("Plasiyer Kodu")> KPlasiyerKodu = 1012
    End Enum
    ''' <summary>
    ''' Uretim's low block runs from 1 to 30 and its K block from 1001 to 1005, both without gaps.
    ''' </summary>
    Public Enum Uretim
        <Description("Dönem Başlangıç Tarihi")> GDonemBasTar = 1
        <Description("Dönem Bitiş Tarihi")> GDonemBitTar = 2
        <Description("Dönem Başlangıç Flag")> GDonemBasFlag = 3
        <Description("Dönem Bitiş Flag")> GDonemBitFlag = 4
        <Description("Son Kaydedilen Reçete Kodu")> GSonKaydedilenReceteKodu = 5
        <Description("Fiyat Tipi")> GFiyatTipi = 6
        <Description("Yarı Mamül Üretim Şekli")> GYariMamulUretimSekli = 7
        <Description("Emir Kapamada Hesaplama Şekli")> GEmirKapamadaHesaplamaSekli = 8
        <Description("Muhasebe Kaydı Yap")> GMuhasebeKaydiYap = 9
        <Description("Fiş Ön İzleme")> GFisOnIzleme = 10
        ''' <summary>
        ''' The satır açıklaması members for mamül, yarı mamül, hammadde, hizmet, gider, hurda and
        ''' fire take 11 to 17, one per line kind, in that order.
        ''' </summary>
        <Description("Mamül Satır Açıklaması")> GMamulSatirAciklamasi = 11
        <Description("Yarı Mamül Satır Açıklaması")> GYariMamulSatirAciklamasi = 12
        <Description("Hammadde Satır Açıklaması")> GHammaddeSatirAciklamasi = 13
        <Description("Hizmet Satır Açıklaması")> GHizmetSatirAciklamasi = 14
        <Description("Gider Satır Açıklaması")> GGiderSatirAciklamasi = 15
        <Description("Hurda Satır Açıklaması")> GHurdaSatirAciklamasi = 16
        <Description("Fire Satır Açıklaması")> GFireSatirAciklamasi = 17
        <Description("Fire/Hurda Miktar Hesaplama Şekli")> GFireHurdaMiktarHesaplamaSekli = 18
        <Description("Direk İlkmadde Yansıtma Hes.")> GDirekIlkmaddeYansitmaHes = 19
        <Description("Barkodun Taşınacağı Saha")> GBarkodunTasinacagiSaha = 20
        ''' <summary>
        ''' The mükerrer kontrolü members for hammadde/yarımamül and gider are adjacent at 21 and
        ''' 22.
        ''' </summary>
        <Description("Mükerrer Hammadde/Yarımamül Kontrolü")> GMukerrerHammaddeYarimamulKontrolu = 21
        <Description("Mükerrer Gider Kontrolü")> GMukerrerGiderKontrolu = 22
        <Description("Hammadde Fiy.No ile Fiy. Ekr.Taşıma")> GHammaddeFiyNoIleFiyEkrTasima = 23
        <Description("Miktar Hesaplama Formülü")> GMiktarHesaplamaFormulu = 24
        <Description("Hesaplanacak Miktar No")> GHesaplanacakMiktarNo = 25
        ''' <summary>
        ''' The fazla miktar members take 26 and 27, and the two emir açmada detay kopyalama members
        ''' follow at 28 (tekli) and 29 (toplu).
        ''' </summary>
        <Description("Fazla Miktar ile Kapama")> GFazlaMiktarIleKapama = 26
        <Description("Fazla Miktar İçin Hammadde Kullan")> GFazlaMiktarIcinHammaddeKullan = 27
        <Description("Emir Açmada Detay Kop./Tekli İşl.")> GEmirAcmadaDetayKopTekliIsl = 28
        <Description("Emir Açmada Detay Kop./Toplu İşl.")> GEmirAcmadaDetayKopTopluIsl = 29
        <Description("İş Emri Takip No")> GIsEmriTakipNo = 30

        <Description("Fiş Tipi")> KFisTipi = 1001
        <Description("Eski Fiş Arama Dönemi")> KEskiFisAramaDonemi = 1002
        ''' <summary>
        ''' The labels on this member and the next two end with a trailing space, which is part of
        ''' the Description text and affects exact string comparisons.
        ''' </summary>
        <Description("İş Emri Açma Fiş Tipi ")> KIsEmriAcmaFisTipi = 1003
        <Description("İş Emri Kapama Fiş Tipi ")> KIsEmriKapamaFisTipi = 1004
        <Description("Üretim Emri Açma Fiş Tipi ")> KUretimEmriAcmaFisTipi = 1005

    End Enum
End Class

End Namespace
