' Lists module kinds as enum members, each with a DescriptionAttribute caption that can be read
' through reflection. Members come in families. Most families open with an explicit value ending
' in 01, and each follower without an initializer takes the previous value plus one, so StokKarti
' 1001 is followed by 1002 and 1003. Families are not in numeric order, and no two members share a
' value.
Imports System.ComponentModel

Namespace Enums.Design

    ''' <summary>
    ''' Members without an initializer get their value from their position, so inserting a member
    ''' inside a family shifts every implicit value after it.
    ''' </summary>
    Public Enum Moduller
        <Description("Ürün")> StokKarti = 1001
        <Description("Ürün Fişi")> StokFisi
        <Description("Ürün Ekstre")> StokEkstre

        <Description("Cari")> CariKart = 2001
        ''' <summary>
        ''' Crm sits among the cari members but takes a value from another range. CariFisi then
        ''' restarts explicitly at 2002, which keeps CariEkstre at 2003 rather than 10302.
        ''' </summary>
        <Description("Crm")> Crm = 10301
        <Description("Cari Fişi")> CariFisi = 2002
        <Description("Cari Ekstre")> CariEkstre

        <Description("Fatura")> Fatura = 3001
        <Description("Muhasebe")> MuhasebeHesabi = 4001
        <Description("Muhasebe Fişi")> MuhasebeFisi

        <Description("Çek/Senet")> CekSenetKarti = 5001
        <Description("Çek/Senet Fişi")> CekSenetFisi

        <Description("İrsaliye")> Irsaliye = 6001
        <Description("Sipariş")> Siparis = 1701
        <Description("Demirbaş")> Demirbas = 1801
        <Description("Depo Kartı")> DepoKartı = 1501
        <Description("Depo Talep")> DepoTalep

        <Description("Kasa")> KasaKarti = 3801
        <Description("Kasa Fişi")> KasaFisi
        <Description("Banka")> BankaKarti = 3901
        <Description("Banka Fişi")> BankaFisi

        <Description("Hizmet Kartı")> HizmetKartı = 4101

        <Description("Tedarikçi/Müş. Adayı")> PotKart = 4301
        ''' <summary>
        ''' This member is implicitly 4302, one after PotKart. SatinalmaTeklif then jumps to its own
        ''' range.
        ''' </summary>
        <Description("Satınalma Talep")> SatinalmaTalep
        <Description("Satınalma Teklif")> SatinalmaTeklif = 10601

        <Description("Personel Kartı")> PersonelKarti = 12101
        ''' <summary>
        ''' PersonelIzin through PersonelAile take 12102 to 12110 from their position after
        ''' PersonelKarti.
        ''' </summary>
        <Description("Personel İzin")> PersonelIzin
        <Description("Personel İşyeri")> PersonelIsyeri
        <Description("Personel Firma")> PersonelFirma
        <Description("Personel Sertifika")> PersonelSertifika
        <Description("Personel Zimmet")> PersonelZimmet
        <Description("Personel Tutanak")> PersonelTutanak
        <Description("Personel Kaza")> PersonelKaza
        <Description("Personel Maaş")> PersonelMaas
        <Description("Personel Aile")> PersonelAile

        <Description("Kalite")> Kalite = 12201

        <Description("Üretim Reçete")> UretimRecete = 7001
        <Description("Üretim Emri")> UretimEmri
        ''' <summary>
        ''' UretimEmri is implicitly 7002, so this explicit 7003 is the same value position alone
        ''' would give.
        ''' </summary>
        <Description("Üretim İş Emri")> UretimIsemri = 7003

        <Description("Araç Bilgileri")> Arac = 12001
        <Description("Şoför Bilgileri")> Sofor

        <Description("Servis Bilgileri")> Servis = 12401
        <Description("Servis Teklif Bilgileri")> TeklifServis = 12501

        <Description("Teklif Bilgileri")> Teklif = 10101
        <Description("Obredex Teklif Bilgileri")> ObredexTeklif = 100301

        <Description("Revizyon")> Revizyon = 12601

        <Description("Finans")> Finans = 12701

        <Description("İşe Alım")> IseAlim = 12801

        <Description("Puantaj")> Puantaj = 12901

        <Description("Lantek Proje Teklif")> LantekTeklifProje = 13001
        ''' <summary>
        ''' This member and the next three are implicitly 13002 to 13005.
        ''' </summary>
        <Description("Lantek Planlama Teklif")> LantekPlanlamaProje
        <Description("Lantek Teklif Düz")> LantekTeklifDuz
        <Description("Lantek Teklif Prosesli")> LantekTeklifProsesli
        <Description("Lantek Teklif Adet")> LantekTeklifAdet

        <Description("Etiket (Ürün)")> UrunEtiket = 13201
        <Description("Etiket (Cari)")> CariEtiket

        <Description("PDKS")> PDKS = 13301

        <Description("Kalite Isıl İşlem")> KaliteIsilIslem = 13401

        <Description("Sevkiyat")> Sevkiyat = 13501

        <Description("Parti")> Parti = 13601

        <Description("Fuar")> Fuar = 13701

        <Description("Online Mutabakat")> OnlineMutabakat = 13901

        <Description("SelteNo Teknik Servis")> SelteNoTeknikServis = 100401
    End Enum

End Namespace
