''' <summary>
''' Holds the module check plus two nested classes: Config, with one on/off flag per module on each
''' instance, and LisansSuresi, with one date per module shared across the whole process.
''' </summary>
Public Class Lisans
    ''' <summary>
    ''' Always returns False, whatever flags _mdl carries, so every module reads as not licensed.
    ''' _mdl is never read, so passing Nothing gives the same result and raises no error.
    ''' </summary>
    Public Function ModulKontrol(_mdl As Config) As Boolean
        ' Return False cannot throw, so the Catch branch is never reached as the body stands.
        Try
            Return False
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception and keeps its original stack
            ' trace. Throw ex would reset the trace to this line.
            Throw
        End Try
    End Function


    ''' <summary>
    ''' One flag per licensable module, referenced from outside as Lisans.Config. Every property
    ''' defaults to False, so a freshly created Config has every module off until flags are set one
    ''' by one. Each Description attribute carries the display label, which can differ from the
    ''' property name. For example, MdlHizliSatis is labelled "Mağaza Yönetimi", MdlYerlesimAnalizi
    ''' is labelled "Lantek" and MdlSevkiyat is labelled "Sevkiyat-Irsaliye". Code that shows or
    ''' looks up modules by label must use the attribute text, not the name. Some flags have no date
    ''' in LisansSuresi: OpsCariFiyat, MdlEFatura, MdlEIrsaliye, MdlSatisSonrasiDestekTeklifOnay,
    ''' MdlSevkiyat, MdlIsZekasi, MdlIseAlim, MdlSiparisBildirim and MdlFuar. Adding a module here
    ''' does not add its date there; each class has to be edited on its own.
    ''' </summary>
    Public Class Config
        ''' <summary>
        ''' Crm
        ''' </summary>
        <System.ComponentModel.Description("Crm")>
        Public Property MdlCrm() As Boolean = False

        ''' <summary>
        ''' Cari
        ''' </summary>
        <System.ComponentModel.Description("Cari")>
        Public Property MdlCari() As Boolean = False

        ''' <summary>
        ''' CariFiyat Bazlı Fiyat
        ''' </summary>
        <System.ComponentModel.Description("Cari Bazlı Fiyat")>
        Public Property OpsCariFiyat() As Boolean = False

        ''' <summary>
        ''' Urun
        ''' </summary>
        <System.ComponentModel.Description("Ürün")>
        Public Property MdlUrun() As Boolean = False

        ''' <summary>
        ''' Fatura
        ''' </summary>
        <System.ComponentModel.Description("Fatura")>
        Public Property MdlFatura() As Boolean = False

        ''' <summary>
        ''' İrsaliye
        ''' </summary>
        <System.ComponentModel.Description("İrsaliye")>
        Public Property MdlIrsaliye() As Boolean = False

        ''' <summary>
        ''' E-Fatura
        ''' </summary>
        <System.ComponentModel.Description("e-Fatura")>
        Public Property MdlEFatura() As Boolean = False

        ''' <summary>
        ''' E-İrsaliye
        ''' </summary>
        <System.ComponentModel.Description("e-İrsaliye")>
        Public Property MdlEIrsaliye() As Boolean = False

        ''' <summary>
        ''' Finans
        ''' </summary>
        <System.ComponentModel.Description("Finans")>
        Public Property MdlFinans() As Boolean = False

        ''' <summary>
        ''' Finans Bütçe
        ''' </summary>
        <System.ComponentModel.Description("Finans Bütçe")>
        Public Property MdlFinansButce() As Boolean = False

        ''' <summary>
        ''' Kasa
        ''' </summary>
        <System.ComponentModel.Description("Kasa")>
        Public Property MdlFinansKasa() As Boolean = False

        ''' <summary>
        ''' Banka
        ''' </summary>
        <System.ComponentModel.Description("Banka")>
        Public Property MdlFinansBanka() As Boolean = False

        ''' <summary>
        ''' Çek Senet
        ''' </summary>
        <System.ComponentModel.Description("Çek / Senet")>
        Public Property MdlFinansCekSenet() As Boolean = False

        ''' <summary>
        ''' Satış
        ''' </summary>
        <System.ComponentModel.Description("Satış")>
        Public Property MdlSatis() As Boolean = False

        ''' <summary>
        ''' Sipariş
        ''' </summary>
        <System.ComponentModel.Description("Sipariş")>
        Public Property MdlSiparis() As Boolean = False

        ''' <summary>
        ''' Teklif
        ''' </summary>
        <System.ComponentModel.Description("Teklif")>
        Public Property MdlTeklif() As Boolean = False

        ''' <summary>
        ''' Teklif Onay
        ''' </summary>
        <System.ComponentModel.Description("Teklif Onay")>
        Public Property MdlTeklifOnay() As Boolean = False

        ''' <summary>
        ''' Satış Sonrası Destek
        ''' </summary>
        <System.ComponentModel.Description("Satış Sonrası Destek Teklif")>
        Public Property MdlSatisSonrasiDestekTeklif() As Boolean = False

        ''' <summary>
        ''' Satış Sonrası Destek
        ''' </summary>
        <System.ComponentModel.Description("Satış Sonrası Destek")>
        Public Property MdlSatisSonrasiDestek() As Boolean = False

        ''' <summary>
        ''' Satış Sonrası Destek
        ''' </summary>
        <System.ComponentModel.Description("Satış Sonrası Destek Teklif Onay")>
        Public Property MdlSatisSonrasiDestekTeklifOnay() As Boolean = False

        ''' <summary>
        ''' Satınalma
        ''' </summary>
        <System.ComponentModel.Description("Satınalma")>
        Public Property MdlSatinAlma() As Boolean = False

        ''' <summary>
        ''' Satınalma Talep
        ''' </summary>
        <System.ComponentModel.Description("Satınalma Talep")>
        Public Property MdlSatinAlmaTalep() As Boolean = False

        ''' <summary>
        ''' Satınalma Teklif
        ''' </summary>
        <System.ComponentModel.Description("Satınalma Teklif")>
        Public Property MdlSatinAlmaTeklif() As Boolean = False

        ''' <summary>
        ''' Satınalma Sipariş
        ''' </summary>
        <System.ComponentModel.Description("Satınalma Sipariş")>
        Public Property MdlSatinAlmaSiparis() As Boolean = False

        ''' <summary>
        ''' Muhasebe
        ''' </summary>
        <System.ComponentModel.Description("Muhasebe")>
        Public Property MdlMuhasebe() As Boolean = False

        ''' <summary>
        ''' Sevkiyat -Irsaliye
        ''' </summary>
        <System.ComponentModel.Description("Sevkiyat-Irsaliye")>
        Public Property MdlSevkiyat() As Boolean = False

        ''' <summary>
        ''' Depo
        ''' </summary>
        <System.ComponentModel.Description("Depo")>
        Public Property MdlDepo() As Boolean = False

        ''' <summary>
        ''' Parti
        ''' </summary>
        <System.ComponentModel.Description("Parti")>
        Public Property MdlParti() As Boolean = False

        ''' <summary>
        ''' Hizmet
        ''' </summary>
        <System.ComponentModel.Description("Hizmet")>
        Public Property MdlHizmet() As Boolean = False

        ''' <summary>
        ''' Uretim
        ''' </summary>
        <System.ComponentModel.Description("Üretim")>
        Public Property MdlUretim() As Boolean = False

        ''' <summary>
        ''' Uretim Recete
        ''' </summary>
        <System.ComponentModel.Description("Üretim Reçete")>
        Public Property MdlUretimRecete() As Boolean = False

        ''' <summary>
        ''' Uretim Mrp
        ''' </summary>
        <System.ComponentModel.Description("Üretim MRP")>
        Public Property MdlUretimMrp() As Boolean = False

        ''' <summary>
        ''' Uretim Emir
        ''' </summary>
        <System.ComponentModel.Description("Üretim Emri")>
        Public Property MdlUretimEmir() As Boolean = False

        ''' <summary>
        ''' Uretim Is Emri
        ''' </summary>
        <System.ComponentModel.Description("Üretim İş Emri")>
        Public Property MdlUretimIsEmri() As Boolean = False

        ''' <summary>
        ''' Kalite
        ''' </summary>
        <System.ComponentModel.Description("Kalite")>
        Public Property MdlKalite() As Boolean = False

        ''' <summary>
        ''' Kalite Toplanti
        ''' </summary>
        <System.ComponentModel.Description("Kalite Toplantı")>
        Public Property MdlKaliteToplanti() As Boolean = False

        ''' <summary>
        ''' Kalite Eğitim
        ''' </summary>
        <System.ComponentModel.Description("Kalite Eğitim")>
        Public Property MdlKaliteEgitim() As Boolean = False

        ''' <summary>
        ''' Demirbas
        ''' </summary>
        <System.ComponentModel.Description("Demirbaş")>
        Public Property MdlDemirbas() As Boolean = False

        ''' <summary>
        ''' IK
        ''' </summary>
        <System.ComponentModel.Description("İnsan Kaynakları")>
        Public Property MdlIK() As Boolean = False

        ''' <summary>
        ''' IK Puantaj
        ''' </summary>
        <System.ComponentModel.Description("Puantaj")>
        Public Property MdlIKPuantaj() As Boolean = False

        ''' <summary>
        ''' Filo
        ''' </summary>
        <System.ComponentModel.Description("Filo")>
        Public Property MdlFilo() As Boolean = False

        ''' <summary>
        ''' MdlSevk
        ''' </summary>
        <System.ComponentModel.Description("Sevk")>
        Public Property MdlSevk() As Boolean = False

        ''' <summary>
        ''' Hızlı Satış
        ''' </summary>
        <System.ComponentModel.Description("Mağaza Yönetimi")>
        Public Property MdlHizliSatis() As Boolean = False

        ''' <summary>
        ''' İş Zekası
        ''' </summary>
        <System.ComponentModel.Description("İş Zekası")>
        Public Property MdlIsZekasi() As Boolean = False

        ''' <summary>
        ''' Mutabakat
        ''' </summary>
        <System.ComponentModel.Description("Mutabakat")>
        Public Property MdlMutabakat() As Boolean = False

        ''' <summary>
        ''' Obredex Teklif
        ''' </summary>
        <System.ComponentModel.Description("Obredex Teklif (Özel)")>
        Public Property MdlObredexTeklif() As Boolean = False

        ''' <summary>
        ''' Dıs Ticaret
        ''' </summary>
        <System.ComponentModel.Description("Dış Ticaret")>
        Public Property MdlDisTicaret() As Boolean = False

        ''' <summary>
        ''' İseAlim
        ''' </summary>
        <System.ComponentModel.Description("İşe Alım")>
        Public Property MdlIseAlim() As Boolean = False

        ''' <summary>
        ''' Lantek
        ''' </summary>
        <System.ComponentModel.Description("Lantek")>
        Public Property MdlYerlesimAnalizi() As Boolean = False

        ''' <summary>
        ''' Nestning
        ''' </summary>
        <System.ComponentModel.Description("Nestning")>
        Public Property MdlNestning() As Boolean = False

        ''' <summary>
        ''' Siparis Bildirim
        ''' </summary>
        <System.ComponentModel.Description("Sipariş Bildirim")>
        Public Property MdlSiparisBildirim() As Boolean = False

        ''' <summary>
        ''' Teklif Ysl
        ''' </summary>
        <System.ComponentModel.Description("Teklif (Ysl)")>
        Public Property MdlTeklifYusal() As Boolean = False

        ''' <summary>
        ''' Etiket
        ''' </summary>
        <System.ComponentModel.Description("Etiket")>
        Public Property MdlEtiket() As Boolean = False

        ''' <summary>
        ''' TaskMngMelratoServis
        ''' </summary>
        <System.ComponentModel.Description("Melrato Servis")>
        Public Property MdlMelratoServis() As Boolean = False

        ''' <summary>
        ''' Pdks Rapor
        ''' </summary>
        <System.ComponentModel.Description("PDKS")>
        Public Property MdlPDKS() As Boolean = False

        ''' <summary>
        ''' İşil İslem
        ''' </summary>
        <System.ComponentModel.Description("Kalite Isıl İşlem")>
        Public Property MdlIsilIslem() As Boolean = False

        ''' <summary>
        ''' TaskMusteriTalebBirimi
        ''' </summary>
        <System.ComponentModel.Description("Müşteri Talep")>
        Public Property MdlMusteriTalep() As Boolean = False

        ''' <summary>
        ''' Fuar Yönetimi
        ''' </summary>
        <System.ComponentModel.Description("Fuar")>
        Public Property MdlFuar() As Boolean = False

        ''' <summary>
        ''' Kurumsal Raporlama
        ''' </summary>
        <System.ComponentModel.Description("Kurumsal Raporlama")>
        Public Property MdlKurumsalRaporlama() As Boolean = False

        ''' <summary>
        ''' Rota
        ''' </summary>
        <System.ComponentModel.Description("Rota")>
        Public Property MdlRota() As Boolean = False

        ''' <summary>
        ''' Maliyet
        ''' </summary>
        <System.ComponentModel.Description("Maliyet")>
        Public Property MdlMaliyet() As Boolean = False

        ''' <summary>
        ''' Bildirim
        ''' </summary>
        <System.ComponentModel.Description("Bildirim")>
        Public Property MdlBildirim() As Boolean = False

        ''' <summary>
        ''' Arac Yonetimi
        ''' </summary>
        <System.ComponentModel.Description("Araç")>
        Public Property MdlArac() As Boolean = False

        ''' <summary>
        ''' (Mag Teknik Servis)
        ''' </summary>
        <System.ComponentModel.Description("MAG Teknik Servis")>
        Public Property MAGTeknikServis() As Boolean = False
    End Class

    ''' <summary>
    ''' One date per module, held in Shared properties. There is a single copy per process, and a
    ''' value assigned anywhere is seen by every caller, with no instance needed. Every date starts
    ''' at 1 January 1900, which is earlier than any current date, and stays there until something
    ''' assigns it. CDate parses the string at run time. Because day and month are both 01, reading
    ''' it in day-month or month-day order gives the same date. Names do not always match Config.
    ''' Config.MdlYerlesimAnalizi pairs with MdlLantek here, Config.MdlTeklifYusal with
    ''' MdlTeklifYsl, and Config.MAGTeknikServis with MdlMAGTeknikServis, so pairing the two classes
    ''' by property name misses these. MdlSatisSonrasiDestekTeklif has a date here even though its
    ''' Teklif Onay counterpart does not.
    ''' </summary>
    Public Class LisansSuresi
        ''' <summary>
        ''' Crm
        ''' </summary>
        Public Shared Property MdlCrm() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Cari
        ''' </summary>
        Public Shared Property MdlCari() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Urun
        ''' </summary>
        Public Shared Property MdlUrun() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Fatura
        ''' </summary>
        Public Shared Property MdlFatura() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' İrsaliye
        ''' </summary>
        Public Shared Property MdlIrsaliye() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Finans
        ''' </summary>
        Public Shared Property MdlFinans() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Kasa
        ''' </summary>
        Public Shared Property MdlFinansKasa() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Banka
        ''' </summary>
        Public Shared Property MdlFinansBanka() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Çek Senet
        ''' </summary>
        Public Shared Property MdlFinansCekSenet() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Finans Bütçe
        ''' </summary>
        Public Shared Property MdlFinansButce() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Satış
        ''' </summary>
        Public Shared Property MdlSatis() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Date for Config.MdlArac. It sits between the sales and order entries rather than at the
        ''' end of the list, and unlike its neighbours it has no summary. Its default is the same
        ''' 1900 date as the rest.
        ''' </summary>
        Public Shared Property MdlArac() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Sipariş
        ''' </summary>
        Public Shared Property MdlSiparis() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Teklif
        ''' </summary>
        Public Shared Property MdlTeklif() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Teklif Onay
        ''' </summary>
        Public Shared Property MdlTeklifOnay() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Satış Sonrası Destek
        ''' </summary>
        Public Shared Property MdlSatisSonrasiDestek() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Satış Sonrası Destek Teklif
        ''' </summary>
        Public Shared Property MdlSatisSonrasiDestekTeklif() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Satinalma
        ''' </summary>
        Public Shared Property MdlSatinAlma() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Satinalma Talep
        ''' </summary>
        Public Shared Property MdlSatinAlmaTalep() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Satinalma Teklif
        ''' </summary>
        Public Shared Property MdlSatinAlmaTeklif() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Satinalma Sipariş
        ''' </summary>
        Public Shared Property MdlSatinAlmaSiparis() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Muhasebe
        ''' </summary>
        Public Shared Property MdlMuhasebe() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Sevk
        ''' </summary>
        Public Shared Property MdlSevk() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Depo
        ''' </summary>
        Public Shared Property MdlDepo() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Parti
        ''' </summary>
        Public Shared Property MdlParti() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Hizmet
        ''' </summary>
        Public Shared Property MdlHizmet() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Uretim
        ''' </summary>
        Public Shared Property MdlUretim() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Uretim Recete
        ''' </summary>
        Public Shared Property MdlUretimRecete() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Uretim Mrp
        ''' </summary>
        Public Shared Property MdlUretimMrp() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Uretim Emir
        ''' </summary>
        Public Shared Property MdlUretimEmir() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Uretim Is Emri
        ''' </summary>
        Public Shared Property MdlUretimIsEmri() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Kalite
        ''' </summary>
        Public Shared Property MdlKalite() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Kalite Toplantı
        ''' </summary>
        Public Shared Property MdlKaliteToplanti() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Kalite Eğitim
        ''' </summary>
        Public Shared Property MdlKaliteEgitim() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Demirbas
        ''' </summary>
        Public Shared Property MdlDemirbas() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' IK
        ''' </summary>
        Public Shared Property MdlIK() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' IK Puantaj
        ''' </summary>
        Public Shared Property MdlIKPuantaj() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Filo
        ''' </summary>
        Public Shared Property MdlFilo() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Hızlı Satış
        ''' </summary>
        Public Shared Property MdlHizliSatis() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Mutabakat
        ''' </summary>
        Public Shared Property MdlMutabakat() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Obredex Teklif
        ''' </summary>
        Public Shared Property MdlObredexTeklif() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Dış Ticaret
        ''' </summary>
        Public Shared Property MdlDisTicaret() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Lantek
        ''' </summary>
        Public Shared Property MdlLantek() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Nestning
        ''' </summary>
        Public Shared Property MdlNestning() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Teklif Yasal
        ''' </summary>
        Public Shared Property MdlTeklifYsl() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Etiket Olusturma Tarihi
        ''' </summary>
        Public Shared Property MdlEtiket() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' TaskMngMelratoServis
        ''' </summary>
        Public Shared Property MdlMelratoServis() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Pdks Rapor
        ''' </summary>
        Public Shared Property MdlPDKS() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Isıl İşlem
        ''' </summary>
        Public Shared Property MdlIsilIslem() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' TaskMusteriTalep
        ''' </summary>
        Public Shared Property MdlMusteriTalep() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Kurumsal Raporlama
        ''' </summary>
        Public Shared Property MdlKurumsalRaporlama() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Rota
        ''' </summary>
        Public Shared Property MdlRota() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Maliyet
        ''' </summary>
        Public Shared Property MdlMaliyet() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' Bildirim
        ''' </summary>
        Public Shared Property MdlBildirim() As DateTime = CDate("01.01.1900")

        ''' <summary>
        ''' MAG Teknik Servis
        ''' </summary>
        Public Shared Property MdlMAGTeknikServis() As DateTime = CDate("01.01.1900")
    End Class

End Class
