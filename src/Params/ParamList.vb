Namespace Params
''' <summary>
''' Container only. Every setting is a Public Shared field of a nested class, read as
''' ParamList.Stok.GDonemBasTar, so no ParamList instance is needed to reach them. There is one copy
''' of each field per application domain. An assignment made anywhere is seen by every later reader,
''' and nothing in these classes locks or raises a change notice.
''' </summary>
Public Class ParamList
    Private _Tarih As DateTime
    ''' <summary>
    ''' Field names repeat across the sibling classes, for example GDonemBasTar, GDevirFisTipi and
    ''' GFisOzelKodZorunlu1. Each nested class still has its own storage, so setting
    ''' Stok.GDonemBasTar leaves Cari.GDonemBasTar and the others unchanged. Shared initializers run
    ''' in declaration order within a class. None of them reads another field, so fields can be
    ''' reordered freely as long as that stays true.
    ''' </summary>
    Public Class Stok
        ''' <summary>
        ''' The string is turned into a Date by the Visual Basic runtime using the current culture.
        ''' That implicit String-to-Date conversion compiles only with Option Strict Off. Day and
        ''' month are both 01, so day-first and month-first cultures both give 1 January 1900; a
        ''' literal such as "02.01.1900" would not read the same in both. If this conversion ever
        ''' threw, the type initializer would fail, and every later access to any field of this
        ''' class would throw TypeInitializationException.
        ''' </summary>
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        ''' <summary>
        ''' Flags are Int32, not Boolean. If a Boolean is assigned with Option Strict Off, True is
        ''' stored as -1, not 1. A test written as = 1 therefore misses it, while &lt;&gt; 0 or
        ''' CBool covers both.
        ''' </summary>
        Public Shared GDonemBasFlag As Int32 = 0
        ''' <summary>
        ''' Same culture-dependent conversion and same 1 January 1900 result as GDonemBasTar.
        ''' </summary>
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GDonemBitFlag As Int32 = 0
        ''' <summary>
        ''' Text settings start as "" rather than Nothing, so member calls such as Trim or Length
        ''' work before loading. In Visual Basic a comparison with = "" is True for both "" and
        ''' Nothing. A member call on Nothing still throws NullReferenceException, so assigning
        ''' Nothing here removes that guarantee.
        ''' </summary>
        Public Shared GSonKaydedilenStokKartKodu As String = ""
        Public Shared GSabitIskTutOnceIslemGirecekMi As Int32 = 0
        Public Shared GYuzdelerdeIskUzIskYapilacakMi As Int32 = 0
        Public Shared GMaliyetteKullanilacakFiyat As String = ""
        Public Shared GMuhasebeBaglantiSekli As Int32 = 0
        Public Shared GMuhasebeGrupKodu As String = ""
        Public Shared GDevirFisTipi As Int32 = 0
        Public Shared GStokKartBakiyeKontroluOnayFlagi As Int32 = 0
        Public Shared GDepoKartBakiyeKontroluOnayFlagi As Int32 = 0
        ''' <summary>
        ''' What GDepoKartBakiyeKontroluOnayFlagi asks for when a voucher takes a depot below zero:
        ''' block it, let it pass, or ask. The values are those of Enums.Eta.IzinVerKullaniciSor.
        ''' </summary>
        Public Enum GDepoKartBakiyeKontroluOnayFlagEnum
            Engelle = Enums.Eta.IzinVerKullaniciSor.IzinVerme
            OnaysizGecis = Enums.Eta.IzinVerKullaniciSor.IzinVer
            Sor = Enums.Eta.IzinVerKullaniciSor.KullaniciyaSor
        End Enum
        Public Shared GKritikSeviyeKontroluKontroluOnayFlagi As Int32 = 0
        Public Shared GRenkBedenBoyutBakiyeKontrolu As Int32 = 0
        Public Shared GAlisSiparisiRezerviUygulaFlagi As Int32 = 0
        Public Shared GAlisSiparisiRezerviUygulamaTipi As Int32 = 0
        Public Shared GSatisSiparisiRezerviUygulaFlagi As Int32 = 0
        ''' <summary>
        ''' The name contains the letter ş, unlike its neighbour GSatisSiparisiRezerviUygulaFlagi,
        ''' which uses a plain s. Writing it with a plain s names a member that does not exist, and
        ''' lookups by name through reflection or serialization must use this exact spelling.
        ''' </summary>
        Public Shared GSatışSiparisiRezerviUygulamaTipi As Int32 = 0
        Public Shared GGirisUretimRezerviUygulaFlagi As Int32 = 0
        Public Shared GGirisUretimRezerviUygulamaTipi As Int32 = 0
        Public Shared GCikisUretimRezerviUygulaFlagi As Int32 = 0
        Public Shared GCikisUretimRezerviUygulamaTipi As Int32 = 0
        Public Shared GOzelDevirFisTipi As Int32 = 0
        ''' <summary>
        ''' Decimal keeps exact base-10 digits, so 0.1 + 0.2 gives exactly 0.3 here, which Double
        ''' would not.
        ''' </summary>
        Public Shared GStokKartIndirimOrani1 As Decimal = 0
        Public Shared GStokKartIndirimOrani2 As Decimal = 0
        Public Shared GStokKartIndirimOrani3 As Decimal = 0
        Public Shared GStokKartIndirimOrani4 As Decimal = 0
        Public Shared GStokKartIndirimOrani5 As Decimal = 0
        Public Shared GStokKartBirim1 As String = ""
        Public Shared GStokKartBirim2 As String = ""
        ''' <summary>
        ''' Both factors of each unit pair start at 0. Multiplying by an unloaded CarpanKatSayisi
        ''' gives 0. Dividing by an unloaded BolenKatSayisi throws DivideByZeroException, because
        ''' Decimal division does not return infinity the way Double does.
        ''' </summary>
        Public Shared GStokKartBirim2CarpanKatSayisi As Decimal = 0
        Public Shared GStokKartBirim2BolenKatSayisi As Decimal = 0
        Public Shared GStokKartBirim3 As String = ""
        Public Shared GStokKartBirim3CarpanKatSayisi As Decimal = 0
        Public Shared GStokKartBirim3BolenKatSayisi As Decimal = 0
        Public Shared GStokKartBirim4 As String = ""
        Public Shared GStokKartBirim4CarpanKatSayisi As Decimal = 0
        Public Shared GStokKartBirim4BolenKatSayisi As Decimal = 0
        Public Shared GStokKartBirim5 As String = ""
        Public Shared GStokKartBirim5CarpanKatSayisi As Decimal = 0
        Public Shared GStokKartBirim5BolenKatSayisi As Decimal = 0
        Public Shared GSayimFisTipi As Int32 = 0
        Public Shared GSayimFarkiAlisFisTipi As Int32 = 0
        Public Shared GSayimFarkiSatisFisTipi As Int32 = 0
        Public Shared GFislerdeFiyatDegisikligi As Int32 = 0
        Public Shared GDepoKoduFarkliOlanSatirlar As Int32 = 0
        Public Shared GKarsiDepoKoduFarkliOlanlarBirlestir As Int32 = 0
        Public Shared GDovizKoduFarkliOlanlariBirlestir As Int32 = 0
        Public Shared GDovizCinsiFarkliOlanlarBirlestir As Int32 = 0
        Public Shared GBarkodKoduFarkliOlanlarBirlestir As Int32 = 0
        Public Shared GPartiKoduFarkliOlanlarBirlestir As Int32 = 0
        Public Shared GKdvOraniFarkliOlanlarBirlestir As Int32 = 0
        Public Shared GRenkBedenFarkliOlanlarBirlestir As Int32 = 0
        Public Shared GFislerdeMiktarsizGirisKontrolu As Int32 = 0
        Public Shared GFislerdeFiyatsizGirisKontrolu As Int32 = 0
        Public Shared GFislerdeTutarsizGirisKontrolu As Int32 = 0
        Public Shared GStokKartEvrakNo As Int32 = 0
        Public Shared GMiktarHesaplamaFormulu As String = ""
        Public Shared GFislerdeSatirSayisiKontrolu As Int32 = 0
        Public Shared GKartFiyatBilgilerindenDepoKodunuBulTasi As Int32 = 0
        Public Shared GBirimliMiktarGirisiEkraniOtomatikGelsin As Int32 = 0
        Public Shared GHesMiktarNo05 As Int32 = 0
        Public Shared GKontrolleriEskiFislerdeYapFlag As Int32 = 0
        Public Shared GKontrolleriEskiFislerdeYapTipi As Int32 = 0
        Public Shared GAlisIslemleri As Int32 = 0
        Public Shared GSatisIslemleri As Int32 = 0
        Public Shared GSayimFisindeOlmayanStokFarkFisineAl As Int32 = 0
        Public Shared GMaliyetFiyatiHesapSifirTutHesDahilEt As Int32 = 0
        Public Shared GFiyatKontrolSekli As Int32 = 0
        Public Shared GFiyatKontrolDegeriAlisEnAzDeger As String = ""
        Public Shared GFiyatKontrolDegeriAlisEnCokDeger As String = ""
        Public Shared GFiyatKontrolDegeriSatisEnAzDeger As String = ""
        Public Shared GFiyatKontrolDegeriSatisEnCokDeger As String = ""
        Public Shared GUlkeKodu As String = ""
        Public Shared GFirmaKodu As String = ""
        Public Shared GBaslangicNo As String = ""
        Public Shared GPLUNoTakibi As Int32 = 0
        Public Shared GPLUNosununTakipEdKartAckKodu As Int32 = 0
        Public Shared GPLUNoIcinEvrakNoGrubu As Int32 = 0
        Public Shared GKontrolleriYeniFislerdeYapFlag As Int32 = 0
        Public Shared GKontrolleriYeniFislerdeYapTipi As Int32 = 0
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GFisAciklamaZorunlu1 As Int32 = 0
        Public Shared GFisAciklamaZorunlu2 As Int32 = 0
        Public Shared GFisAciklamaZorunlu3 As Int32 = 0
        Public Shared GKartOzelKodZorunlu1 As Int32 = 0
        Public Shared GKartOzelKodZorunlu2 As Int32 = 0
        Public Shared GKartOzelKodZorunlu3 As Int32 = 0
        Public Shared GKartOzelKodZorunlu4 As Int32 = 0
        Public Shared GKartOzelKodZorunlu5 As Int32 = 0
        Public Shared GKartAciklamaZorunlu1 As Int32 = 0
        Public Shared GKartAciklamaZorunlu2 As Int32 = 0
        Public Shared GKartAciklamaZorunlu3 As Int32 = 0
        Public Shared GKartAciklamaZorunlu4 As Int32 = 0
        Public Shared GKartAciklamaZorunlu5 As Int32 = 0
        Public Shared GAlisStokFisiMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GAlisStokFisiBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisStokFisiMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisStokFisiBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme4 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme5 As Int32 = 0


        ''' <summary>
        ''' These three fields are prefixed PDM rather than G or K, but they are still members of
        ''' Stok, so they are read as ParamList.Stok.PDMKasaAdi and so on.
        ''' </summary>
        Public Shared PDMKasaAdi As String = ""
        Public Shared PDMKullaniciAdi As String = ""
        Public Shared PDMKullaniciSifre As String = ""

        Public Shared KKartKdvKisimNo As Int32 = 0
        Public Shared KMukerrerBarkodKontrolu As Int32 = 0
        Public Shared KEkstredeTutar As Int32 = 0
        Public Shared KGiristeKullanilacakFiyat As String = ""
        Public Shared KCikistaKullanilacakFiyat As String = ""
        Public Shared KEtiketSiraAraligi As Int32 = 0
        Public Shared KEtiketKolonAraligi As Int32 = 0
        Public Shared KEtiketAdedi As Int32 = 0
        Public Shared KEtiketYanyanaAdet As Int32 = 0
        Public Shared KEtiketSiraKaydirma As Int32 = 0
        Public Shared KEtiketKolonKaydirma As Int32 = 0
        Public Shared KDefaultFisTipi As Int32 = 0
        Public Shared KEskiFisAramaDonemi As Int32 = 0
        Public Shared KStokBakiyeGosterimFlagi As Int32 = 0
        Public Shared KDizaynDosyaAdiFistenDosyayaTran As String = ""
        Public Shared KDataDosyaAdiFistenDosyayaTran As String = ""
        Public Shared KDizaynDosyaAdiDosyadanFiseTran As String = ""
        Public Shared KDataDosyaAdiDosyadanFiseTran As String = ""
        Public Shared KSonKullanimBilgileriSakla As Int32 = 0
        Public Shared KSonSayfaNo As Int32 = 0
        Public Shared KSonMaliyetFiyatTipSiraNo As Int32 = 0
        Public Shared KSonHareketFiyatTipSiraNo As Int32 = 0
        Public Shared KStokKartKodu As Int32 = 0
        Public Shared KFislerdeFiyatDegisikligi As Int32 = 0
        ''' <summary>
        ''' Spelled KKonumlanilacakBolum here, Kasa has KKonumlanılacakBolum with ı, and Cari,
        ''' Fatura, Irsaliye and Siparis use KKonumlanacakBolum. Code that handles several classes
        ''' by name must use each spelling as declared.
        ''' </summary>
        Public Shared KKonumlanilacakBolum As Int32 = 0
        Public Shared KFisOzelOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelOnDegerOzelKod3 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod3 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod4 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod5 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama1 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama2 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama3 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama4 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama5 As String = ""

    End Class
    ''' <summary>
    ''' Same per-class storage and date-conversion rules as Stok.
    ''' </summary>
    Public Class Cari
        ''' <summary>
        ''' Same culture-dependent conversion as Stok.GDonemBasTar; the value is 1 January 1900 in
        ''' either day or month order.
        ''' </summary>
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBasFlag As Int32 = 0
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GDonemBitFlag As Int32 = 0
        Public Shared GVadeFarkiGrupKodu As String = ""
        Public Shared GSonKaydedilenCariKartKodu As String = ""
        Public Shared GMuafiyetUygula As Int32 = 0
        Public Shared GRiskAnalizindeOdendiMi As Int32 = 0
        Public Shared GMuhasebeKaydiYapilsinMi As Int32 = 0
        Public Shared GMuhasebeBaglantiSekli As Int32 = 0
        Public Shared GMusteriMuhasebeKodu As String = ""
        Public Shared GSaticiMuhasebeKodu As String = ""
        Public Shared GMuhasebeFisOnIzlemeFormu As Int32 = 0
        Public Shared GMuhasebeGrupKoduMevcutDegil As String = ""
        Public Shared GKaraListeOnayi As Int32 = 0
        Public Shared GDevirFisTipi As Int32 = 0
        Public Shared GKrediLimitKontroluOnayFlagi As Int32 = 0
        Public Shared GRiskLimitKontroluOnayFlagi As Int32 = 0
        Public Shared GAlisSipLimitKontroluOnayFlagi As Int32 = 0
        Public Shared GSatisSipLimitKontroluOnayFlagi As Int32 = 0
        Public Shared GFaturalasacakGirenIrsaliyeler As Int32 = 0
        Public Shared GFaturalasacakCikanIrsaliyeler As Int32 = 0
        Public Shared GKarsilanacakAlisSiparisleri As Int32 = 0
        Public Shared GKarsilanacakSatisSiparisleri As Int32 = 0
        Public Shared GTeminatKontrolu As Int32 = 0
        Public Shared GMuhasebeFisKalemAciklamasiBorc As String = ""
        Public Shared GMuhasebeFisKalemAciklamasiAlacak As String = ""
        Public Shared GOzelDevirFisTipi As Int32 = 0
        Public Shared GVadeFarkiMuhasebeKodu As String = ""
        Public Shared GKurFarkiMuhasebeKoduKar As String = ""
        Public Shared GIslemCinsiFarkliOlanlariBirlestir As Int32 = 0
        Public Shared GCariKoduFarkliOlanlariBirlestir As Int32 = 0
        ''' <summary>
        ''' Spelled "Olalari", while the neighbouring fields use "Olanlari". Name-based lookups must
        ''' match this spelling exactly.
        ''' </summary>
        Public Shared GDovizKoduFarkliOlalariBirlestir As Int32 = 0
        Public Shared GDovizCinsiFarkliOlanlariBirlestir As Int32 = 0
        Public Shared GOdendiMiFarkliOlanlariBirlestir As Int32 = 0
        Public Shared GIadeIslemFarkliOlanlariBirlestir As Int32 = 0
        Public Shared GKendiCSFarkliOlanlariBirlestir As Int32 = 0
        Public Shared GMusteriKartKoduEvrakNoMevcutDegil As Int32 = 0
        Public Shared GSaticiKartKoduEvrakNoMevcutDegil As Int32 = 0
        Public Shared GKurFarkiMuhasebeKoduZarar As String = ""
        Public Shared GCariKartAdresSecimiYazisma As Int32 = 0
        Public Shared GCariKartAdresSecimiFatura As Int32 = 0
        Public Shared GCariKartAdresSecimiSevk As Int32 = 0
        Public Shared GVadeFarkiRaporundaErkenOdemeOraniniKullan As Int32 = 0
        Public Shared GDevirFislerindeKartCalismaKontrolu As Int32 = 0
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GFisAciklamaZorunlu1 As Int32 = 0
        Public Shared GFisAciklamaZorunlu2 As Int32 = 0
        Public Shared GFisAciklamaZorunlu3 As Int32 = 0
        Public Shared GKartOzelKodZorunlu1 As Int32 = 0
        Public Shared GKartOzelKodZorunlu2 As Int32 = 0
        Public Shared GKartOzelKodZorunlu3 As Int32 = 0
        Public Shared GKartOzelKodZorunlu4 As Int32 = 0
        Public Shared GKartOzelKodZorunlu5 As Int32 = 0
        Public Shared GKartAciklamaZorunlu1 As Int32 = 0
        Public Shared GKartAciklamaZorunlu2 As Int32 = 0
        Public Shared GKartAciklamaZorunlu3 As Int32 = 0
        Public Shared GKartAciklamaZorunlu4 As Int32 = 0
        Public Shared GKartAciklamaZorunlu5 As Int32 = 0
        Public Shared GVergiDaireZorunlu As Int32 = 0
        Public Shared GOdemeGunZorunlu As Int32 = 0
        Public Shared GOdemeSekliZorunlu As Int32 = 0
        Public Shared GTeslimatSekliZorunlu As Int32 = 0
        Public Shared GYetkiliZorunlu As Int32 = 0
        Public Shared GAdresZorunlu As Int32 = 0
        Public Shared GUlkeZorunlu As Int32 = 0
        Public Shared GIlZorunlu As Int32 = 0
        Public Shared GIlceZorunlu As Int32 = 0
        Public Shared GEpostaZorunlu As Int32 = 0
        Public Shared GBolgeKoduZorunlu As Int32 = 0
        Public Shared GSektorKoduZorunlu As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme4 As Int32 = 0
        Public Shared GKartOzelKodGiriseIzinVerme5 As Int32 = 0
        Public Shared KBorcHareketleriEvrakNumarasi As Int32 = 0
        Public Shared KAlacakHareketleriEvrakNumarasi As Int32 = 0
        ''' <summary>
        ''' The Decimal amounts and rates here start at 0. Until they are loaded, a comparison such
        ''' as amount &gt; KKrediLimiti is True for any positive amount.
        ''' </summary>
        Public Shared KIndirimOrani As Decimal = 0
        Public Shared KMuafiyetGun As Int32 = 0
        Public Shared KKrediLimiti As Decimal = 0
        Public Shared KRiskLimiti As Decimal = 0
        Public Shared KOdendiMi As Int32 = 0
        Public Shared KEtiketSiraAraligi As Int32 = 0
        Public Shared KEtiketKolonAraligi As Int32 = 0
        Public Shared KEtiketAdedi As Int32 = 0
        Public Shared KEtiketYanyanaAdet As Int32 = 0
        Public Shared KEtiketSiraKaydirma As Int32 = 0
        Public Shared KEtiketKolonKaydirma As Int32 = 0
        Public Shared KDefaultFisTipi As Int32 = 0
        Public Shared KEskiFisAramaDonemi As Int32 = 0
        Public Shared KDovizTlCevrimi As Int32 = 0
        Public Shared KTlDovizCevrimi As Int32 = 0
        Public Shared KMusteriKartKoduEvrakNumarasi As Int32 = 0
        Public Shared KSaticiKartKoduEvrakNumarasi As Int32 = 0
        Public Shared KKonumlanacakBolum As Int32 = 0
        Public Shared KKarsiDovizCevrimiUygula As Int32 = 0
        Public Shared KKarsiDovizBilgileriniSatAl As Int32 = 0
        Public Shared KFisOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod3 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod3 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod4 As String = ""
        Public Shared KKartOzelKodOnDegerOzelKod5 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama1 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama2 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama3 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama4 As String = ""
        Public Shared KKartAciklamaOnDegerAciklama5 As String = ""

    End Class
    ''' <summary>
    ''' Same per-class storage and date-conversion rules as Stok.
    ''' </summary>
    Public Class Fatura
        ''' <summary>
        ''' Same culture-dependent conversion as Stok.GDonemBasTar.
        ''' </summary>
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBasFlag As Int32 = 0
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GDonemBitFlag As Int32 = 0
        Public Shared GOdemePlaniVadeTarihiYuvarlama As Int32 = 0
        ''' <summary>
        ''' The TL and Doviz amounts are separate Decimal fields. Loading one does not set the
        ''' other, and both stay 0 until assigned.
        ''' </summary>
        Public Shared GOdemePlaniYuvarlamaTutariTl As Decimal = 0
        Public Shared GOdemePlaniYuvarlamaTutariDoviz As Decimal = 0
        Public Shared GOdemePlaniYuvarlamaSekli As Int32 = 0
        Public Shared GOdemePlaniYuvarlamaYeri As Int32 = 0
        Public Shared GMuhasebeKaydiYapilsinMi As Int32 = 0
        Public Shared GMuhIslerkenIskontolarDusulsunMu As Int32 = 0
        Public Shared GMuhIslerkenStokSMMYansitmasiYap As Int32 = 0
        Public Shared GMuhMiktarEntegrasyonu As Int32 = 0
        Public Shared GKasaKaydi As Int32 = 0
        Public Shared GKasaSecimi As Int32 = 0
        Public Shared GKasaKartKodu As String = ""
        Public Shared GBankaKaydi As Int32 = 0
        Public Shared GBankaSecimi As Int32 = 0
        Public Shared GBankaKartKodu As String = ""
        Public Shared GTahsilatKapamaKontrolu As Int32 = 0
        Public Shared GMuhasebeHesaplariBirlestir As Int32 = 0
        Public Shared GMuhasebeFisOnIzlemeFormu As Int32 = 0
        Public Shared GMahsupFisiTipiIlkDeger As Int32 = 0
        Public Shared GKapaliFaturayiCariyeIsle As Int32 = 0
        Public Shared GMuhasebeBaglantisindaKasaSecimi As Int32 = 0
        Public Shared GDefaultMuhasebeKasaKodu As String = ""
        Public Shared GMuhasebeGrupKodu As String = ""
        ''' <summary>
        ''' "Aciklaması" in this name and the next is spelled with ı. The Cari, Kasa and Banka
        ''' counterparts below use a plain i, as do other fields of this class, so the names do not
        ''' match character for character.
        ''' </summary>
        Public Shared GMuhasebeFisKalemAciklamasıBorc As String = ""
        Public Shared GMuhasebeFisKalemAciklamasıAlacak As String = ""
        Public Shared GCariFisKalemAciklamasiBorc As String = ""
        Public Shared GCariFisKalemAciklamasiAlacak As String = ""
        Public Shared GCariKapamaAciklamasiBorc As String = ""
        Public Shared GCariKapamaAciklamasiAlacak As String = ""
        Public Shared GKasaKalemAciklamasiBorc As String = ""
        Public Shared GKasaKalemAciklamasiAlacak As String = ""
        Public Shared GBankaKalemAciklamasiBorc As String = ""
        Public Shared GBankaKalemAciklamasiAlacak As String = ""
        Public Shared GYuvarlamaUstLimiti As Decimal = 0
        Public Shared GDepoKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizCinsiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GBarkodKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GPartiKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GKDVOraniFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GRenkBedenKodlariFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GFiyatNumarasiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GFiyatiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizFiyatiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GIskontoOraniFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GIskontoTutariFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GVadeTarihiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GMasrafMerkeziFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GOTVBilgileriFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GMiktarHesaplamaFormulu As String = ""
        Public Shared GKalemIskontolariniYuvarla As Int32 = 0
        Public Shared GCariHareketSatiriOzelKod As Int32 = 0
        Public Shared GAlisFaturasindaDetayliCariKaydi As Int32 = 0
        Public Shared GSatisFaturasindaDetayliCariKaydi As Int32 = 0
        Public Shared GOtomatikOrtalamaVadeHesaplama As Int32 = 0
        Public Shared GKalemSatiriSayisi As Int32 = 0
        Public Shared GKapalinFislerdeKrediRiskLimitiKontrolu As Int32 = 0
        Public Shared GCariIskontoOraniniKrediLimitineGoreTasi As Int32 = 0
        Public Shared GKDVDetaylariniYuvarla As Int32 = 0
        Public Shared GKrediRiskLimitiAsanSatiraGit As Int32 = 0
        Public Shared GHesaplanacakMiktarNo As Int32 = 0
        Public Shared GNetTutariAciklamaSahasinaAktar As Int32 = 0
        Public Shared GSifirTutarliFaturaIcinCariKaydi As Int32 = 0
        Public Shared GKayittanOnceYazdirma As Int32 = 0
        Public Shared GKDVTutarlariniDegistir As Int32 = 0
        Public Shared GMuhtahsilMakbuzuFisTipi1 As Int32 = 0
        Public Shared GMuhtahsilMakbuzuFisTipi2 As Int32 = 0
        Public Shared GMuhtahsilMakbuzuFisTipi3 As Int32 = 0
        Public Shared GFiyatDegIndOraniSahasiDoluysa As Int32 = 0
        Public Shared GTekDovizliFaturadaDovHesaplamaSekli As Int32 = 0
        Public Shared GFisteTutariMiktarVeFiyattanOtoHesapla As Int32 = 0
        ''' <summary>
        ''' Starts with a lowercase g. Visual Basic identifiers ignore case, so source code can
        ''' write GSerNoBilgileri… and still reach this field. Case-sensitive name matching, such as
        ''' reflection without IgnoreCase, needs the lowercase g. Siparis spells its setting
        ''' GSeriNoBilgileriFarkliOlanlarBirlessin, with "Seri", so the two do not share a name.
        ''' </summary>
        Public Shared gSerNoBilgileriFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GFaturaGirisindeVadeTarihiKont As Int32 = 0
        Public Shared GMuhEntegrasyonParTahsilFisTipi As Int32 = 0
        Public Shared GMuhEntegrasyonParTediyeFisTipi As Int32 = 0
        Public Shared GSMMYansitmaFaturaFisTipleri As String = ""
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GAlisFaturaMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GAlisFaturaBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisFaturaMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisFaturaBedelsizGiriseIzinVer As Int32 = 0
        Public Shared KFaturaDefaultKdvKisimNo As Int32 = 0
        Public Shared KAlisFisEvrakKontrolu As Int32 = 0
        Public Shared KSatisFisEvrakKontrolu As Int32 = 0
        Public Shared KKayitOncesindeOdemePlanGirisi As Int32 = 0
        Public Shared KOdemePlanGrupNo As String = ""
        Public Shared KTaksitlendirmeGrupNo As String = ""
        Public Shared KVadeFarkiGrupNo As String = ""
        Public Shared KDefaultFaturaKalemleriSatirTipi As Int32 = 0
        Public Shared KDefaultFisTipi As Int32 = 0
        Public Shared KEskiFisAramaDonemi As Int32 = 0
        Public Shared KOtomatikFormulUygula As Int32 = 0
        Public Shared KFisOzelOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelOnDegerOzelKod3 As String = ""
        Public Shared KFistenDosyayaTransferDizaynDosyaAdi As String = ""
        Public Shared KFistenDosyayaTransferDataDosyaAdi As String = ""
        Public Shared KDosyadanFiseTransferDizaynDosyaAdi As String = ""
        Public Shared KDosyadanFiseTransferDataDosyaAdi As String = ""
        Public Shared KAlisFisEvrakKontrolSekli As Int32 = 0
        Public Shared KSatisFisEvrakKontrolSekli As Int32 = 0
        Public Shared KIptalFaturaGirildigindeUyariYap As Int32 = 0
        Public Shared KFisTipiKullanimSekli As Int32 = 0
        ''' <summary>
        ''' The name contains ı twice. Irsaliye has KTanimsizSaticiKartKoduKontrolu and Siparis has
        ''' KTanimsizSaticiKKontrolu, so there is no single name that reaches all three.
        ''' </summary>
        Public Shared KTanımsızSaticiKartKontrolu As Int32 = 0
        Public Shared KNakliYekunEvrakNoTasi As Int32 = 0
        Public Shared KNakliYekunEvrakTasimaTipi As Int32 = 0
        Public Shared KOdemeTipOzelKodu As Int32 = 0
        Public Shared KKonumlanacakBolum As Int32 = 0
        Public Shared KMuhasebeKaydi As Int32 = 0
        Public Shared KAlisFisYazildiKontrolu As Int32 = 0
        Public Shared KSatisFisYazildiKontrolu As Int32 = 0
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KAlisFaturaEvrakNoKontrolu As Int32 = 0
        Public Shared KSatisFaturaEvrakNoKontrolu As Int32 = 0
        Public Shared KDefaultAlisCari As String = ""
        Public Shared KDefaultSatisCari As String = ""
        Public Shared KDefaultSatisFisTipi As Int32 = 0
        Public Shared KDefaultAlisFisTipi As Int32 = 0
        ''' <summary>
        ''' These G fields are declared after the K group. The order has no effect, because their
        ''' initializers are constants.
        ''' </summary>
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0


    End Class
    ''' <summary>
    ''' Same per-class storage rule as Stok. Unlike the other classes, the period flags are declared
    ''' after the fiscal-slip types, and three DateTime fields share the culture-dependent
    ''' conversion.
    ''' </summary>
    Public Class Muhasebe
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GAraHesabaFisGirisi As Int32 = 0
        Public Shared GDengesizFisKaydi As Int32 = 0
        ''' <summary>
        ''' Converted from text the same way as Stok.GDonemBasTar, giving 1 January 1900.
        ''' </summary>
        Public Shared GYevmiyeOnayTarihi As DateTime = "01.01.1900"
        ''' <summary>
        ''' Both approved totals start at 0, so any equality test between the borrow and credit
        ''' totals holds until they are loaded.
        ''' </summary>
        Public Shared GOnayliYevmiyeBorcToplami As Decimal = 0
        Public Shared GOnayliYevmiyeAlacakToplami As Decimal = 0
        ''' <summary>
        ''' If this is incremented, Visual Basic Int32 arithmetic throws OverflowException past
        ''' 2,147,483,647 unless integer overflow checks are turned off for the project.
        ''' </summary>
        Public Shared GYevmiyeMaddeNo As Int32 = 0
        Public Shared GAcilisFisTipi As Int32 = 0
        Public Shared GKapanisFisTipi As Int32 = 0
        Public Shared GDonemBasFlag As Int32 = 0
        Public Shared GDonemBitFlag As Int32 = 0
        Public Shared GMiktarliMuhasebeTakibi As Int32 = 0
        Public Shared GKurFarkiFisTipi As Int32 = 0
        Public Shared GKurFarkiHesapKoduKar As String = ""
        Public Shared GKurFarkiHesapKoduZarar As String = ""
        Public Shared GFormdaDuzeltmeYapilsinMi As Int32 = 0
        Public Shared GSatirSiralamaKodVeAciklamayaGoreYapilsin As Int32 = 0
        Public Shared GGecmisYilDegerlerininAlinacagiSirketKoduSirketDonemi As String = ""
        Public Shared GDonemSonuEnvanteriMallaraGoreAraToplam As Int32 = 0
        Public Shared GSatislerinMalTabVirmanIslemleriVirmanTutarGirisi As Int32 = 0
        Public Shared GGercersizEvrakTarihi As Int32 = 0
        ''' <summary>
        ''' Spelled "Genisletilmil", while the fields that follow use "Genisletilmis". Name-based
        ''' access must use each spelling as declared.
        ''' </summary>
        Public Shared GGenisletilmilAckParamEnCokSatirSayisi As Int32 = 0
        Public Shared GGenisletilmisAckParamKolonGenisligi As Int32 = 0
        Public Shared GGenisletilmisAckParametreleri1 As Int32 = 0
        Public Shared GGenisletilmisAckParametreleri2 As Int32 = 0
        Public Shared GGenisletilmisAckParametreleri3 As Int32 = 0
        Public Shared GGenisletilmisAckParametreleri4 As Int32 = 0
        Public Shared GGenisletilmisAckParametreleri5 As Int32 = 0
        Public Shared GGenisletilmisAckParametreleri6 As Int32 = 0
        Public Shared GGenisletilmisAckParametreleri7 As Int32 = 0
        Public Shared GGenisletilmisAckParametreleri8 As Int32 = 0
        Public Shared GAciklamaFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizTuruFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GEvrakNoFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GOzelKodFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GMasrafMerkeziFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GAciklama1FarkliOlanlarBirlessin As Int32 = 0
        Public Shared GAciklama2FarkliOlanlarBirlessin As Int32 = 0
        Public Shared GAciklama3FarkliOlanlarBirlessin As Int32 = 0
        Public Shared GEvrakTarihiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared KFisKayittanOnceSiralama As Int32 = 0
        Public Shared KFisKayittanOnceYazdirma As Int32 = 0
        Public Shared KFisYazdirmaKontrolu As Int32 = 0
        Public Shared KCalisilanAyKontrolu As Int32 = 0
        Public Shared KKayitOncesiFisNoKontrolu As Int32 = 0
        Public Shared KKasaTersBakiyeKontrolu As Int32 = 0
        Public Shared KDovizTlOtomatikCevrim As Int32 = 0
        Public Shared KTlDovizOtomatikCevrim As Int32 = 0
        Public Shared KKebirleriKoyuYaz As Int32 = 0
        Public Shared KMuavinVeKebirdeFisTipiYaz As Int32 = 0
        Public Shared KFisteKDVIslemleri As Int32 = 0
        Public Shared KFisteYevmiyedeKirilmaSeviyesi As Int32 = 0
        Public Shared KFisteImzaSatiri As Int32 = 0
        Public Shared KYazicidaNo As Int32 = 0
        Public Shared KYevmiyeFisToplami As Int32 = 0
        Public Shared KYevmiyeAraToplami As Int32 = 0
        Public Shared KYevmiyeMufredat As Int32 = 0
        Public Shared KYevmiyeDetayListe As Int32 = 0
        Public Shared KYevmiyeSatirToplami As Int32 = 0
        Public Shared KYevmiyeFisNo As Int32 = 0
        Public Shared KYevmiyeUzunHesapIsmi As Int32 = 0
        Public Shared KYevmiyeSayfaGenisligi As Int32 = 0
        Public Shared KYevmiyeKebirDetayAciklamasi As String = ""
        Public Shared KKasaTahsilFisiOtomatikAciklama As String = ""
        Public Shared KKasaTediyeFisiOtomatikAciklama As String = ""
        Public Shared KDefaultKasaKodu As String = ""
        Public Shared KDefaultFisTipi As Int32 = 0
        Public Shared KEskiFisAramaDonemi As Int32 = 0
        Public Shared KFisBasmaDizaynSekli As Int32 = 0
        Public Shared KFisGiristeKullanilacakIlkSaha As Int32 = 0
        ''' <summary>
        ''' "Kontolu" in this name and the next lacks the r found in the other "Kontrolu" fields.
        ''' Write it exactly as declared.
        ''' </summary>
        Public Shared KEvrakNoKontoluBorc As Int32 = 0
        Public Shared KEvrakNoKontoluAlacak As Int32 = 0
        Public Shared KKebirSatirlariniAyir As Int32 = 0
        Public Shared KMuavinHesaplariniIceridenYaz As Int32 = 0
        ''' <summary>
        ''' Contains "KADV", while KSiralamaSonrasiBagliKDVIsl uses "KDV", so the two names do not
        ''' share a stem.
        ''' </summary>
        Public Shared KBagliKADVIslemleri As Int32 = 0
        Public Shared KKDVDahilHaric As Int32 = 0
        Public Shared KFisTipiKullanimSekli As Int32 = 0
        Public Shared KSistemeKayitliGenelAciklamalar As Int32 = 0
        Public Shared KSistemeKayitliOzelAciklamalar As Int32 = 0
        Public Shared KHizliHesapKoduUnvanArama As Int32 = 0
        Public Shared KIslemlerdeKucukBuyukHarfDuyarli As Int32 = 0
        Public Shared KBosAciklamaKontrolu As Int32 = 0
        Public Shared KSiralamaSonrasiBagliKDVIsl As Int32 = 0
        Public Shared KMuhAciklama1Genel As Int32 = 0
        Public Shared KMuhAciklama1SirketeOzel As Int32 = 0
        Public Shared KMuhAciklama2Genel As Int32 = 0
        Public Shared KMuhAciklama2SirketeOzel As Int32 = 0
        Public Shared KMuhAciklama3Genel As Int32 = 0
        Public Shared KMuhAciklama3SirketeOzel As Int32 = 0

    End Class
    ''' <summary>
    ''' Same per-class storage and date-conversion rules as Stok.
    ''' </summary>
    Public Class Irsaliye
        ''' <summary>
        ''' Same culture-dependent conversion as Stok.GDonemBasTar.
        ''' </summary>
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GDonemBasFlag As Int32 = 0
        Public Shared GDonemBitFlag As Int32 = 0
        Public Shared GKalemSatirSayisi As Int32 = 0
        Public Shared GIrsaliyeFisKrediRiskLimKontrolu As Int32 = 0
        Public Shared GFaturaFisineAdres As Int32 = 0
        Public Shared GNetTutariAciklamaSahasinaAktar As Int32 = 0
        Public Shared GKayitOncesiYazdirma As Int32 = 0
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GAlisIrsaliyeMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GAlisIrsaliyeBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisIrsaliyeMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisIrsaliyeBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared KIrsaliyeDefaultKDVKisimNo As Int32 = 0
        Public Shared KAlisIrsaliyeEvrakNoKontrolu As Int32 = 0
        Public Shared KSatisIrsaliyeEvrakNoKontrolu As Int32 = 0
        Public Shared KPlanGirisi As Int32 = 0
        Public Shared KDefaultFisTipi As Int32 = 0
        Public Shared KEskiFisAramaDonemi As Int32 = 0
        Public Shared KFisOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod3 As String = ""
        Public Shared KFistenDosyayaTransferDizaynDosyaAdi As String = ""
        Public Shared KFistenDosyayaTransferDataDosyaAdi As String = ""
        Public Shared KDosyadanFiseTransferDizaynDosyaAdi As String = ""
        Public Shared KDosyadanFiseTransferDataDosyaAdi As String = ""
        Public Shared KAlisIrsaliyeEvrakNoKontrolSekli As Int32 = 0
        Public Shared KSatisIrsaliyeEvrakNoKontrolSekli As Int32 = 0
        Public Shared KIptalIrsGirildigindeUyariYap As Int32 = 0
        Public Shared KFisTipiKullanimSekli As Int32 = 0
        Public Shared KTanimsizSaticiKartKoduKontrolu As Int32 = 0
        Public Shared KNakliYekunEvrakNoTasi As Int32 = 0
        Public Shared KNakliYekunEvrakNoTasimaTipi As Int32 = 0
        Public Shared KKonumlanacakBolum As Int32 = 0
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KDefaultAlisCari As String = ""
        Public Shared KDefaultSatisCari As String = ""
        Public Shared KDefaultSatisFisTipi As Int32 = 0
        Public Shared KDefaultAlisFisTipi As Int32 = 0
    End Class
    ''' <summary>
    ''' The period fields here are GDonemBas, GDonemBasDurum, GDonemBit and GDonemBitDurum. Stok,
    ''' Cari, Fatura, Irsaliye and Uretim use the …Tar and …Flag names instead, while Satinalma,
    ''' Teklif and ServisTeklif follow this class. Generic code that reads a period from each class
    ''' must map the names.
    ''' </summary>
    Public Class Siparis
        ''' <summary>
        ''' Converted from text at type initialization like Stok.GDonemBasTar, giving 1 January
        ''' 1900.
        ''' </summary>
        Public Shared GDonemBas As DateTime = "01.01.1900"
        Public Shared GDonemBasDurum As Int32 = 0
        Public Shared GDonemBit As DateTime = "01.01.1900"
        Public Shared GDonemBitDurum As Int32 = 0
        Public Shared GEksikSipKapamaKontroluOnay As Int32 = 0
        Public Shared GFazlaSipKapamaKontroluOnay As Int32 = 0
        Public Shared GKarsiSipKopyalamaFlag As Int32 = 0
        Public Shared GAlisTakipNoEvrakNolari As Int32 = 0
        Public Shared GSatisTakipNoEvrakNolari As Int32 = 0
        Public Shared GStokKartBakiyeKontrolu As Int32 = 0
        Public Shared GDepoKartBakiyeKontrolu As Int32 = 0
        Public Shared GKritikSeviyeKontroluAs As Int32 = 0
        Public Shared GRenkBedenBakiyeKontrolu As Int32 = 0
        Public Shared GOtomatikSiranadanKapatma As Int32 = 0
        Public Shared GKapamaFisindeEvrakNoKontrolu As Int32 = 0
        Public Shared GKalemSatirSayisi As Int32 = 0
        Public Shared GSipAcmaFisKrediRiskLimKontrolu As Int32 = 0
        Public Shared GSipKapamaFisKrediRiskLimKontrolu As Int32 = 0
        Public Shared GMiktarHesaplamaFormulu As String = ""
        Public Shared GIrsaliyeFisindeAdres As Int32 = 0
        Public Shared GFaturaFisindeAdres As Int32 = 0
        Public Shared GKapamaFisindeAdres As Int32 = 0
        Public Shared GHesaplanacakMiktarNo As Int32 = 0
        Public Shared GDepoKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizCinsiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GBarkodKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GPartiKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GKDVOraniFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GRenkBedenKodlariFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GFiyatNumarasiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GFiyatiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizFiyatiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GIskontoOraniFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GIskontoTutarlariFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GVadeTarihiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GMasrafMerkeziFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GOTVBilgileriFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GTeslimTarihiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GNetTutariAciklamaSahasinaAktar As Int32 = 0
        Public Shared GKayitOncesiYazdirma As Int32 = 0
        Public Shared GSiparisOrtVadeHesaplamaSekli As Int32 = 0
        Public Shared GStokKartSiparisRezervBakiyeKont As Int32 = 0
        ''' <summary>
        ''' Spelled with "Seri", while Fatura uses gSerNoBilgileriFarkliOlanlarBirlessin.
        ''' </summary>
        Public Shared GSeriNoBilgileriFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GAlisSiparisiMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GAlisSiparisiBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GAlisSiparisiTerminTarihiZorunlu As Int32 = 0
        Public Shared GSatisSiparisiMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisSiparisiBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisSiparisiTerminTarihiZorunlu As Int32 = 0
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GIhracKayitliZorunlu As Int32 = 0
        Public Shared GPlasiyerKoduZorunlu As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GSatisSiparisEvrakNoKontrolu As Int32 = 0
        Public Shared GAlisSiparisEvrakNoKontrolu As Int32 = 0
        Public Shared GAlisSiparisFinansYayinIzinVer As Int32 = 0
        Public Shared GSatisSiparisFinansYayinIzinVer As Int32 = 0
        Public Shared GSatisSiparisPartiGiriseIzinVer As Int32 = 0
        Public Shared GSatisOdemePlaniZorunlu As Int32 = 0
        Public Shared GNumuneOnayZorunlu As Int32 = 0
        Public Shared KSiparisDefaultKdvKisimNo As Int32 = 0
        Public Shared KKayitOncesindeOdemePlanGirisi As Int32 = 0
        Public Shared KDefaultFisTipi As Int32 = 0
        Public Shared KEskiFisAramaDonemi As Int32 = 0
        Public Shared KFisOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod3 As String = ""
        Public Shared KFistenDosyayaTransferDizaynDosyaAdi As String = ""
        Public Shared KFistenDosyayaTransferDataDosyaAdi As String = ""
        Public Shared KDosyadanFiseTransferDizaynDosyaAdi As String = ""
        Public Shared KDosyadanFiseTransferDataDosyaAdi As String = ""
        Public Shared KAlisSipEvrakNoKontrolSekli As Int32 = 0
        Public Shared KSatisSipEvrakNoKontrolSekli As Int32 = 0
        Public Shared KKesinSiparisOnaylamaYetkisi As Int32 = 0
        Public Shared KFisTipKullanimSekli As Int32 = 0
        Public Shared KTanimsizSaticiKKontrolu As Int32 = 0
        Public Shared KNakliYekunEvrakNoTasi As Int32 = 0
        Public Shared KNakliYekunEvrakTasimaTipi As Int32 = 0
        Public Shared KKonumlanacakBolum As Int32 = 0
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KDefaultSatisFisTipi As Int32 = 0
        Public Shared KDefaultAlisFisTipi As Int32 = 0
        Public Shared KDefaultAlisCari As String = ""
        Public Shared KDefaultSatisCari As String = ""
        ''' <summary>
        ''' Starts at -1, unlike the 0 used by every other numeric field here. -1 is what Visual
        ''' Basic gives for CInt(True), so CBool reads this unloaded default as True while the 0
        ''' defaults read as False. A test for = 0 also treats it as different from a loaded 0.
        ''' </summary>
        Public Shared KIhracKayitli As Int32 = -1
        Public Shared KPlasiyerKodu As String = ""
    End Class
    ''' <summary>
    ''' Same per-class storage and date-conversion rules as Stok.
    ''' </summary>
    Public Class Uretim
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBasFlag As Int32 = 0
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GDonemBitFlag As Int32 = 0
        Public Shared GIsEmriTakipNo As Int32 = 0
        Public Shared GSonKaydedilenReceteKodu As String = ""
        Public Shared GFiyatTipi As String = ""
        Public Shared GYariMamulUretimSekli As Int32 = 0
        Public Shared GEmirKapamadaHesaplamaSekli As Int32 = 0
        Public Shared GMuhasebeKaydiYap As Int32 = 0
        Public Shared GFisOnIzleme As Int32 = 0
        Public Shared GMamulSatirAciklamasi As String = ""
        Public Shared GYariMamulSatirAciklamasi As String = ""
        Public Shared GHammaddeSatirAciklamasi As String = ""
        Public Shared GHizmetSatirAciklamasi As String = ""
        Public Shared GGiderSatirAciklamasi As String = ""
        Public Shared GHurdaSatirAciklamasi As String = ""
        Public Shared GFireSatirAciklamasi As String = ""
        Public Shared GFireHurdaMiktarHesaplamaSekli As Int32 = 0
        Public Shared GDirekIlkmaddeYansitmaHes As String = ""
        Public Shared GBarkodunTasinacagiSaha As Int32 = 0
        Public Shared GMukerrerHammaddeYarimamulKontrolu As Int32 = 0
        Public Shared GMukerrerGiderKontrolu As Int32 = 0
        Public Shared GHammaddeFiyNoIleFiyEkrTasima As Int32 = 0
        Public Shared GMiktarHesaplamaFormulu As String = ""
        Public Shared GHesaplanacakMiktarNo As Int32 = 0
        Public Shared GFazlaMiktarIleKapama As Int32 = 0
        Public Shared GFazlaMiktarIcinHammaddeKullan As Int32 = 0
        Public Shared GEmirAcmadaDetayKopTekliIsl As Int32 = 0
        Public Shared GEmirAcmadaDetayKopTopluIsl As Int32 = 0
        Public Shared KFisTipi As Int32 = 0
        Public Shared KEskiFisAramaDonemi As Int32 = 0
        Public Shared KIsEmriAcmaFisTipi As Int32 = 0
        Public Shared KIsEmriKapamaFisTipi As Int32 = 0
        Public Shared KUretimEmriAcmaFisTipi As Int32 = 0
    End Class
    ''' <summary>
    ''' Uses the same GDonemBas and GDonemBasDurum naming as Siparis.
    ''' </summary>
    Public Class Satinalma
        Public Shared GDonemBas As DateTime = "01.01.1900"
        Public Shared GDonemBasDurum As Int32 = 0
        Public Shared GDonemBit As DateTime = "01.01.1900"
        Public Shared GDonemBitDurum As Int32 = 0
        Public Shared GTalepStokKontrolKullan As Int32 = 0
        Public Shared GTalepOnayDokumanZorunlu As Int32 = 0
        ''' <summary>
        ''' Has neither a G nor a K prefix, and contains ı, while the class name Satinalma uses a
        ''' plain i. The full reference is ParamList.Satinalma.SatınalmaMiktarDegisiklikIzinVer,
        ''' exactly as written.
        ''' </summary>
        Public Shared SatınalmaMiktarDegisiklikIzinVer As Int32 = 0
    End Class
    ''' <summary>
    ''' Same per-class storage and date-conversion rules as Stok. The period flags are declared
    ''' after GDevirFisTipi, away from the dates.
    ''' </summary>
    Public Class Kasa
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GKasaTersBakiyeKontrolu As Int32 = 0
        Public Shared GTarihKontrolu As Int32 = 0
        Public Shared GCariKaydiYapilsinMi As Int32 = 0
        Public Shared GMuhasebeKaydiYapilsinMi As Int32 = 0
        Public Shared GSonKaydedilenKasaKartKodu As String = ""
        Public Shared GMuhasebeFisOnIzlemeFormu As Int32 = 0
        Public Shared GMahsupFisiTipiIlkDeger As Int32 = 0
        Public Shared GMuhasebeGrupKodu As String = ""
        Public Shared GGelirMakbuzuMuhasebeHesapKodu As String = ""
        Public Shared GGiderMakbuzuMuhasebeHesapKodu As String = ""
        Public Shared GDevirFisTipi As Int32 = 0
        Public Shared GDonemBasFlag As Int32 = 0
        Public Shared GDonemBitFlag As Int32 = 0
        Public Shared GMuhasebeFisKalemAciklamasiBorc As String = ""
        Public Shared GMuhasebeFisKalemAciklamasiAlacak As String = ""
        Public Shared GCariFisKalemAciklamasiBorc As String = ""
        Public Shared GCariFisKalemAciklamasiAlacak As String = ""
        Public Shared GOzelDevirFisTipi As Int32 = 0
        Public Shared GIslemCinsiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovKodu1FarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovCinsi1FarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovKodu2FarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovCinsi2FarkliOlanlarBirlessin As Int32 = 0
        Public Shared GCariKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GMasrafMerFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GKasaKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GEskiFisTarihiDegistirme As Int32 = 0
        Public Shared GFislerdeCariKodsuzGirisKont As Int32 = 0
        Public Shared GCariBagBilCariHareketSatAcik As Int32 = 0
        Public Shared GMuhasebeFisiSatirBirlestirme As Int32 = 0
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared KTahsilHareketKalemleriEvrakNosu As Int32 = 0
        Public Shared KTediyeHareketKalemleriEvrakNosu As Int32 = 0
        Public Shared KDefaultFisTipi As Int32 = 0
        Public Shared KEskiFisAramaDonemi As Int32 = 0
        Public Shared KDovizTlCevrimi As Int32 = 0
        Public Shared KTlDovizCevrimi As Int32 = 0
        Public Shared KKarsiDovizCevrimiUygula As Int32 = 0
        Public Shared KKasaKodu As String = ""
        ''' <summary>
        ''' Contains ı, unlike Stok.KKonumlanilacakBolum and Banka.GKonumlanilacakBolum.
        ''' </summary>
        Public Shared KKonumlanılacakBolum As Int32 = 0
        Public Shared KSirketKodu As String = ""
        Public Shared KSirketDonemi As String = ""
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod3 As String = ""
    End Class
    ''' <summary>
    ''' Several settings that Kasa keeps under a K prefix carry a G prefix here. Examples are the
    ''' evrak-no fields, GDefaultFisTipi, GEskiFisAramaDonemi, GDovizTlCevrimi, GTlDovizCevrimi and
    ''' GKarsiDovizCevrimiUygula. Code that handles Kasa and Banka alike must switch names.
    ''' </summary>
    Public Class Banka
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GBankayaTersBakiyeKontrolu As Int32 = 0
        Public Shared GTarihKontrolu As Int32 = 0
        Public Shared GCariKaydiYapilsinMi As Int32 = 0
        Public Shared GMuhasebeKaydiYapilsinMi As Int32 = 0
        Public Shared GKasaKaydiYapilsinMi As Int32 = 0
        Public Shared GSonKaydedilenBankaKartKodu As String = ""
        Public Shared GMuhasebeFisOnIzlemeFormu As Int32 = 0
        Public Shared GMahsupFisiTipiIlkDeger As Int32 = 0
        Public Shared GMuhasebeGrupKodu As String = ""
        Public Shared GDevirFisTipi As Int32 = 0
        Public Shared GDonemBasFlag As Int32 = 0
        Public Shared GDonemBitFlag As Int32 = 0
        Public Shared GMuhasebeFisKalemAciklamasiBorc As String = ""
        Public Shared GMuhasebeFisKalemAciklamasiAlacak As String = ""
        Public Shared GCariFisKalemAciklamasiBorc As String = ""
        Public Shared GCariFisKalemAciklamasiAlacak As String = ""
        Public Shared GKasaFisKalemAciklamasiBorc As String = ""
        Public Shared GKasaFisKalemAciklamasiAlacak As String = ""
        Public Shared GOzelDevirFisTipi As Int32 = 0
        Public Shared GIslemCinsiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GKartKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizKoduFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GDovizCinsiFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GMasrafMerkeziFarkliOlanlarBirlessin As Int32 = 0
        Public Shared GBankaHesKoduFarkliOlanlarBirlessin As Int32 = 0
        ''' <summary>
        ''' Spelled "Kartil". Name-based access must use it as declared.
        ''' </summary>
        Public Shared GKrediKartilSatisFisTipi As Int32 = 0
        Public Shared GCariHareketSatirAciklamasi As Int32 = 0
        Public Shared GMuhasebeFisSatirBirlestirme As Int32 = 0
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GTahsilHareketKalemleriEvrakNosu As Int32 = 0
        Public Shared GTediyeHareketKalemleriEvrakNosu As Int32 = 0
        Public Shared GDefaultFisTipi As Int32 = 0
        Public Shared GEskiFisAramaDonemi As Int32 = 0
        Public Shared GDovizTlCevrimi As Int32 = 0
        Public Shared GTlDovizCevrimi As Int32 = 0
        Public Shared GBankaHesapKodu As String = ""
        Public Shared GKarsiDovizCevrimiUygula As Int32 = 0
        Public Shared GKonumlanilacakBolum As Int32 = 0
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod3 As String = ""
    End Class
    ''' <summary>
    ''' Uses the GDonemBas and GDonemBasDurum naming, like Siparis.
    ''' </summary>
    Public Class Teklif
        Public Shared GDonemBas As DateTime = "01.01.1900"
        Public Shared GDonemBasDurum As Int32 = 0
        Public Shared GDonemBit As DateTime = "01.01.1900"
        Public Shared GDonemBitDurum As Int32 = 0
        Public Shared GAlisTeklifMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GAlisTeklifBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisTeklifMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisTeklifBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GPlasiyerKoduZorunlu As Int32 = 0
        Public Shared GIhracKayitliZorunlu As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GFisIhracKayitliKdvVarMi As Int32 = 0
        Public Shared GPlasiyerErisimKisitlama As Int32 = 0
        Public Shared GPlasiyerBaskaPlasiyerKayitİzinVerme As Int32 = 0
        Public Shared GEvrakNoKontrolu As Int32 = 0
        Public Shared GSatisTeklifOdemePlaniZorunlu As Int32 = 0
        Public Shared KDefaultCari As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod3 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KTeslimatSekli As Int32 = 0
        ''' <summary>
        ''' Same -1 default as Siparis.KIhracKayitli, with the same effect under CBool and = 0
        ''' tests.
        ''' </summary>
        Public Shared KIhracKayitli As Int32 = -1
        Public Shared KSatinalmaTalepOlustur As Int32 = 0
        Public Shared KPlasiyerKodu As String = ""
    End Class
    ''' <summary>
    ''' Matches Teklif field for field, except that it has no GSatisTeklifOdemePlaniZorunlu. Code
    ''' shared between the two cannot assume that setting exists here.
    ''' </summary>
    Public Class ServisTeklif
        Public Shared GDonemBas As DateTime = "01.01.1900"
        Public Shared GDonemBasDurum As Int32 = 0
        Public Shared GDonemBit As DateTime = "01.01.1900"
        Public Shared GDonemBitDurum As Int32 = 0
        Public Shared GAlisTeklifMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GAlisTeklifBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisTeklifMiktarsizGiriseIzinVer As Int32 = 0
        Public Shared GSatisTeklifBedelsizGiriseIzinVer As Int32 = 0
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GPlasiyerKoduZorunlu As Int32 = 0
        Public Shared GIhracKayitliZorunlu As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GFisIhracKayitliKdvVarMi As Int32 = 0
        Public Shared GPlasiyerErisimKisitlama As Int32 = 0
        Public Shared GPlasiyerBaskaPlasiyerKayitİzinVerme As Int32 = 0
        Public Shared GEvrakNoKontrolu As Int32 = 0
        Public Shared KDefaultCari As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod3 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
        Public Shared KTeslimatSekli As Int32 = 0
        ''' <summary>
        ''' Same -1 default as Teklif.KIhracKayitli.
        ''' </summary>
        Public Shared KIhracKayitli As Int32 = -1
        Public Shared KSatinalmaTalepOlustur As Int32 = 0
        Public Shared KPlasiyerKodu As String = ""
    End Class
    ''' <summary>
    ''' Has no period dates and no culture-dependent initializers. Its Decimal prices start at 0
    ''' until they are loaded.
    ''' </summary>
    Public Class YerlesimTeklif
        Public Shared GFisOzelKodZorunlu1 As Int32 = 0
        Public Shared GFisOzelKodZorunlu2 As Int32 = 0
        Public Shared GFisOzelKodZorunlu3 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme1 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme2 As Int32 = 0
        Public Shared GFisOzelKodGiriseIzinVerme3 As Int32 = 0
        Public Shared GFisLazerOnDegerFiyat As Decimal = 0
        Public Shared GFisBukumOnDegerFiyat As Decimal = 0
        Public Shared GFisFireOnDegerFiyat As Decimal = 0
        Public Shared GFisOksijenOnDegerFiyat As Decimal = 0
        Public Shared GFisTevfikatOnDegerKod As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod1 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod2 As String = ""
        Public Shared KFisOzelKodOnDegerOzelKod3 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama1 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama2 As String = ""
        Public Shared KFisAciklamaOnDegerAciklama3 As String = ""
    End Class
    ''' <summary>
    ''' Holds five pairs of dimension code and description fields. Only the first two code fields
    ''' carry Renk and Beden in their names, so loops that build names from the number 1 to 5 must
    ''' handle those two separately.
    ''' </summary>
    Public Class Depo
        Public Shared GDepoModuluFlag As Int32 = 0
        Public Shared GRenkBedenFlag As Int32 = 0
        Public Shared GSeriNoFlag As Int32 = 0
        Public Shared GPartiTakibiFlag As Int32 = 0
        Public Shared GBoyut1KoduRenk As String = ""
        Public Shared GBoyut1Aciklamasi As String = ""
        Public Shared GBoyut2KoduBeden As String = ""
        Public Shared GBoyut2Aciklamasi As String = ""
        Public Shared GBoyut3Kodu As String = ""
        Public Shared GBoyut3Aciklamasi As String = ""
        Public Shared GBoyut4Kodu As String = ""
        Public Shared GBoyut4Aciklamasi As String = ""
        Public Shared GBoyut5Kodu As String = ""
        Public Shared GBoyut5Aciklamasi As String = ""
        Public Shared GPartiTakibiEvrakNo As Int32 = 0
        Public Shared GSeriNoEvrakNo As Int32 = 0
        Public Shared GSeri2NoEvrakNo As Int32 = 0
        Public Shared GRenkBedensizKayitKontrolu As Int32 = 0
        Public Shared GMiktarEselemeTakibi As Int32 = 0
        Public Shared GSeriNosuzKayitKontrolu As Int32 = 0
        Public Shared GRenkBedenDevriniFistenAl As Int32 = 0
        Public Shared GTanimsizPartiNoGirisAlisKont As Int32 = 0
        Public Shared GTanimsizPartiNoCikisSatisKont As Int32 = 0
        Public Shared GCikisIslemRenkBedenSecimi As Int32 = 0
        Public Shared GGirisIslemRenkBedenSecimi As Int32 = 0
        Public Shared GOtomatikBirimDonusum As Int32 = 0
        Public Shared GDepoTalepTakipNo As Int32 = 0
        Public Shared GDepoAlisSiparisMiktarFarki As Int32 = 0
        Public Shared GDepoPartiKoduTakipNoOlsun As Int32 = 0
        Public Shared GDepoTalepKarsilamaTakipNoZorunlu As Int32 = 0
        Public Shared KAnaDepoKodu As String = ""
        Public Shared KKarsiDepoKodu As String = ""
        Public Shared KAnaDepoKoduBosOlabilir As Int32 = 0
        Public Shared KKarsiDepoKoduBosOlabilir As Int32 = 0
        Public Shared KRezerveDepoKodu As String = ""
        Public Shared KRedDepoKodu As String = ""
        Public Shared KKabulDepoKodu As String = ""
        Public Shared KSartliKabulDepoKodu As String = ""
        Public Shared KKaliteRedDepoKodu As String = ""
        Public Shared KKaliteKabulDepoKodu As String = ""
        Public Shared KKaliteSartliKabulDepoKodu As String = ""
    End Class
    ''' <summary>
    ''' Same per-class storage rule as Stok. Its three DateTime fields all use the culture-dependent
    ''' conversion described on Stok.GDonemBasTar.
    ''' </summary>
    Public Class EFatura
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GEFaturaUygula As Int32 = 0
        Public Shared GSirketKodu As String = ""
        Public Shared GGVergiHesapNo As String = ""
        Public Shared GGidenMuhursuz As String = ""
        Public Shared GGidenMuhurlu As String = ""
        Public Shared GGidenPaket As String = ""
        Public Shared GGidenArsiv As String = ""
        Public Shared GSemaDosyasi As String = ""
        Public Shared GGelenIndirilen As String = ""
        Public Shared GGelenPaket As String = ""
        Public Shared GGelenOnayBekleyen As String = ""
        Public Shared GGelenArsiv As String = ""
        Public Shared GPaketDosyaDizini As String = ""
        Public Shared GGelenKabulEdilen As String = ""
        Public Shared GGelenRedEdilen As String = ""
        Public Shared GGidenIndirilen As String = ""
        Public Shared GEArsivGiden As String = ""
        ''' <summary>
        ''' An Int32, while EIrsaliye.GEntegratorFirma is a String. Copying one to the other needs a
        ''' conversion, and under Option Strict Off, converting non-numeric text to Int32 throws
        ''' InvalidCastException.
        ''' </summary>
        Public Shared GEFaturaEntegratorFirma As Int32 = 0
        Public Shared GEFaturaUyeKodu As String = ""
        Public Shared GEFaturaEntegratorKullanici As String = ""
        Public Shared GEFaturaEntegratorSifre As String = ""
        Public Shared GSonIslemGorenFatura As String = ""
        Public Shared GMiktarsizGirisKontrolu As Int32 = 0
        Public Shared GFiyatsizGirisKontrolu As Int32 = 0
        Public Shared GTutarsizGirisKontrolu As Int32 = 0
        Public Shared GUluslararasiDosyaFormati As Int32 = 0
        ''' <summary>
        ''' Converted from text at type initialization like Stok.GDonemBasTar, giving 1 January
        ''' 1900.
        ''' </summary>
        Public Shared GUBLTR12BaslamaTarihi As DateTime = "01.01.1900"
        Public Shared GEArsivUygula As Int32 = 0
        Public Shared GFaturaSema As String = ""
        ''' <summary>
        ''' "Icın" ends in ı rather than i. Write it exactly as declared.
        ''' </summary>
        Public Shared GEarsivIcınAsagidakiParametreleriKullan As Int32 = 0
        Public Shared GEArsivEntegratorFirma As Int32 = 0
        Public Shared GEArsivUyeKodu As String = ""
        Public Shared GEArsivEntegratorKullanici As String = ""
        Public Shared GEArsivEntegratorSifre As String = ""
        Public Shared KSenaryoTipi As Int32 = 0
        Public Shared KBelgeDuzenlemesi As Int32 = 0
        Public Shared KDovizliBelge As Int32 = 0
        Public Shared KBelgeTipi As Int32 = 0
        Public Shared KBelgeEkTipi As String = ""
        Public Shared KVergiIstisnaKodu As String = ""
        Public Shared KMenseiUlkeKodu As String = ""
        Public Shared KBelgeIDNoKontrolu As Int32 = 0
        Public Shared KEFaturaBilgileriKontrolu As Int32 = 0
        Public Shared KEFaturaYazdirma As Int32 = 0
        Public Shared KGoruntuleyiciSecimiTarayici As Int32 = 0
        Public Shared KGoruntuleyiciSecimi As String = ""
        Public Shared KOKCKullanimi As Int32 = 0
        Public Shared KOKCSeriNo As String = ""
        Public Shared KFisTipi As Int32 = 0
        Public Shared KOlusturAd As String = ""
        Public Shared KOlusturAcik As String = ""
        Public Shared KMuhurAd As String = ""
        Public Shared KMuhurAcik As String = ""
        Public Shared KPaketAd As String = ""
        Public Shared KPaketAcik As String = ""
        Public Shared KGonderAd As String = ""
        Public Shared KGonderAcik As String = ""
        Public Shared KSorguAd As String = ""
        Public Shared KSorguAcik As String = ""
        Public Shared KUyeKod As String = ""
        Public Shared KKullanici As String = ""
        Public Shared KSifre As String = ""
        Public Shared KKullaniciBazliBaglantiUygula As Int32 = 0
        Public Shared KUyeKodFarkliysa As String = ""
        Public Shared KKullaniciFarkliysa As String = ""
        Public Shared KSifreFarkliysa As String = ""
        Public Shared KKullaniciBazliBaglantiUygulaFarkliysa As Int32 = 0
        Public Shared KEFaturaListelemeYontemi As Int32 = 0
        Public Shared KKullaniciBazliDizinUygula As Int32 = 0
        Public Shared KGidenIndirilenDosya As String = ""
        Public Shared KMuhursuzXML As String = ""
        Public Shared KMuhurluXML As String = ""
        Public Shared KPaketDos As String = ""
        Public Shared KGidenArsivlenenDos As String = ""
        Public Shared KGelenIndirilenDos As String = ""
        Public Shared KGelenPaketDos As String = ""
        Public Shared KGelenOnayBekleyen As String = ""
        Public Shared KGelenKabulEdilenDos As String = ""
        Public Shared KGelenRedDos As String = ""
        Public Shared KGelenArsivlenenDos As String = ""
        Public Shared KGidenEArsivlenen As String = ""
        Public Shared KEFatSirAnaDizin As String = ""
    End Class
    ''' <summary>
    ''' Same per-class storage and date-conversion rules as Stok.
    ''' </summary>
    Public Class EIrsaliye
        Public Shared GDonemBasTar As DateTime = "01.01.1900"
        Public Shared GDonemBitTar As DateTime = "01.01.1900"
        Public Shared GEIrsaliyeUygula As Int32 = 0
        Public Shared GUluslararasiDosyaFormati As Int32 = 0
        Public Shared GSonIslemGorenIrsaliye As String = ""
        Public Shared GMiktarsizGirisKontrolu As Int32 = 0
        Public Shared GFiyatsizGirisKontrolu As Int32 = 0
        Public Shared GTutarsizGirisKontrolu As Int32 = 0
        Public Shared GAlisFisTipi As Int32 = 0
        Public Shared GSatisFisTipi As Int32 = 0
        Public Shared GAlisIadeFisTipi As Int32 = 0
        Public Shared GSatisIadeFisTipi As Int32 = 0
        Public Shared GGidenIndirilen As String = ""
        Public Shared GGidenMuhursuz As String = ""
        Public Shared GGidenMuhurlu As String = ""
        Public Shared GGidenPaket As String = ""
        Public Shared GGidenArsiv As String = ""
        Public Shared GGelenIndirilen As String = ""
        Public Shared GGelenPaket As String = ""
        Public Shared GGelenOnayBekleyen As String = ""
        Public Shared GGelenKabulEdilen As String = ""
        Public Shared GGelenRedEdilen As String = ""
        Public Shared GGelenArsivlenen As String = ""
        Public Shared GSemaDosyasi As String = ""
        Public Shared GPaketDosyaDizini As String = ""
        ''' <summary>
        ''' A String here, unlike EFatura.GEFaturaEntegratorFirma, which is an Int32.
        ''' </summary>
        Public Shared GEntegratorFirma As String = ""
        Public Shared GEntegratorUyeKodu As String = ""
        Public Shared GEntegratorKullaniciAdi As String = ""
        Public Shared GEntegratorSifre As String = ""
        Public Shared GEFaturaEIrsaliyeEntFarkliysa As Int32 = 0
        Public Shared GEArsivUygula As Int32 = 0
        Public Shared GEArsivGiden As String = ""
        Public Shared GEArsivNushaGonderimSekli As Int32 = 0
        Public Shared GEArsivCariKartEPostaTip As Int32 = 0
        Public Shared GEArsivIrsaliyeSema As String = ""
        Public Shared KSenaryoTipi As Int32 = 0
        Public Shared KBelgeDuzenlemeTipi As Int32 = 0
        Public Shared KOlusturmaAdSoyad As String = ""
        Public Shared KOlusturmaAciklama As String = ""
        Public Shared KMuhurlemeAdSoyad As String = ""
        Public Shared KMuhurlemeAciklama As String = ""
        Public Shared KPaketlemeAdSoyad As String = ""
        Public Shared KPaketlemeAciklama As String = ""
        Public Shared KGondermeAdSoyad As String = ""
        Public Shared KGondermeAciklama As String = ""
        Public Shared KSorgulamaAdSoyad As String = ""
        Public Shared KSorgulamaAciklama As String = ""
        Public Shared KBelgeIDNoKontrol As Int32 = 0
        Public Shared KEIrsaliyeBilgileriKontrol As Int32 = 0
        Public Shared KEIrsaliyeYazdirma As Int32 = 0
        Public Shared KEIrsaliyeListelemeYontemi As Int32 = 0
        Public Shared KEIrsUyeKod As String = ""
        Public Shared KEIrsaliyeKullanici As String = ""
        Public Shared KEIrsaliyeSifre As String = ""
        Public Shared KEIrsaliyeKulBazUyg As Int32 = 0
        Public Shared KKullaniciBazliDizinUygula As Int32 = 0
        Public Shared KGidenIndirilenDosyalar As String = ""
        Public Shared KGidenMuhursuzXMLDosyalari As String = ""
        Public Shared KGidenMuhurluXMLDosyalari As String = ""
        Public Shared KGidenPaketDosyalari As String = ""
        Public Shared KGidenArsivlenenDosyalar As String = ""
        Public Shared KGelenIndirilenDosyalar As String = ""
        Public Shared KGelenPaketDosyalar As String = ""
        ''' <summary>
        ''' Differs from "KGelenOnayBekleyenDosyalar" only in letter case. Visual Basic source can
        ''' use either form, but case-sensitive matching by name needs this exact capitalization.
        ''' </summary>
        Public Shared KGeleNonayBekleyenDosyalar As String = ""
        Public Shared KGelenKabulEdilenDosyalar As String = ""
        Public Shared KGelenRedEdilenDosyalar As String = ""
        Public Shared KGelenArsivlenenDosyalar As String = ""
        ''' <summary>
        ''' The lowercase d matters only for case-sensitive name matching. Visual Basic source may
        ''' write KArsivlenenDosyalar.
        ''' </summary>
        Public Shared KArsivlenendosyalar As String = ""
        Public Shared KEIrsaliyeBrowser As Int32 = 0
        Public Shared KEIrsaliyeGoruntuleyiciSec As String = ""
        Public Shared KSirketAnaDizini As String = ""
    End Class

    ''' <summary>
    ''' Holds a single setting. It is read as ParamList.CRM.GDepartmanAktiviteGor and starts at 0
    ''' like the other flags.
    ''' </summary>
    Public Class CRM
        Public Shared GDepartmanAktiviteGor As Int32 = 0
    End Class

End Class
End Namespace
