Imports DevExpress.XtraGrid.Views.Grid
Imports Newtonsoft.Json
Namespace Data.Eta.Models
    ''' <summary>
    ''' Container for the sales order types. It has no members of its own, so code outside refers to
    ''' the nested types as ModelSiparisGrup.SIPFIS, ModelSiparisGrup.SIPHAR and so on. SIPFIS is
    ''' the header and holds its lines in SIPHAREKET. SIPFISTOPLAM and TSIPHARTOPLAM are summary and
    ''' total rows, and SIPFISTIP holds document type settings. TSTKHAROZELLIK rows can hang from
    ''' either a header or a line. Every scalar member starts as "", 0 or 1 January 1900, so
    ''' serializing a new object never writes Nothing for a text field. The lists are the exception.
    ''' </summary>
    Public Class ModelSiparisGrup
        ''' <summary>
        ''' One order line. These are public fields, not properties. Newtonsoft.Json serializes
        ''' public fields by default, but standard .NET data binding, such as a grid column bound by
        ''' name, only sees properties. Keep members as fields or turn them into properties
        ''' consistently, depending on which path needs them. Each date starts from the string
        ''' "01.01.1900", which is converted to Date when the object is built; this needs Option
        ''' Strict Off. Day and month are both 01, so the value is the same whether it is read
        ''' day-first or month-first. Money and quantity members are Decimal, so sums such as 0.1 +
        ''' 0.2 give exactly 0.3 with no binary rounding. No member is computed here: TUTAR,
        ''' KDVTUTAR, NETTUTAR and the discount totals stay whatever the caller stored, even if
        ''' FIYAT or MIKTAR change later.
        ''' </summary>
        Public Class SIPHAR
            ''' <summary>
            ''' TARIH
            ''' </summary>
            Public SIPHARTAR As Date = "01.01.1900"

            ''' <summary>
            ''' REFERANS NO KAYITLARIN FIS HAREKETLERINI BELIRTIR
            ''' </summary>
            Public SIPHARREFNO As Integer = 0

            ''' <summary>
            ''' 0-Alis,1-Satis,2-Iade,3-Sayim,4-Fire
            ''' </summary>
            Public SIPHARTIPI As Integer = 0

            ''' <summary>
            ''' 0- DB ye Stok kartinin Stok hareketlerinden yazilacak 1 - DB ye yazilma
            ''' </summary>
            Public SIPHARGCFLAG As Integer = 0

            ''' <summary>
            ''' Kayit Onceligi Kayit oncelinin yoksa nerden geldigi bilgisini tutar
            ''' Kayit Oncelini tutar Baska dbg den bu hareketlerin ustune bir kayit gelirse tuttugu isaret. Kayıtin oncekiden geldigini gosterir
            ''' </summary>
            Public SIPHARAKFLAG As Integer = 0

            ''' <summary>
            ''' Orjinalinde 0 dan 65535 e kadardur BLIB
            ''' </summary>
            Public SIPHARKAYONC As Integer = 0

            ''' <summary>
            ''' (KAYITONCELIGI) Orjinalinde 0 dan 65535 e kadardur BLIB
            ''' </summary>
            Public SIPHARKAYNAK As Integer = 0

            ''' <summary>
            ''' Cari hesap Kodu kayitin hangi Cari hesapla iliskili oldugunu tutar
            ''' </summary>
            Public SIPHARCARKOD As String = ""

            ''' <summary>
            ''' Kayitla iliskili Evrak no dur
            ''' </summary>
            Public SIPHAREVRAKNO As String = ""

            ''' <summary>
            ''' Sira No kayitin siralama  bilgisidir
            ''' </summary>
            Public SIPHARSIRANO As Integer = 0

            ''' <summary>
            ''' (STKKODTIP) Stok kart kodu,Barkod veya Dizi kodu imleci  0-Stok kodu, 1-Barkod kodu, 2-Dizi Kodu,3-Butce dosyasindan
            ''' </summary>
            Public SIPHARKODTIP As Integer = 0

            ''' <summary>
            ''' (STKKOD) KODTIP kodunun turune gore Stok karttaki temin edilir
            ''' </summary>
            Public SIPHARSTKKOD As String = ""

            ''' <summary>
            ''' Karta eslenmis Stokkart tanimindan gelir  bkz STKCINS Cinsi
            ''' </summary>
            Public SIPHARSTKCINS As String = ""

            ''' <summary>
            ''' Karta eslenmis Stokkart tanimindan gelir bkz STKBRM Esas Birim
            ''' </summary>
            Public SIPHARSTKBRM As String = ""

            ''' <summary>
            ''' Stok Hareketi yapilan depo
            ''' </summary>
            Public SIPHARDEPOKOD As String = ""

            ''' <summary>
            ''' (BARKOD) 13 Karakterdir
            ''' </summary>
            Public SIPHARBARKOD As String = ""

            ''' <summary>
            ''' Karta eslenmis Stokkart tanimindan gelir   bkz STKDESKOD Ozel Dekod
            ''' </summary>
            Public SIPHAROZDESKOD As String = ""

            ''' <summary>
            ''' Lotlu Varyasyonlu existse temin edilir
            ''' </summary>
            Public SIPHARBENZERKOD As String = ""

            ''' <summary>
            ''' Iad/Stok Hareket miktarlari
            ''' </summary>
            Public SIPHARMIKTAR As Decimal = 0

            ''' <summary>
            ''' Iad/Stok Hareket miktarlari
            ''' </summary>
            Public SIPHARMIKTAR2 As Decimal = 0

            ''' <summary>
            ''' Iad/Stok Hareket miktarlari
            ''' </summary>
            Public SIPHARMIKTAR3 As Decimal = 0

            ''' <summary>
            ''' Iad/Stok Hareket miktarlari
            ''' </summary>
            Public SIPHARMIKTAR4 As Decimal = 0

            ''' <summary>
            ''' Iad/Stok Hareket miktarlari
            ''' </summary>
            Public SIPHARMIKTAR5 As Decimal = 0

            ''' <summary>
            ''' Fiyatlandirma amaciyla kullanilir 0-Beyan Fiyatindan
            ''' </summary>
            Public SIPHARFIYTIP As String = ""

            ''' <summary>
            ''' Birim fiyat
            ''' </summary>
            Public SIPHARFIYAT As Decimal = 0

            ''' <summary>
            ''' Hareket tutari
            ''' </summary>
            Public SIPHARTUTAR As Decimal = 0

            ''' <summary>
            ''' Hareket Dovizi kodu
            ''' </summary>
            Public SIPHARDOVKOD As String = ""

            ''' <summary>
            ''' Dovizin tur bilgisi
            ''' </summary>
            Public SIPHARDOVTUR As String = ""

            ''' <summary>
            ''' Hareketin dovizli tutari
            ''' </summary>
            Public SIPHARDOVTUTAR As Decimal = 0

            ''' <summary>
            ''' Diger ozel kodlarin veritabaninda turu ile temin edilmesi (STKOZL1 - 9)
            ''' </summary>
            Public SIPHAROZKOD As String = ""

            ''' <summary>
            ''' Aciklama
            ''' </summary>
            Public SIPHARACIKLAMA As String = ""

            ''' <summary>
            ''' Sartsiz deger koydurabilir Kdv yuzdesi
            ''' </summary>
            Public SIPHARKDVYUZ As Decimal = 0

            ''' <summary>
            ''' Baska stkkart degisse bile degismez Isk. orani
            ''' </summary>
            Public SIPHARISKYUZ1 As Decimal = 0

            ''' <summary>
            ''' Baska stkkart degisse bile degismez Isk. orani
            ''' </summary>
            Public SIPHARISKYUZ2 As Decimal = 0

            ''' <summary>
            ''' Baska stkkart degisse bile degismez Isk. orani
            ''' </summary>
            Public SIPHARISKYUZ3 As Decimal = 0

            ''' <summary>
            ''' Baska stkkart degisse bile degismez Isk. orani
            ''' </summary>
            Public SIPHARISKYUZ4 As Decimal = 0

            ''' <summary>
            ''' Baska stkkart degisse bile degismez Isk. orani
            ''' </summary>
            Public SIPHARISKYUZ5 As Decimal = 0

            ''' <summary>
            ''' Isk. toplami
            ''' </summary>
            Public SIPHARISKYTUT1 As Decimal = 0

            ''' <summary>
            ''' Isk. toplami
            ''' </summary>
            Public SIPHARISKYTUT2 As Decimal = 0

            ''' <summary>
            ''' Isk. toplami
            ''' </summary>
            Public SIPHARISKYTUT3 As Decimal = 0

            ''' <summary>
            ''' Isk. toplami
            ''' </summary>
            Public SIPHARISKYTUT4 As Decimal = 0

            ''' <summary>
            ''' Isk. toplami
            ''' </summary>
            Public SIPHARISKYTUT5 As Decimal = 0

            ''' <summary>
            ''' Isk. geneltoplam
            ''' </summary>
            Public SIPHARISKGTUT1 As Decimal = 0

            ''' <summary>
            ''' Isk. geneltoplam
            ''' </summary>
            Public SIPHARISKGTUT2 As Decimal = 0

            ''' <summary>
            ''' Isk. geneltoplam
            ''' </summary>
            Public SIPHARISKGTUT3 As Decimal = 0

            ''' <summary>
            ''' Isk. geneltoplam
            ''' </summary>
            Public SIPHARISKGTUT4 As Decimal = 0

            ''' <summary>
            ''' Isk. geneltoplam
            ''' </summary>
            Public SIPHARISKGTUT5 As Decimal = 0

            ''' <summary>
            ''' Genel Toplam Tutarindan dusecek baska indirimler
            ''' </summary>
            Public SIPHARDIGERIND As Decimal = 0

            ''' <summary>
            ''' Dusultukten sonraki net tutar
            ''' </summary>
            Public SIPHARTOPLAMIND As Decimal = 0

            ''' <summary>
            ''' Hareketin KDV matrahi
            ''' </summary>
            Public SIPHARKDVMATRAH As Decimal = 0

            ''' <summary>
            ''' Hareketin KDV tutari
            ''' </summary>
            Public SIPHARKDVTUTAR As Decimal = 0

            ''' <summary>
            ''' Fis altinda gorulen oran ve indirimlerden sonra kalan Net satir toplamidir
            ''' </summary>
            Public SIPHARTOPLAMTUT As Decimal = 0

            ''' <summary>
            ''' Stok kartinin vade suresi
            ''' </summary>
            Public SIPHARVADETAR As Date = "01.01.1900"

            ''' <summary>
            ''' Aciklama1
            ''' </summary>
            Public SIPHARACIKLAMA1 As String = ""

            ''' <summary>
            ''' Aciklama2
            ''' </summary>
            Public SIPHARACIKLAMA2 As String = ""

            ''' <summary>
            ''' Aciklama3
            ''' </summary>
            Public SIPHARACIKLAMA3 As String = ""

            ''' <summary>
            ''' (ETRANOT) Kargo Numarasi
            ''' </summary>
            Public SIPHARPARTINO As String = ""

            ''' <summary>
            ''' Masraf merkezi  Ödeme sekli
            ''' </summary>
            Public SIPHARMASMER As String = ""

            ''' <summary>
            ''' Seri No 1
            ''' </summary>
            Public SIPHARSERINO1 As String = ""

            ''' <summary>
            ''' Seri No 2
            ''' </summary>
            Public SIPHARSERINO2 As String = ""

            ''' <summary>
            ''' Rezerve
            ''' </summary>
            Public SIPHARRB1 As Integer = 0

            ''' <summary>
            ''' Rezerve
            ''' </summary>
            Public SIPHARRB2 As Integer = 0

            ''' <summary>
            ''' Rezerve
            ''' </summary>
            Public SIPHARRB3 As Integer = 0

            ''' <summary>
            ''' Rezerve
            ''' </summary>
            Public SIPHARRB4 As Integer = 0

            ''' <summary>
            ''' Rezerve
            ''' </summary>
            Public SIPHARRB5 As Integer = 0

            ''' <summary>
            ''' (SLSMNKOD) Satici Kodu
            ''' </summary>
            Public SIPHARSATKOD As String = ""

            ''' <summary>
            ''' Bu kayitla ilişkili ödeme bilgisi
            ''' </summary>
            Public SIPHARODEMEKOD As String = ""

            ''' <summary>
            ''' Toplam masraf
            ''' </summary>
            Public SIPHARTOPLAMMAS As Decimal = 0

            ''' <summary>
            ''' Net satir tutari
            ''' </summary>
            Public SIPHARNETTUTAR As Decimal = 0

            ''' <summary>
            ''' Bu kaydin net fiyati
            ''' </summary>
            Public SIPHARNETFIYAT As Decimal = 0

            ''' <summary>
            ''' Istem / Termin tarihi bilgisi
            ''' </summary>
            Public SIPHARTERMINTAR As Date = "01.01.1900"

            ''' <summary>
            ''' Bu kayitla ilişkili miktar rezerve edilmis midir
            ''' 0: Rezerve Edilmış
            ''' 1: Karşılanmış
            ''' 2: Kısmi Rezerve Edilmış
            ''' 3: Kapatılmış
            ''' 4: Kapatılmış Tesediye Edilmiş
            ''' </summary>
            Public SIPHARREZERVFLAG As Integer = 0

            ''' <summary>
            ''' Bu kayitla ilişkili miktar belli bir siparişe karşılamış mıdır
            ''' </summary>
            Public SIPHARKARSILAFLAG As Integer = 0

            ''' <summary>
            ''' Takip Numarasi
            ''' </summary>
            Public SIPHARTAKIPNO As String = ""

            ''' <summary>
            ''' Integer flag that starts at 0. No range is checked in this class, so any Integer is
            ''' accepted, and an unset flag cannot be told apart from one explicitly set to 0.
            ''' </summary>
            Public SIPHARTESFLAG As Integer = 0

            ''' <summary>
            ''' Teslim Son Tarih Bilgisi
            ''' </summary>
            Public SIPHARTESSONTAR As Date = "01.01.1900"

            ''' <summary>
            ''' Bu kayitla ilişkili miktar kısmı teslim edilmistir
            ''' </summary>
            Public SIPHARTESMIKTAR As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili miktar kısmı teslim edilmistir
            ''' </summary>
            Public SIPHARTESMIKTAR2 As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili miktar kısmı teslim edilmistir
            ''' </summary>
            Public SIPHARTESMIKTAR3 As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili miktar kısmı teslim edilmistir
            ''' </summary>
            Public SIPHARTESMIKTAR4 As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili miktar kısmı teslim edilmistir
            ''' </summary>
            Public SIPHARTESMIKTAR5 As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili tesliminin kalan parçası miktarı
            ''' </summary>
            Public SIPHARKALMIKTAR As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili tesliminin kalan parçası miktarı
            ''' </summary>
            Public SIPHARKALMIKTAR2 As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili tesliminin kalan parçası miktarı
            ''' </summary>
            Public SIPHARKALMIKTAR3 As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili tesliminin kalan parçası miktarı
            ''' </summary>
            Public SIPHARKALMIKTAR4 As Decimal = 0

            ''' <summary>
            ''' Bu kayitla ilişkili tesliminin kalan parçası miktarı
            ''' </summary>
            Public SIPHARKALMIKTAR5 As Decimal = 0

            ''' <summary>
            ''' 2008
            ''' </summary>
            Public SIPHAROTVMATRAH As Decimal = 0

            ''' <summary>
            ''' Otv Orani
            ''' </summary>
            Public SIPHAROTVORAN As Decimal = 0

            ''' <summary>
            ''' Otv Fiyati
            ''' </summary>
            Public SIPHAROTVFIYAT As Decimal = 0

            ''' <summary>
            ''' 2008
            ''' </summary>
            Public SIPHARTOPOTV As Decimal = 0

            ''' <summary>
            ''' 2008
            ''' </summary>
            Public SIPHAROTVTUTAR As Decimal = 0

            ''' <summary>
            ''' 2010
            ''' Dovizin Fiyati
            ''' </summary>
            Public SIPHARDOVFIYAT As Decimal = 0

            ''' <summary>
            ''' 2009 Urun Ebati En (Genislik)
            ''' </summary>
            Public SIPHAREBTEN As Decimal = 0

            ''' <summary>
            ''' 2009 Urun Ebati Boy
            ''' </summary>
            Public SIPHAREBTBOY As Decimal = 0

            ''' <summary>
            ''' 2009 Urun Ebati Yukseklik
            ''' </summary>
            Public SIPHAREBTYUK As Decimal = 0

            ''' <summary>
            ''' 2009 Urun Ebati Hacim
            ''' </summary>
            Public SIPHAREBTHCM As Decimal = 0

            ''' <summary>
            ''' 2009 Urun Ebati Agirlik
            ''' </summary>
            Public SIPHAREBTAGR As Decimal = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKCHAR1 As String = ""

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKCHAR2 As String = ""

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKINT1 As Integer = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKINT2 As Integer = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKDATE1 As Date = "01.01.1900"

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKDATE2 As Date = "01.01.1900"

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKTUT1 As Decimal = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKTUT2 As Decimal = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKMIK1 As Decimal = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKMIK2 As Decimal = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKDOVTUT1 As Decimal = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKDOVTUT2 As Decimal = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKORAN1 As Decimal = 0

            ''' <summary>
            ''' 2012
            ''' </summary>
            Public SIPHAREKORAN2 As Decimal = 0

            ''' <summary>
            ''' 2014 DOVIZ.DOVKUR ilişkisini sağlayan diş tablo
            ''' </summary>
            Public SIPHARDOVKUR As Decimal = 0

            ''' <summary>
            ''' Line-level flag that starts at 0. The header (SIPFISEFATFLAG) and both summary
            ''' classes (SPTEFATFLAG, SHTEFATFLAG) carry their own members with the same suffix.
            ''' Nothing here keeps them equal, so whoever changes one must set the others.
            ''' </summary>
            Public SIPHAREFATFLAG As Integer = 0

            ''' <summary>
            ''' Ötv Vergi Kodu
            ''' </summary>
            Public SIPHAROTVVERKOD As String = ""

            ''' <summary>
            ''' Ekstra Vergi Kodu
            ''' </summary>
            Public SIPHAREKVERGI As String = ""

            ''' <summary>
            ''' Iskonto, Otv tanımlama tablosu
            ''' 0->Isk/Sk tan.tab. 1->TSKTANTAB tablosu
            ''' </summary>
            Public SIPHARDISTIP As Integer = 0

            ''' <summary>
            ''' Canli referanstir ilgili tabloya gidilir "Iskonto , Otv Tanimlarindan" a gidilir
            ''' </summary>
            Public SIPHARDISKOD As String = ""

            ''' <summary>
            ''' Ambalaj Bilgileri
            ''' </summary>
            Public SIPHARAMBALAJ As String = ""

            ''' <summary>
            ''' Marka Bilgileri
            ''' </summary>
            Public SIPHARMARKA As String = ""

            ''' <summary>
            ''' Ambalaj Miktari
            ''' </summary>
            Public SIPHARAMBALAJMIK As Decimal = 0

            ''' <summary>
            ''' Numune Onay
            ''' </summary>
            Public SIPHARNUMUNEONAY As Decimal = 0

            ''' <summary>
            ''' Stok karta ilaveten tanımlanan seçme özellikler kayıtları
            ''' </summary>
            Public SIPHAROZELLIK As List(Of TSTKHAROZELLIK)
        End Class

        ''' <summary>
        ''' Summary row of an order document, held as public fields. It mirrors TSIPHARTOPLAM member
        ''' for member under the SPT prefix instead of SHT. No conversion between the two exists in
        ''' these classes, so a mapping must copy each member by name. SPTTAR has no initializer and
        ''' therefore starts at 1 January 0001. Every other date in these classes starts at 1
        ''' January 1900, so a check for the 1900 date does not catch an unset SPTTAR.
        ''' </summary>
        Public Class SIPFISTOPLAM
            ''' <summary>
            ''' Tarih Bilgisini Tutar
            ''' </summary>
            Public SPTTAR As Date

            ''' <summary>
            ''' Kayitlarin birbirine iliskisi icin fis hareketlerini referans eder
            ''' </summary>
            Public SPTREFNO As Integer = 0

            ''' <summary>
            ''' Tipi Bilgisidir
            ''' </summary>
            Public SPTTIPI As Integer = 0

            ''' <summary>
            ''' 0 - Stok/Cari DB. ye gondermemis kayit
            ''' 1 - Stok/Cari DB. ye gondermis kayit
            ''' </summary>
            Public SPTGCFLAG As Integer = 0

            ''' <summary>
            ''' Kayıt Kaynağı / Kayıt Onceligi
            ''' Orjinalinde 0 dan 65535 e kadardur BLIB
            ''' </summary>
            Public SPTKAYONC As Integer = 0

            ''' <summary>
            ''' Kayit Onceligi Kayit oncelinin yoksa nerden geldigi bilgisini tutar
            ''' Kayit Oncelini tutar Baska dbg den bu hareketlerin ustune bir kayit gelirse tuttugu isaret. Kayitin oncekiden geldigini gosterir
            ''' </summary>
            Public SPTAKFLAG As Integer = 0

            ''' <summary>
            ''' Kayıt Kaynağı / Kayıt Onceligi
            ''' Orjinalinde 0 dan 65535 e kadardur BLIB
            ''' </summary>
            Public SPTKAYNAK As Integer = 0

            ''' <summary>
            ''' IADE / KDV Hesaplama Hareket turu Bilgisini temin eden flag
            ''' 0-Hesapla, 1-Girilenden toplama ekle,0-Aynen Kalsin (Fiş Üsütünde); 1-Gelenlerden çıkart,2-Giden(Fiş Üsütünde)
            ''' </summary>
            Public SPTIADEFLAG As Integer = 0

            ''' <summary>
            ''' Kdv dahil hareket edilsin mi Bilgisini temin eden flag 0-Kdv dahil, 1-Kdv haric
            ''' </summary>
            Public SPTKDVDAHILFLAG As Integer = 0

            ''' <summary>
            ''' Cari hesap Kodu Kayitin hangi Cari hesapla iliskilinin oldugunu tutar
            ''' </summary>
            Public SPTCARKOD As String = ""

            ''' <summary>
            ''' Kayitla iliskili olan Evrak no Bilgisini temin eder
            ''' </summary>
            Public SPTEVRAKNO1 As String = ""

            ''' <summary>
            ''' Kayitla iliskili olan Evrak no Bilgisini temin eder
            ''' </summary>
            Public SPTEVRAKNO2 As String = ""

            ''' <summary>
            ''' Kayitla iliskili olan Evrak no Bilgisini temin eder
            ''' </summary>
            Public SPTEVRAKNO3 As String = ""

            ''' <summary>
            ''' Tutar Hesaplamalarinda kullanilir Toplam tutar Bilgisidir
            ''' </summary>
            Public SPTKONU As Integer = 0

            ''' <summary>
            ''' Kısa Bir Aciklama Bilgisini temin eden alan
            ''' </summary>
            Public SPTBASLIK As String = ""

            ''' <summary>
            ''' Toplam Miktar
            ''' </summary>
            Public SPTTUTAR As Decimal = 0

            ''' <summary>
            ''' Iskontolarin Oncelik Bilgisini temin eder
            ''' </summary>
            Public SPTONCELIK As Integer = 0

            ''' <summary>
            ''' Oran Bilgisinin hesaplama sirasini temin eder
            ''' </summary>
            Public SPTFORMUL As String = ""

            ''' <summary>
            ''' Ara toplam Bilgisidir
            ''' </summary>
            Public SPTMATRAH As Decimal = 0

            ''' <summary>
            ''' Oransal ekleme isk net ara tutar-sabit ekleme isk Bilgisini temin eden sample
            ''' </summary>
            Public SPTORAN As Decimal = 0

            ''' <summary>
            ''' KDV Orani Bilgisini temin eden alan
            ''' </summary>
            Public SPTKDVORAN As Decimal = 0

            ''' <summary>
            ''' Currency code that starts as "", so readers get an empty string rather than Nothing
            ''' when no code was given. It is stored separately from SPTDOVTUR and SPTDOVTUTAR, and
            ''' nothing here checks that a foreign amount comes with a code.
            ''' </summary>
            Public SPTDOVKOD As String = ""

            ''' <summary>
            ''' Dovizin Turu Bilgisinin temin edildigi alan
            ''' </summary>
            Public SPTDOVTUR As String = ""

            ''' <summary>
            ''' Dovizli toplam bilgisi
            ''' </summary>
            Public SPTDOVTUTAR As Decimal = 0

            ''' <summary>
            ''' Tarih Bilgisini Tutar
            ''' </summary>
            Public SPTVADETAR As Date = "01.01.1900"

            ''' <summary>
            ''' Integer slot that starts at 0. It has the same suffix as SHTTAMSAYI1 in
            ''' TSIPHARTOPLAM, and neither class ties the value to a range.
            ''' </summary>
            Public SPTTAMSAYI1 As Integer = 0

            ''' <summary>
            ''' Tamamlanmis Teslimat Sayisi Bilgisini Tutar
            ''' </summary>
            Public SPTTAMSAYI2 As Integer = 0

            ''' <summary>
            ''' Tamamlanmis Teslimat Say Bilgisini temin edilir
            ''' </summary>
            Public SPTTAMSAYI3 As Integer = 0

            ''' <summary>
            ''' Free text that starts as "". Nothing in this class parses or validates it, so
            ''' whatever is stored is passed on unchanged.
            ''' </summary>
            Public SPTKOSUL As String = ""

            ''' <summary>
            ''' Aciklama Bilgisinin temin edildigi alan
            ''' </summary>
            Public SPTACIKLAMA1 As String = ""

            ''' <summary>
            ''' Say Bilgisinde Tutulur
            ''' </summary>
            Public SPTSAYI1 As Decimal = 0

            ''' <summary>
            ''' Vade Say Bilgisinin temin edildigi alan
            ''' </summary>
            Public SPTVADESAYI As Integer = 0

            ''' <summary>
            ''' skb istem satirlarindan gelir
            ''' </summary>
            Public SPTKARTKOD As String = ""

            ''' <summary>
            ''' Flag that starts at 0. It is held independently of SIPFISEFATFLAG on the header and
            ''' SIPHAREFATFLAG on each line; the three are not linked here.
            ''' </summary>
            Public SPTEFATFLAG As Integer = 0
        End Class



        ''' <summary>
        ''' Settings for one order document type, held as public fields. Nothing in this class
        ''' enforces that SIPFTMODUL, SIPFTNO or SIPFTKOD is unique, so two settings rows for the
        ''' same type can coexist in a list. Every flag and number starts at 0, so a freshly built
        ''' object cannot be told apart from one whose values were all set to 0.
        ''' </summary>
        Public Class SIPFISTIP
            ''' <summary>
            ''' TBLENUM.MODUL(EVRAKTIP) Bilgisinin temin edildigi alan
            ''' Satış 10, Paket Kupon 129, Yurtdışı Müsteri Siparisi 129, Demirbaş Faturası 220
            ''' </summary>
            Public SIPFTMODUL As Integer = 0

            ''' <summary>
            ''' Numarator Tanimlama tablosundaki Fis kodunu tutmaktadır Örneğin Sipariş Fişleri için 202
            ''' </summary>
            Public SIPFTNO As Integer = 0

            ''' <summary>
            ''' Kod Bilgisinin temin edildigi sample Canli referanstir ilgili tabloya gidilir "Nesneler Tablosu" a gidilir
            ''' </summary>
            Public SIPFTKOD As String = ""

            ''' <summary>
            ''' Aciklama alani
            ''' </summary>
            Public SIPFTACIKLAMA As String = ""

            ''' <summary>
            ''' Onay bilgisinin temin edildigi flag
            ''' </summary>
            Public SIPFTONAY As Integer = 0

            ''' <summary>
            ''' Hangi numarator serisinden alinir tasiyor 0-1 1-2 2-3
            ''' </summary>
            Public SIPFTEVRAKNO As Integer = 0

            ''' <summary>
            ''' EVRAK DIZI DOSYA BILGISI Bilgisinin temin edildigi alan
            ''' Canli referanstır ilgili tabloya gidilir "Numarator Tanimlama Tablosuna" gidilir
            ''' </summary>
            Public SIPFTDIZDOS As String = ""

            ''' <summary>
            ''' Numbering reference that starts at 0. It stands next to SIPFTFATFTNO, and this class
            ''' does not require either to be non-zero.
            ''' </summary>
            Public SIPFTIRSFTNO As Integer = 0

            ''' <summary>
            ''' İRSALİYETLİ FATURA FİŞ NO Bilgisinin temin edildigi alan
            ''' Canli referanstır ilgili tabloya gidilir "Numarator Tanimlama Tablosuna" gidilir
            ''' </summary>
            Public SIPFTFATFTNO As Integer = 0

            ''' <summary>
            ''' KDV DAHIL Bilgisinin temin edildigi flag
            ''' </summary>
            Public SIPFTKDVDAHIL As Integer = 0

            ''' <summary>
            ''' MAX SATIR SAYISI Bilgisinin temin edildigi alan
            ''' </summary>
            Public SIPFTMAXSATIR As Integer = 0

            ''' <summary>
            ''' OTV KULLANILSIN
            ''' </summary>
            Public SIPFTOTVFLAG As Integer = 0

            ''' <summary>
            ''' BLOKAJ
            ''' </summary>
            Public SIPFTKDVOTVBLOKAJ As Integer = 0

            ''' <summary>
            ''' REZERV AYIR
            ''' </summary>
            Public SIPFTREZERVAYIR As Integer = 0

            ''' <summary>
            ''' Integer flag that starts at 0. No value range is enforced here.
            ''' </summary>
            Public SIPFTTESLIMKARSILA As Integer = 0

            ''' <summary>
            ''' Integer flag that starts at 0. No value range is enforced here, and it is not tied
            ''' to SIPFISKESINFLAG on the header.
            ''' </summary>
            Public SIPFTKESINSIP As Integer = 0

            ''' <summary>
            ''' Integer flag that starts at 0. It is held independently of SIPFISKAPALIFLAG on the
            ''' header; setting one does not change the other.
            ''' </summary>
            Public SIPFTKAPALISIP As Integer = 0

            ''' <summary>
            ''' Canli referanstır ilgili tabloya gidilir "Numarator Tanimlama Tablosuna" gidilir
            ''' </summary>
            Public SIPFTEEVRAKNO As Integer = 0
        End Class

        ''' <summary>
        ''' Order header, held as public fields. SIPHAREKET (the lines) and SIPHAROZELLIK (header
        ''' attributes) have no initializer and stay Nothing until a list is assigned. Calling Add
        ''' or looping over them on a new object therefore throws NullReferenceException unless the
        ''' caller first creates the list. The totals (MALTOP, KDVMATRAHI, KDVTUTARI, GENTOPLAM and
        ''' the rest) are plain stored values. Nothing here recomputes them from the lines, so they
        ''' keep their old values when SIPHAREKET changes. Delivery and invoice address blocks are
        ''' separate sets of members, and filling one does not fill the other.
        ''' </summary>
        Public Class SIPFIS

            ''' <summary>
            ''' Tarih Bilgisini Tutar Kapatılış Tarihi olarak bilinir
            ''' </summary>
            Public SIPFISTAR As Date = "01.01.1900"

            ''' <summary>
            ''' Kayitlarin birbirine iliskisi icin fis hareketlerini referans eder
            ''' </summary>
            Public SIPFISREFNO As Integer = 0

            ''' <summary>
            ''' Tipi Bilgisidir
            ''' </summary>
            Public SIPFISTIPI As Integer = 0

            ''' <summary>
            ''' 0 - Stok/Cari DB. ye gondermemis kayit
            ''' 1 - Stok/Cari DB. ye gondermis kayit
            ''' </summary>
            Public SIPFISGCFLAG As Integer = 0

            ''' <summary>
            ''' akflagi
            ''' </summary>
            Public SIPFISAKFLAG As Integer = 0

            ''' <summary>
            ''' KAYIT ONCELIGI BİLGİSİDİR. YANİ KAYIT NERDEN GELDİĞİNİ TUTAR
            ''' </summary>
            Public SIPFISKAYONC As Integer = 0

            ''' <summary>
            ''' KAYIT Kaynağı Bilgisinidir Orjinalinde 0 dan 65535 e kadardur BLIB
            ''' </summary>
            Public SIPFISKAYNAK As Integer = 0

            ''' <summary>
            ''' İRSALİYELENDİ Mİ Bilgisinin temin edildigi flag
            ''' 0 : İrsaliyelendirilmiş, İrsaliyelendir
            ''' 1 : İrsaliyelendirilmiş,İrsaliyelendir Ekranını Açar
            ''' </summary>
            Public SIPFISIRSREFNO As Integer = 0

            ''' <summary>
            ''' İrsaliyelerin REFNO ilişkisinden süzülecek, banda karşılık gelen, irsaliye tarihidir.
            ''' </summary>
            Public SIPFISIRSTAR As Date = "01.01.1900"

            ''' <summary>
            ''' Bu bantla ilişkili irsaliyenin fiyat bilgisi sekmesinden alınan bir flag
            ''' 0 İade İrsaliyesi 1 Alış Fişi İrsaliyesi 2 ...
            ''' </summary>
            Public SIPFISIRSFLAG As Integer = 0

            ''' <summary>
            ''' FATURALANDIRMA referans numarasini ifade eder
            ''' </summary>
            Public SIPFISFATREFNO As Integer = 0

            ''' <summary>
            ''' Invoice date that starts at 1 January 1900 like the other header dates. To detect an
            ''' unset value, compare against that date, not against Date.MinValue. It is stored
            ''' apart from SIPFISFATREFNO and SIPFISFATFLAG, and nothing here keeps the three
            ''' consistent.
            ''' </summary>
            Public SIPFISFATTAR As Date = "01.01.1900"

            ''' <summary>
            ''' FATURANIN FATURALANMA FLAG
            ''' </summary>
            Public SIPFISFATFLAG As Integer = 0

            ''' <summary>
            ''' Rezerv Kontrolu Yapıldı mı Bilgisi
            ''' 0 – REZERVASYON KONTROLÜ YOK, 1 – REZERVASYON KONTROLÜ VAR
            ''' </summary>
            Public SIPFISREZERVFLAG As Integer = 0

            ''' <summary>
            ''' KARŞILANMIŞ BİLGİSİ NIN HANGİ DURUMDA BULUNDUĞU BİLGİSİ İÇİNDİR
            ''' </summary>
            Public SIPFISKARSILAFLAG As Integer = 0

            ''' <summary>
            ''' KESİN SIPARIS BİLGİSİ İÇİNDİR
            ''' </summary>
            Public SIPFISKESINFLAG As Integer = 0

            ''' <summary>
            ''' SABİT ŞU DEĞERDE OLUR SABİT BİLGİSİDİR
            ''' 0 - oransal 1 - sabit
            ''' </summary>
            Public SIPFISBASFLAG As Integer = 0

            ''' <summary>
            ''' Kdv Dahil mi - Dahil değil mi Bilgisidir
            ''' 0:Dahil, 1:Değil
            ''' </summary>
            Public SIPFISKDVDAHILFLAG As Integer = 0

            ''' <summary>
            ''' Termine alınmış related ile kontrol edilir Tarih Bilgisi
            ''' </summary>
            Public SIPFISTERMINTAR As Date = "01.01.1900"

            ''' <summary>
            ''' T.Saat 
            ''' </summary>
            Public SIPFISTERMINSAAT As String = ""

            ''' <summary>
            ''' Geçerlilik tarihi kullanılmıyor Tarih Bilgisi
            ''' </summary>
            Public SIPFISGECERTAR As Date = "01.01.1900"

            ''' <summary>
            ''' Geçerlilik Saat
            ''' </summary>
            Public SIPFISGECERSAAT As String = ""

            ''' <summary>
            ''' KESİN Sİ. TARİHİ
            ''' Tarih Bilgisi
            ''' </summary>
            Public SIPFISKESINTAR As Date = "01.01.1900"

            ''' <summary>
            ''' KESIN SAAT Bilgisini temin eden alan
            ''' </summary>
            Public SIPFISKESINSAAT As String = ""

            ''' <summary>
            ''' Tarih Bilgisi
            ''' </summary>
            Public SIPFISTESLIMTAR As Date = "01.01.1900"

            ''' <summary>
            ''' varsayılan güncelle butonu ile fişin değiştirilmiş olduğunu belirlemek için
            ''' </summary>
            Public SIPFISTESLIMFLAG As Integer = 0

            ''' <summary>
            ''' SON GEÇERLİLİK TARİHİ OLACAK Tarih Bilgisi
            ''' </summary>
            Public SIPFISVADETAR As Date = "01.01.1900"

            ''' <summary>
            ''' KULLANILABILECEK DEPOLARI TUTAR
            ''' </summary>
            Public SIPFISANADEPO As String = ""

            ''' <summary>
            ''' Fişlerde Servis Bekliyorlar ekranı için bazı bilgilerin fiş bazında tutulması gerekmektedir.
            ''' </summary>
            Public SIPFISPARTIKOD As String = ""

            ''' <summary>
            ''' Özellik Alanına Ödemeden yapılan basım işlemleri için Taksit Planı Oluştur - Onayla dediğimizde özelliği Ödeme olarak taksitler oluşturur. Diğer faturalar cirodan oluştuğu için özelliği Ciro'dur.
            ''' </summary>
            Public SIPFISODEMEKOD As String = ""

            ''' <summary>
            ''' Fişlerde Servis Bekliyorlar ekranı için bazı bilgilerin fiş bazında tutulması gerekmektedir.
            ''' </summary>
            Public SIPFISSATKOD As String = ""

            ''' <summary>
            ''' Ek Ücret olacak masraf merkezi kodu sample
            ''' </summary>
            Public SIPFISMASMER As String = ""

            ''' <summary>
            ''' Hareketin Müşteri Kodu
            ''' </summary>
            Public SIPFISCARKOD As String = ""

            ''' <summary>
            ''' Hareketin Müşteri Ünvanı
            ''' </summary>
            Public SIPFISCARUNVAN As String = ""

            ''' <summary>
            ''' Kayitla iliskili olan Evrak no
            ''' </summary>
            Public SIPFISEVRAKNO1 As String = ""

            ''' <summary>
            ''' Kayitla iliskili olan Evrak no
            ''' </summary>
            Public SIPFISEVRAKNO2 As String = ""

            ''' <summary>
            ''' Kayitla iliskili olan Evrak no
            ''' </summary>
            Public SIPFISEVRAKNO3 As String = ""

            ''' <summary>
            ''' Geçmişe dönük raporlamalarda ihtiyaç duyulacağı düşünülerek tutulmuş bir alan.
            ''' </summary>
            Public SIPFISOZKOD1 As String = ""

            ''' <summary>
            ''' Geçmişe dönük raporlamalarda ihtiyaç duyulacağı düşünülerek tutulmuş bir alan.
            ''' </summary>
            Public SIPFISOZKOD2 As String = ""

            ''' <summary>
            ''' Geçmişe dönük raporlamalarda ihtiyaç duyulacağı düşünülerek tutulmuş bir alan.
            ''' </summary>
            Public SIPFISOZKOD3 As String = ""

            ''' <summary>
            ''' Hareket Hakkında herhangi birey ile ilgili açıklama
            ''' </summary>
            Public SIPFISACIKLAMA1 As String = ""

            ''' <summary>
            ''' Hareketin notu
            ''' </summary>
            Public SIPFISACIKLAMA2 As String = ""

            ''' <summary>
            ''' Hareketin notu
            ''' </summary>
            Public SIPFISACIKLAMA3 As String = ""

            ''' <summary>
            ''' HAZIRLAMA KULLANICI KOD ' Ön Muhasebede kullanılmaktadır Kullanıcı kodu
            ''' </summary>
            Public SIPFISHAZKOD As String = ""

            ''' <summary>
            ''' ÖN MUHASEBEDE Tarih Bilgisi
            ''' </summary>
            Public SIPFISHAZTAR As Date = "01.01.1900"

            ''' <summary>
            ''' ÖN MUHASEBEDE ACIKLAMA Aciklama Bilgisinin temin edildigi alan
            ''' </summary>
            Public SIPFISHAZNOT As String = ""

            ''' <summary>
            ''' KONTROL EDEN KULLANICI KODU Kullanıcı kodu Bilgisi
            ''' </summary>
            Public SIPFISKONTKOD As String = ""

            ''' <summary>
            ''' Kontrol Tarihi Tarih Bilgisi
            ''' </summary>
            Public SIPFISKONTTAR As Date = "01.01.1900"

            ''' <summary>
            ''' Kontrol Aciklama Aciklama Bilgisinin temin edildigi alan
            ''' </summary>
            Public SIPFISKONTNOT As String = ""

            ''' <summary>
            ''' ONAYLAYAN KULLANICI KODU Kullanıcı kodu Bilgisi
            ''' </summary>
            Public SIPFISONAYKOD As String = ""

            ''' <summary>
            ''' Onaylama Tarihi Tarih Bilgisi
            ''' </summary>
            Public SIPFISONAYTAR As Date = "01.01.1900"

            ''' <summary>
            ''' Onay Aciklama Aciklama Bilgisinin temin edildigi alan
            ''' </summary>
            Public SIPFISONAYNOT As String = ""

            ''' <summary>
            ''' KDV ORANI default gelir
            ''' </summary>
            Public SIPFISKDVORANI As Decimal = 0

            ''' <summary>
            ''' KDV VADE Tarih Bilgisi
            ''' </summary>
            Public SIPFISKDVVADETAR As Date = "01.01.1900"

            ''' <summary>
            ''' Malzeme Toplamindan gelir net ara tutar
            ''' </summary>
            Public SIPFISMALTOP As Decimal = 0

            ''' <summary>
            ''' Kalemin ciro etkileyen kısmının kalem itişkinisinden süzülen kısmının toplamıdır.
            ''' </summary>
            Public SIPFISKALINDYTOP As Decimal = 0

            ''' <summary>
            ''' Indirimlere Tabi Malzeminin teslimden kalan miktar toplamıdır.
            ''' </summary>
            Public SIPFISKALINDTTOP As Decimal = 0

            ''' <summary>
            ''' Kalan Kısmın kalemdeki indirim tutarı toplam indirim tutarıdır.
            ''' </summary>
            Public SIPFISSATINDTOP As Decimal = 0

            ''' <summary>
            ''' Genel indirim Toplamı olduğu için kalemdeki indirim tutarını yazması gerekiyor kısmı teslime bakmasına örneğin öne tesli alındıktan sonra bir satır sipariş siler bu tabloda negatife düşmemesi için
            ''' </summary>
            Public SIPFISGENINDTOP As Decimal = 0

            ''' <summary>
            ''' Malzeme Toplamindan gelir toplam masraf
            ''' </summary>
            Public SIPFISSATMASTOP As Decimal = 0

            ''' <summary>
            ''' toplam masraf
            ''' </summary>
            Public SIPFISGENMASTOP As Decimal = 0

            ''' <summary>
            ''' Brut Toplam
            ''' </summary>
            Public SIPFISBRUTTOPLAM As Decimal = 0

            ''' <summary>
            ''' TOPLAM KDV MATRAHI Miktar Bilgisi
            ''' </summary>
            Public SIPFISKDVMATRAHI As Decimal = 0

            ''' <summary>
            ''' TOPLAM KDV TUTARI Miktar Bilgisi
            ''' </summary>
            Public SIPFISKDVTUTARI As Decimal = 0

            ''' <summary>
            ''' Fis genel indirimleri uygulanmadan önceki ara toplam 
            ''' </summary>
            Public SIPFISARATOPLAM As Decimal = 0

            ''' <summary>
            ''' Kdv Altı  isk toplamı
            ''' </summary>
            Public SIPFISKDVALTIINDTOP As Decimal = 0

            ''' <summary>
            ''' Kdv Altı masraf toplami
            ''' </summary>
            Public SIPFISKDVALTIEKTOP As Decimal = 0

            ''' <summary>
            ''' Fisin genel toplami
            ''' </summary>
            Public SIPFISGENTOPLAM As Decimal = 0

            ''' <summary>
            ''' DOVIZ TARIHI Davranıs Bilgisi
            ''' </summary>
            Public SIPFISDOVTAR As Date = "01.01.1900"

            ''' <summary>
            ''' Dovizin kodu
            ''' </summary>
            Public SIPFISDOVKOD As String = ""

            ''' <summary>
            ''' Dovizin turu
            ''' </summary>
            Public SIPFISDOVTUR As String = ""

            ''' <summary>
            ''' DOVIZ KURU Miktar Bilgisi
            ''' </summary>
            Public SIPFISDOVKUR As Decimal = 0

            ''' <summary>
            ''' Dovizli tutar
            ''' </summary>
            Public SIPFISGENDOVTOP As Decimal = 0

            ''' <summary>
            ''' Varsa Ödeme PLANI 
            ''' </summary>
            Public SIPFISSEVNO As Integer = 0

            ''' <summary>
            ''' Iskontoların genelinin Anatipinde tanımlanan İskonto kodunu tutan alan
            ''' </summary>
            Public SIPFISISYKOD As String = ""

            ''' <summary>
            ''' ÖTV kullanılsın mı?
            ''' </summary>
            Public SIPFISOTVFLAG As Integer = 0

            ''' <summary>
            ''' Kdv otv blokajı KDV / OTV
            ''' </summary>
            Public SIPFISOTVKDVBLOKAJ As Integer = 0

            ''' <summary>
            ''' FISE AIT KALEM SATIRLARININ TOPLAMI OTV TOPLAMIN BULUR
            ''' </summary>
            Public SIPFISTOPOTV As Decimal = 0

            ''' <summary>
            ''' FISE AIT KALEM SATIRLARININ TOPLAMI OTV TOPLAMIN BULUR
            ''' </summary>
            Public SIPFISTOPOTUT As Decimal = 0

            ''' <summary>
            ''' Adres gömülü Müsteri Kodu
            ''' </summary>
            Public SIPFISADRESNO As Integer = 0

            ''' <summary>
            ''' Adres 1
            ''' </summary>
            Public SIPFISADRES1 As String = ""

            ''' <summary>
            ''' Adres 2
            ''' </summary>
            Public SIPFISADRES2 As String = ""

            ''' <summary>
            ''' Adres 3
            ''' </summary>
            Public SIPFISADRES3 As String = ""

            ''' <summary>
            ''' Posta  Kodu
            ''' </summary>
            Public SIPFISPOSTAKOD As String = ""

            ''' <summary>
            ''' Ülke
            ''' </summary>
            Public SIPFISULKE As String = ""

            ''' <summary>
            ''' Il
            ''' </summary>
            Public SIPFISIL As String = ""

            ''' <summary>
            ''' Ilce
            ''' </summary>
            Public SIPFISILCE As String = ""

            ''' <summary>
            ''' Vergi Daire Adı
            ''' </summary>
            Public SIPFISVERDAIRE As String = ""

            ''' <summary>
            ''' Vergi Hesap No
            ''' </summary>
            Public SIPFISVERHESNO As String = ""

            ''' <summary>
            ''' 0 Kapalı Değil 1 Kapalı
            ''' </summary>
            Public SIPFISKAPALIFLAG As Integer = 0

            ''' <summary>
            ''' TC Kimlik Numarasi
            ''' </summary>
            Public SIPFISTCKIMLIKNO As String = ""

            ''' <summary>
            ''' ILK HAREKET TARIH SAATI
            ''' Tarih Bilgisi
            ''' </summary>
            Public SIPFISTRNTAR As Date = "01.01.1900"

            ''' <summary>
            ''' ILK HAREKET BLREFNO
            ''' Kayitlarin birbirine iliskisi icin fis hareketlerini referans eder
            ''' </summary>
            Public SIPFISTRNREFNO As Integer = 0

            ''' <summary>
            ''' ILK HAREKET TIP BANDTIPI (UI) Tipi Bilgisidir
            ''' </summary>
            Public SIPFISTRNTIPI As Integer = 0

            ''' <summary>
            ''' EFATURA Flag i
            ''' </summary>
            Public SIPFISEFATFLAG As Integer = 0

            ''' <summary>
            ''' Fişlerin kdv altı toplamda Ek Vergi indirim geçen genel toplamı
            ''' </summary>
            Public SIPFISEKVERGIINDTOP As Decimal = 0

            ''' <summary>
            ''' Fişlerin kdv altı toplamda Ek Vergi ilave edilen genel toplamı
            ''' </summary>
            Public SIPFISEKVERGIILVTOP As Decimal = 0

            ''' <summary>
            ''' Fişlerin kdv altı toplamda Ek Vergi genel toplamı
            ''' </summary>
            Public SIPFISEKVERGITOP As Decimal = 0

            ''' <summary>
            ''' Iskonto, Otv tanimlama tablosu 0->Isk/Sk tan.tab. 1->TSKTANTAB tablosu
            ''' </summary>
            Public SIPFISDISTIP As Integer = 0

            ''' <summary>
            ''' Canli referanstir ilgili tabloya gidilir "Iskonto,Otv Tanimlarindan" a gidilir
            ''' </summary>
            Public SIPFISDISKOD As String = ""

            ''' <summary>
            ''' Yetkili Kişi
            ''' </summary>
            Public SIPFISYETKILI As String = ""

            ''' <summary>
            ''' Yetkili Kişi (Adres)
            ''' </summary>
            Public SIPFISADRSEVKYETKILI As String = ""

            ''' <summary>
            ''' Telefon (Adres)
            ''' </summary>
            Public SIPFISADRSEVKTELEFON As String = ""

            ''' <summary>
            ''' Fatura Adresi
            ''' </summary>
            Public SIPFISFATADR1 As String = ""

            ''' <summary>
            ''' Fatura Adresi
            ''' </summary>
            Public SIPFISFATADR2 As String = ""

            ''' <summary>
            ''' Fatura Adresi
            ''' </summary>
            Public SIPFISFATADR3 As String = ""

            ''' <summary>
            ''' Il (Fatura)
            ''' </summary>
            Public SIPFISFATADRIL As String = ""

            ''' <summary>
            ''' Ilce (Fatura)
            ''' </summary>
            Public SIPFISFATADRILCE As String = ""

            ''' <summary>
            ''' Ulke (Fatura)
            ''' </summary>
            Public SIPFISFATADRULKE As String = ""

            ''' <summary>
            ''' Yetkili Kişi (Fatura)
            ''' </summary>
            Public SIPFISFATADRYETKILI As String = ""

            ''' <summary>
            ''' Telefon (Fatura)
            ''' </summary>
            Public SIPFISFATADRTELEFON As String = ""

            ''' <summary>
            ''' Posta Kodu (Fatura)
            ''' </summary>
            Public SIPFISFATADRPOSTA As String = ""

            ''' <summary>
            ''' Numarasi  Fatura Adres tipi ADRES kodun unikdir Müsteri kodu
            ''' </summary>
            Public SIPFISFATADRNO As Integer = 0

            ''' <summary>
            ''' Irsaliye Alacak Firmanin Tasidigi Ihrac Kaydi Flagidir. Anatipinde Tanimlanir.
            ''' </summary>
            Public SIPFISIHRAC As Integer = 0

            ''' <summary>
            ''' Hareketin Taşıyıcı Firması Kodu
            ''' </summary>
            Public SIPFISTASKOD As String = ""

            ''' <summary>
            ''' Hareketin Taşıyıcı Firması Ünvanı
            ''' </summary>
            Public SIPFISTASUNVAN As String = ""

            ''' <summary>
            ''' VERKIM TIPI FLAGI
            ''' </summary>
            Public SIPFISVERKIMTIP As Integer = 0

            ''' <summary>
            ''' VERKIM NUMARASI
            ''' </summary>
            Public SIPFISVERKIMNO As String = ""

            ''' <summary>
            ''' Teslim Eden
            ''' </summary>
            Public SIPFISTESLIMEDEN As String = ""

            ''' <summary>
            ''' Alanlara Belge Türüne Göre Yapmış Olduğunuz Tanımlamaları Girebilirsiniz
            ''' </summary>
            Public SIPFISSURUCUKODU As String = ""

            ''' <summary>
            ''' Surucu Adi
            ''' </summary>
            Public SIPFISSURUCUADI As String = ""

            ''' <summary>
            ''' Surucu Soyadi
            ''' </summary>
            Public SIPFISSURUCUSOYADI As String = ""

            ''' <summary>
            ''' Surucu TC Numarasi
            ''' </summary>
            Public SIPFISSURUCUTCNO As String = ""

            ''' <summary>
            ''' Plaka
            ''' </summary>
            Public SIPFISARACPLAKA As String = ""

            ''' <summary>
            ''' Currency code that starts as "". It sits next to SIPFISKAPORA, which is an Integer,
            ''' and nothing here requires the code to be set when that value is non-zero.
            ''' </summary>
            Public SIPFISKAPORADOVKOD As String = ""

            ''' <summary>
            ''' SRFKAPORA: ALANLARA BELGE TÜRÜNE GÖRE YAPMIŞ OLDUĞUNUZ TANIMLAMALARI GİREBİLİRSİNİZ
            ''' </summary>
            Public SIPFISKAPORA As Integer = 0

            ''' <summary>
            ''' Stok kartına ilaveten tanımlanan seçme özellikler kayıtları
            ''' </summary>
            Public SIPHAROZELLIK As List(Of TSTKHAROZELLIK)

            ''' <summary>
            ''' Sipariş Hareketleri
            ''' </summary>
            Public SIPHAREKET As List(Of SIPHAR)
        End Class

        ''' <summary>
        ''' Total row kept as auto-properties, unlike the field-based SIPFISTOPLAM with the same
        ''' layout. That makes it visible to .NET data binding by property name. Unlike SPTTAR,
        ''' SHTTAR has an initializer, so every date here starts at 1 January 1900. Each date
        ''' initializer converts the string "01.01.1900" when the object is built, and the result
        ''' does not depend on day or month order.
        ''' </summary>
        Public Class TSIPHARTOPLAM
            ''' <summary>
            ''' TARIH
            ''' </summary>
            Public Property SHTTAR As Date = "01.01.1900"

            ''' <summary>
            ''' REFERANS NO KAYITLARIN FIS HAREKETLERINI BELIRTIR
            ''' </summary>
            Public Property SHTREFNO As Integer = 0

            ''' <summary>
            ''' 0-Alis,1-Satis,2-Iade,3-Sayim,4-Fire
            ''' </summary>
            Public Property SHTTIPI As Integer = 0

            ''' <summary>
            ''' 0- DB ye Stok kartinin Stok hareketlerinden yazilacak 1 - DB ye yazilma
            ''' </summary>
            Public Property SHTGCFLAG As Integer = 0

            ''' <summary>
            ''' Integer that starts at 0. The sibling SHTKAYNAK documents a 0 to 65535 range, but
            ''' Integer accepts larger and negative values, and no check exists here.
            ''' </summary>
            Public Property SHTKAYONC As Integer = 0

            ''' <summary>
            ''' Kayit Onceligi Kayit oncelinin yoksa nerden geldigi bilgisini tutar
            ''' Kayit Oncelini tutar Baska dbg den bu hareketlerin ustune bir kayit gelirse tuttugu isaret. Kayıtin oncekiden geldigini gosterir
            ''' </summary>
            Public Property SHTAKFLAG As Integer = 0

            ''' <summary>
            ''' Orjinalinde 0 dan 65535 e kadardur BLIB
            ''' </summary>
            Public Property SHTKAYNAK As Integer = 0

            ''' <summary>
            ''' 0-Kapsam icin ana hesaptan cekilecek,1-Girilenden toplamdan cikart,2-Cikarilacak degerler,3-Girilen miktarlari dolara cevir (CEVRBDLDOVIZ) ya da cevrildikten sonra
            ''' </summary>
            Public Property SHTIADEFLAG As Integer = 0

            ''' <summary>
            ''' 0-Kdv dahil,1-Kdv haric
            ''' </summary>
            Public Property SHTKDVDAHILFLAG As Integer = 0

            ''' <summary>
            ''' Cari hesap Kodu kayitin hangi Cari hesapla iliskili oldugunu tutar
            ''' </summary>
            Public Property SHTCARKOD As String = ""

            ''' <summary>
            ''' First of three document number slots, each starting as "". They are independent, and
            ''' a value can be set in any slot without the others.
            ''' </summary>
            Public Property SHTEVRAKNO1 As String = ""

            ''' <summary>
            ''' Second document number slot; it starts as "" and does not depend on SHTEVRAKNO1.
            ''' </summary>
            Public Property SHTEVRAKNO2 As String = ""

            ''' <summary>
            ''' Third document number slot; it starts as "" and does not depend on the other two.
            ''' </summary>
            Public Property SHTEVRAKNO3 As String = ""

            ''' <summary>
            ''' Basligin usteninde 1 - sira i satir altinda,  2 - Baslik Satir Bandinda
            ''' </summary>
            Public Property SHTKONU As Integer = 0

            ''' <summary>
            ''' Caption text that starts as "". It is not validated or trimmed here.
            ''' </summary>
            Public Property SHTBASLIK As String = ""

            '''<summary>
            ''' Ara Toplam
            '''</summary>
            Public Property SHTTUTAR As Decimal = 0

            ''' <summary>
            ''' Oncelik -1 ise yuzde degerden, -2 ise sayi degerden kullanilir
            ''' </summary>
            Public Property SHTONCELIK As Integer = 0

            ''' <summary>
            ''' -1 den 255 e kadar 0-Yuzde,NonZero-Formul karakteridir.{ornegin 0.15 yuzde 15i temsil eder,Rezerv Alan {ornegin 1}
            ''' </summary>
            Public Property SHTFORMUL As String = ""

            ''' <summary>
            ''' Decimal amount that starts at 0. It is stored as given and not derived from SHTTUTAR
            ''' or SHTORAN in this class.
            ''' </summary>
            Public Property SHTMATRAH As Decimal = 0

            ''' <summary>
            ''' Oran degeri
            ''' </summary>
            Public Property SHTORAN As Decimal = 0

            ''' <summary>
            ''' Decimal rate that starts at 0. No range is enforced, so negative or very large rates
            ''' are kept as they are.
            ''' </summary>
            Public Property SHTKDVORAN As Decimal = 0

            ''' <summary>
            ''' Currency code that starts as "". It is not checked against SHTDOVTUR or SHTDOVTUTAR.
            ''' </summary>
            Public Property SHTDOVKOD As String = ""

            ''' <summary>
            ''' Currency type text that starts as "". It is stored independently of SHTDOVKOD.
            ''' </summary>
            Public Property SHTDOVTUR As String = ""

            ''' <summary>
            ''' Doviz Toplam Tutar
            ''' </summary>
            Public Property SHTDOVTUTAR As Decimal = 0

            ''' <summary>
            ''' Due date that starts at 1 January 1900. A caller that needs to know whether it was
            ''' set must compare against that date.
            ''' </summary>
            Public Property SHTVADETAR As Date = "01.01.1900"

            ''' <summary>
            ''' Sadece toplam cumlelerinde kullanilir.Hesaplama kosulu bu Bandtipidir
            ''' </summary>
            Public Property SHTTAMSAYI1 As Integer = 0

            ''' <summary>
            ''' Hangi bandtipi ile ilgili islem yapılsın(sadece son bant) bu Bandtipidir
            ''' </summary>
            Public Property SHTTAMSAYI2 As Integer = 0

            ''' <summary>
            ''' Hangi periyod kontrolu sonrasi gelecek
            ''' </summary>
            Public Property SHTTAMSAYI3 As Integer = 0

            ''' <summary>
            ''' Bu rapor periyodunda basligi donduren butun direkleri gecirebilir
            ''' </summary>
            Public Property SHTKOSUL As String = ""

            ''' <summary>
            ''' Free text that starts as "". Nothing here limits its length.
            ''' </summary>
            Public Property SHTACIKLAMA1 As String = ""

            ''' <summary>
            ''' Toplam dovizin sayi degeri
            ''' </summary>
            Public Property SHTSAYI1 As Decimal = 0

            ''' <summary>
            ''' Vade oncesi baslik donduruyor
            ''' </summary>
            Public Property SHTVADESAYI As Integer = 0

            ''' <summary>
            ''' Code text that starts as "". It is not looked up or validated in this class.
            ''' </summary>
            Public Property SHTKARTKOD As String = ""

            ''' <summary>
            ''' Flag that starts at 0. It is held separately from the header and line flags with the
            ''' same suffix.
            ''' </summary>
            Public Property SHTEFATFLAG As Integer = 0
        End Class


        ''' <summary>
        ''' One extra attribute row for a stock item, kept as auto-properties. The same type fills
        ''' both SIPFIS.SIPHAROZELLIK and SIPHAR.SIPHAROZELLIK. Nothing in the row itself says
        ''' whether it belongs to a header or a line; only the list that holds it tells them apart.
        ''' </summary>
        Public Class TSTKHAROZELLIK
            ''' <summary>
            ''' Integer that starts at 0, so an unset value looks the same as an explicit 0.
            ''' </summary>
            Public Property STKFISID As Integer = 0

            ''' <summary>
            ''' Integer that starts at 0. No range is checked here.
            ''' </summary>
            Public Property STKMODUL As Integer = 0

            ''' <summary>
            ''' Stock code text that starts as "". It is not checked against the SIPHARSTKKOD of the
            ''' line that holds the row.
            ''' </summary>
            Public Property STKHAROZSTKKOD As String = ""

            ''' <summary>
            ''' Attribute name text that starts as "". Duplicate names within one list are not
            ''' prevented here.
            ''' </summary>
            Public Property STKHAROZELLIK As String = ""

            ''' <summary>
            ''' First value slot for the attribute; it starts as "".
            ''' </summary>
            Public Property STKHARDEGER As String = ""

            ''' <summary>
            ''' Second value slot. The slots are independent, and any of them may stay "" while
            ''' others are filled.
            ''' </summary>
            Public Property STKHARDEGER2 As String = ""

            ''' <summary>
            ''' Third value slot; it starts as "".
            ''' </summary>
            Public Property STKHARDEGER3 As String = ""

            ''' <summary>
            ''' Fourth value slot; it starts as "".
            ''' </summary>
            Public Property STKHARDEGER4 As String = ""

            ''' <summary>
            ''' Fifth value slot; it starts as "". All five are text, so numbers or dates stored
            ''' here need parsing by the reader.
            ''' </summary>
            Public Property STKHARDEGER5 As String = ""
        End Class

    End Class


End Namespace
