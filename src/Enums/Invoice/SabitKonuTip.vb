Namespace Enums.Invoice
    ''' <summary>
    ''' The company-detail settings of module 25 (TSABITLER.SABITKONU), named as
    ''' ManageEIslemler.SelectIsletmeBilgileri reads them. The values are those of
    ''' Params.ParamKonu.IsletmeBilgileriParametre, which stores the same settings.
    ''' </summary>
    Public Enum SabitKonuTip
        ''' <summary>
        ''' Each member takes its number from the matching IsletmeBilgileriParametre member at
        ''' compile time. Renumbering that enum therefore moves these values with it, and the two
        ''' enums can be cast into each other without a lookup table. The link is by value only, so
        ''' member names on the two sides need not match.
        ''' </summary>
        Unvan = Params.ParamKonu.IsletmeBilgileriParametre.Unvan
        Soyad = Params.ParamKonu.IsletmeBilgileriParametre.Soyad
        Adi = Params.ParamKonu.IsletmeBilgileriParametre.Adi
        ''' <summary>
        ''' Named TcKimlikNo here but bound to TcNo, so a search for one name won't find the other.
        ''' </summary>
        TcKimlikNo = Params.ParamKonu.IsletmeBilgileriParametre.TcNo
        TicaretSicilNo = Params.ParamKonu.IsletmeBilgileriParametre.TicaretSicilNo
        Yetkili = Params.ParamKonu.IsletmeBilgileriParametre.Yetkili
        SirketTuru = Params.ParamKonu.IsletmeBilgileriParametre.SirketTuru
        FaaliyetTuru = Params.ParamKonu.IsletmeBilgileriParametre.FaaliyetTuru
        ''' <summary>
        ''' FaaliyetKonusu is bound to FAKonusu; only the value ties the two names together.
        ''' </summary>
        FaaliyetKonusu = Params.ParamKonu.IsletmeBilgileriParametre.FAKonusu
        VergiDairesiKodu = Params.ParamKonu.IsletmeBilgileriParametre.VergiDairesiKodu
        VergiDairesiAdi = Params.ParamKonu.IsletmeBilgileriParametre.VergiDairesiAdi
        VergiDairesiHesapNo = Params.ParamKonu.IsletmeBilgileriParametre.VergiDairesiHesapNo
        IsletmeMerkezi = Params.ParamKonu.IsletmeBilgileriParametre.IsletmeMerkezi
        Bulvar_Cadde_Sokak = Params.ParamKonu.IsletmeBilgileriParametre.BulvarCaddeSokak
        Bina_Adi = Params.ParamKonu.IsletmeBilgileriParametre.BinaAdi
        Bina_No = Params.ParamKonu.IsletmeBilgileriParametre.BinaNo
        Kapi_No = Params.ParamKonu.IsletmeBilgileriParametre.KapiNo
        ''' <summary>
        ''' The source member KasabaKöy contains a non-ASCII letter, which this side spells as
        ''' Kasaba_Koy.
        ''' </summary>
        Kasaba_Koy = Params.ParamKonu.IsletmeBilgileriParametre.KasabaKöy
        Mahalle_Semt_Ilce = Params.ParamKonu.IsletmeBilgileriParametre.MahalleSemtIlce
        Sehir = Params.ParamKonu.IsletmeBilgileriParametre.Sehir
        Posta_Kodu = Params.ParamKonu.IsletmeBilgileriParametre.PostaKodu
        Ulke = Params.ParamKonu.IsletmeBilgileriParametre.Ulke
        Telefon_No = Params.ParamKonu.IsletmeBilgileriParametre.TelefonNo
        Faks_No = Params.ParamKonu.IsletmeBilgileriParametre.FaksNo
        Eposta_Kodu = Params.ParamKonu.IsletmeBilgileriParametre.EpostaKodu
        Web_Adresi = Params.ParamKonu.IsletmeBilgileriParametre.WebAdresi
        KimlikTuru = Params.ParamKonu.IsletmeBilgileriParametre.KimlikTuru
        ''' <summary>
        ''' From here to EImza_Ad the members form a second set that mirrors the name and address
        ''' settings above. Each is bound to its own EImza member of the source enum rather than
        ''' reusing the company's numbers.
        ''' </summary>
        EImza_Kimlik_Turu = Params.ParamKonu.IsletmeBilgileriParametre.EImzaKimlikTuru
        EImza_TcNo = Params.ParamKonu.IsletmeBilgileriParametre.EImzaTcNo
        ''' <summary>
        ''' EImza_VKNo is bound to EImzaVergiHesNo, a different name on the source side.
        ''' </summary>
        EImza_VKNo = Params.ParamKonu.IsletmeBilgileriParametre.EImzaVergiHesNo
        EImza_Bulvar_Cadde_Sokak = Params.ParamKonu.IsletmeBilgileriParametre.EImzaBulvarCaddeSokak
        EImza_Bina_Adi = Params.ParamKonu.IsletmeBilgileriParametre.EImzaBinaAdi
        EImza_Bina_No = Params.ParamKonu.IsletmeBilgileriParametre.EImzaBinaNo
        EImza_Kapi_No = Params.ParamKonu.IsletmeBilgileriParametre.EImzaKapiNo
        EImza_Kasaba_Koy = Params.ParamKonu.IsletmeBilgileriParametre.EImzaKasabaKoy
        EImza_MahalleSemtIlce = Params.ParamKonu.IsletmeBilgileriParametre.EImzaMahalleSemtIlce
        EImza_Sehir = Params.ParamKonu.IsletmeBilgileriParametre.EImzaSehir
        EImza_Posta_Kodu = Params.ParamKonu.IsletmeBilgileriParametre.EImzaPostaKodu
        EImza_Ulke = Params.ParamKonu.IsletmeBilgileriParametre.EImzaUlke
        EImza_Unvan = Params.ParamKonu.IsletmeBilgileriParametre.EImzaUnvan
        EImza_Soyad = Params.ParamKonu.IsletmeBilgileriParametre.EImzaSoyad
        EImza_Ad = Params.ParamKonu.IsletmeBilgileriParametre.EImzaAd
        Mersis_No = Params.ParamKonu.IsletmeBilgileriParametre.MersisNo
        ''' <summary>
        ''' MerkezIsyeri is bound to MerkezIsyeriKodu, again a name that differs from the source
        ''' member.
        ''' </summary>
        MerkezIsyeri = Params.ParamKonu.IsletmeBilgileriParametre.MerkezIsyeriKodu
    End Enum
End Namespace
