' Groups plain data-carrier classes that have no methods, so each instance only holds values that
' other code fills and reads. Two styles are mixed. Some classes expose auto-properties with
' initializers, so strings start as empty text and numbers as zero. Others expose bare public
' fields, or properties without initializers, so strings start as Nothing, numbers as zero and
' dates as Date.MinValue. Code reading any member that has no initializer must check it for
' Nothing.
Namespace Data.Eta.Models
''' <summary>
''' Acts only as a container for the nested model classes and has no members of its own, so callers
''' refer to them as ModelYardimciAraclarGrup.SIRKET and so on.
''' </summary>
Public Class ModelYardimciAraclarGrup
    ' Vergi Daireleri
    Public Class VERGIDAIRELERI
        ''' <summary>
        ''' ID is the only property here and the rest are public fields, so tools that list
        ''' properties only, such as WinForms data binding, see ID alone. Nullable lets an unset ID
        ''' (Nothing) be told apart from a real ID of 0.
        ''' </summary>
        Public Property ID As Nullable(Of Integer)
        ''' <summary>
        ''' Only PlakaKodu has an initializer, so on a new instance it is empty text while IlAdi,
        ''' IlceAdi and VergiDairesiAdi stay Nothing until assigned.
        ''' </summary>
        Public PlakaKodu As String = ""
        Public IlAdi As String
        Public IlceAdi As String
        Public VergiDairesiAdi As String

    End Class
    ''' <summary>
    ''' Every member is an auto-property with an initializer, so a freshly created instance holds no
    ''' Nothing values: strings are empty, and Integer and Decimal members are zero.
    ''' </summary>
    Public Class SIRKET
        Public Property SIRKOD As String = ""
        Public Property SIRDONEM As Integer = 0
        Public Property SIRKISAADI As String = ""
        Public Property SIRUZUNADI1 As String = ""
        Public Property SIRUZUNADI2 As String = ""
        Public Property SIRYASALADI As String = ""
        Public Property SIRADRES1 As String = ""
        Public Property SIRADRES2 As String = ""
        Public Property SIRADRES3 As String = ""
        Public Property SIRACIKLAMA1 As String = ""
        Public Property SIRACIKLAMA2 As String = ""
        Public Property SIRACIKLAMA3 As String = ""
        Public Property SIROZELKOD1 As String = ""
        Public Property SIROZELKOD2 As String = ""
        Public Property SIROZELKOD3 As String = ""
        Public Property SIRPATH As String = ""
        Public Property SIRDBSERVER As String = ""
        Public Property SIRDBNAME As String = ""
        Public Property SIRDBALIAS As String = ""
        Public Property SIRDBLOCATION As String = ""
        Public Property SIRPROGRAM As String = ""
        Public Property SIRABAGFIRKOD As String = ""
        ''' <summary>
        ''' The date default is written as text, and VB converts the string to a Date each time an
        ''' instance is built, which compiles only with Option Strict Off. SIRDONSONTAR, SIREKDATE1
        ''' and SIREKDATE2 use the same conversion.
        ''' </summary>
        Public Property SIRDONBASTAR As Date = "01.01.1900"
        Public Property SIRDONSONTAR As Date = "01.01.1900"
        Public Property SIRILKISYERI As String = ""
        Public Property SIRVKNTCKN As String = ""
        Public Property SIRCALFLAG As Integer = 0
        Public Property SIREKCHAR1 As String = ""
        Public Property SIREKCHAR2 As String = ""
        Public Property SIREKINT1 As Integer = 0
        Public Property SIREKINT2 As Integer = 0
        Public Property SIREKDATE1 As Date = "01.01.1900"
        Public Property SIREKDATE2 As Date = "01.01.1900"
        ''' <summary>
        ''' 0.00 is a Double literal converted to Decimal at initialization, and the resulting value
        ''' is zero.
        ''' </summary>
        Public Property SIREKDBL1 As Decimal = 0.00
        Public Property SIREKDBL2 As Decimal = 0.00
    End Class

    ''' <summary>
    ''' Uses public fields with no initializers, so string members start as Nothing and the DateTime
    ''' members start at DateTime.MinValue, not at the 1900 text value used in SIRKET.
    ''' </summary>
    Public Class SIRKETLOG
        ''' <summary>
        ''' The first three members are Nullable(Of Integer), so an unset value reads as Nothing and
        ''' differs from 0. The REFNO and MUHINT members are plain Integer, cannot express unset,
        ''' and read 0 instead.
        ''' </summary>
        Public SIRLOGMODUL As Nullable(Of Integer)
        Public SIRLOGKONU As Nullable(Of Integer)
        Public SIRLOGKYTTIPI As Nullable(Of Integer)
        Public SIRLOGKYTKODU As String
        Public SIRLOGKYTKODU2 As String
        Public SIRLOGKYTREFNO As Integer
        Public SIRLOGKYTREFNO2 As Integer
        Public SIRLOGILKKULKOD As String
        Public SIRLOGILKTAR As DateTime
        Public SIRLOGSONKULKOD As String
        Public SIRLOGSONTAR As DateTime
        Public SIRLOGMUHINT1 As Integer
        Public SIRLOGMUHINT2 As Integer
        Public SIRLOGMUHINT3 As Integer
        Public SIRLOGMUHINT4 As Integer
        Public SIRLOGMUHINT5 As Integer
        Public SIRLOGMUHNUM1 As Decimal
        Public SIRLOGMUHNUM2 As Decimal
        Public SIRLOGMUHNUM3 As Decimal
        Public SIRLOGMUHNUM4 As Decimal
        Public SIRLOGMUHNUM5 As Decimal
        Public SIRLOGMUHTAR1 As DateTime
        Public SIRLOGMUHTAR2 As DateTime
        Public SIRLOGMUHTAR3 As DateTime
        Public SIRLOGMUHTAR4 As DateTime
        Public SIRLOGMUHTAR5 As DateTime
        Public SIRLOGMUHACK1 As String
        Public SIRLOGMUHACK2 As String
        Public SIRLOGMUHACK3 As String
        Public SIRLOGMUHACK4 As String
        Public SIRLOGMUHACK5 As String
    End Class

    ''' <summary>
    ''' Like SIRKET, every member is a property with an initializer, so all strings start empty and
    ''' ISYSEVNO starts at 0.
    ''' </summary>
    Public Class ISYERI
        Public Property ISYKOD As String = ""
        Public Property ISYUNVAN As String = ""
        Public Property ISYUNVAN2 As String = ""
        Public Property ISYUNVAN3 As String = ""
        Public Property ISYSICILNO As String = ""
        Public Property ISYYETKILI As String = ""
        Public Property ISYYETKILI2 As String = ""
        Public Property ISYYETKILI3 As String = ""
        Public Property ISYILILCE As String = ""
        Public Property ISYSIRKETTURU As String = ""
        Public Property ISYFAALTURU As String = ""
        Public Property ISYMUKELSEKLI As String = ""
        Public Property ISYHUKUKIYAP As String = ""
        Public Property ISYVERDAIREKODU As String = ""
        Public Property ISYVERDAIREADI As String = ""
        Public Property ISYVERGIHESAPNO As String = ""
        Public Property ISYOZKOD1 As String = ""
        Public Property ISYOZKOD2 As String = ""
        Public Property ISYOZKOD3 As String = ""
        Public Property ISYOZKOD4 As String = ""
        Public Property ISYOZKOD5 As String = ""
        Public Property ISYACIK1 As String = ""
        Public Property ISYACIK2 As String = ""
        Public Property ISYACIK3 As String = ""
        Public Property ISYACIK4 As String = ""
        Public Property ISYACIK5 As String = ""
        Public Property ISYSEVNO As Integer = 0

    End Class

    ''' <summary>
    ''' Public fields only, with no initializers, so each string is Nothing on a new instance.
    ''' </summary>
    Public Class PERSONEL
        Public PERKOD As String
        Public PERADSOYAD As String
        Public PERGOREV As String
        Public PEROZKOD As String
        Public PERSICILNO As String
        Public PERACIK1 As String
        Public PERACIK2 As String
        Public PERACIK3 As String
    End Class

    ''' <summary>
    ''' Public fields with no initializers: PLSCALFLAG starts at 0 and every string field at
    ''' Nothing.
    ''' </summary>
    Public Class PLSKART
        Public PLSKOD As String
        Public PLSUNVAN As String
        Public PLSUNVAN2 As String
        Public PLSUNVAN3 As String
        Public PLSOZKOD1 As String
        Public PLSOZKOD2 As String
        Public PLSOZKOD3 As String
        Public PLSOZKOD4 As String
        Public PLSOZKOD5 As String
        Public PLSACIK1 As String
        Public PLSACIK2 As String
        Public PLSACIK3 As String
        Public PLSACIK4 As String
        Public PLSACIK5 As String
        Public PLSCALFLAG As Integer
        Public PLSBOLUM As String
        Public PLSPOZISYON As String
        Public PLSPRMGRUP As String
        Public PLSARACKOD As String
    End Class

    ''' <summary>
    ''' Public fields with no initializers. The Date members start at Date.MinValue, the strings at
    ''' Nothing, and the Integer flag and count members at 0.
    ''' </summary>
    Public Class KULKART
        Public KULKOD As String
        Public KULADI As String
        Public KULSIFRE As String
        Public KULSEVKOD As String
        Public KULDEPARTMAN As String
        Public KULCALKONTFLAG As Integer
        Public KULEMAIL As String
        ''' <summary>
        ''' KULLISAN is Integer here but String in KullaniciModel, so copying a user between the two
        ''' classes needs a conversion in one direction or the other.
        ''' </summary>
        Public KULLISAN As Integer
        Public KULOZELKOD1 As String
        Public KULOZELKOD2 As String
        Public KULOZELKOD3 As String
        Public KULOZELKOD4 As String
        Public KULOZELKOD5 As String
        Public KULACIKLAMA1 As String
        Public KULACIKLAMA2 As String
        Public KULACIKLAMA3 As String
        Public KULACIKLAMA4 As String
        Public KULACIKLAMA5 As String
        Public KULYETTUTFLAG As Integer
        Public KULLOGTUTFLAG As Integer
        Public KULDEPTUTFLAG As Integer
        Public KULYETKIGRUPKOD As String
        Public KULLOGGRUPKOD As String
        Public KULDEPOGRUPKOD As String
        Public KULYETYDLDETKOD As String
        Public KULLOGYDLDETKOD As String
        Public KULISBASTAR As Date
        Public KULISSONTAR As Date
        Public KULILKSIRKET As String
        Public KULILKMODUL As Integer
        Public KULILKTARTIP As Integer
        Public KULILKTARIH As Date
        Public KULSONGIRTAR As Date
        ''' <summary>
        ''' Entry and exit times are kept as strings apart from the Date members KULSONGIRTAR and
        ''' KULSONCIKTAR, so this class neither checks the time text nor joins it to the date.
        ''' </summary>
        Public KULSONGIRSAAT As String
        Public KULSONCIKTAR As Date
        Public KULSONCIKSAAT As String
        Public KULKARTACTAR As Date
        Public KULISLSEVNO As Integer
        Public KULSIFREMAXGUN As Integer
        Public KULSIFRESONTAR As Date
        Public KULKISGRUPKOD As String
        Public KULDEFYAZICI As String
        Public KULYAZOZKOD As String
        Public KULMSGDOGRULA As String
        Public KULMESHATA As String
        Public KULMESUYARI As String
        Public KULMESBILGI As String
        Public KULMESEMIN As String
        Public KULMESYARDIM As String
        Public KULMES07 As String
        Public KULMES08 As String
        Public KULMES09 As String
        Public KULMES10 As String
        Public KULSBDDZNFLAG As Integer
    End Class

    ''' <summary>
    ''' Public fields without initializers. The Decimal price, rate and discount members start at 0,
    ''' strings at Nothing, and HIZEKDATE1 and HIZEKDATE2 at Date.MinValue.
    ''' </summary>
    Public Class HIZMET
        Public HIZKOD As String
        Public HIZADI As String
        Public HIZGRUPKOD As String
        Public HIZBIRIM As String
        Public HIZKATSAYI As Decimal
        Public HIZBRMFIYAT As Decimal
        Public HIZFIYTUTAR As Decimal
        Public HIZFIYDOVKOD As String
        Public HIZFIYDOVTUR As String
        Public HIZOZKOD1 As String
        Public HIZOZKOD2 As String
        Public HIZOZKOD3 As String
        Public HIZOZKOD4 As String
        Public HIZOZKOD5 As String
        Public HIZACIK1 As String
        Public HIZACIK2 As String
        Public HIZACIK3 As String
        Public HIZACIK4 As String
        Public HIZACIK5 As String
        Public HIZBARKOD As String
        Public HIZMUHKOD As String
        Public HIZGENKDVNO As Integer
        Public HIZGENKDVFLAG As Integer
        Public HIZGENISK1 As Decimal
        Public HIZGENISK2 As Decimal
        Public HIZGENISK3 As Decimal
        Public HIZGENISK4 As Decimal
        Public HIZGENISK5 As Decimal
        Public HIZSIPTEMGUN As Integer
        Public HIZMALMUHKOD As String
        Public HIZYANMUHKOD As String
        Public HIZOTVORAN As Decimal
        Public HIZOTVTUTAR As Decimal
        Public HIZOTVVERGIKOD As String
        Public HIZEKVERGIKOD As String
        Public HIZEKCHAR1 As String
        Public HIZEKCHAR2 As String
        Public HIZEKINT1 As Integer
        Public HIZEKINT2 As Integer
        Public HIZEKDATE1 As Date
        Public HIZEKDATE2 As Date
        Public HIZEKDBL1 As Decimal
        Public HIZEKDBL2 As Decimal
        Public HIZALSTEVKOD As String
        Public HIZSATTEVKOD As String
        Public HIZTEVMUHKOD As String

    End Class

    ''' <summary>
    ''' Unlike SIRKET, these auto-properties have no initializers, so strings start as Nothing,
    ''' Integer members at 0 and KULGECTAR at Date.MinValue.
    ''' </summary>
    Public Class KullaniciModel
        Public Property KULKOD As String
        Public Property KULADI As String
        Public Property KULSIFRE As String
        Public Property KULSEVNO As Integer
        Public Property KULDEPARTMAN As String
        Public Property KULFLAG As Integer
        Public Property KULLISAN As String
        Public Property KULOZELKOD1 As String
        Public Property KULOZELKOD2 As String
        Public Property KULOZELKOD3 As String
        Public Property KULOZELKOD4 As String
        Public Property KULOZELKOD5 As String
        Public Property KULACIKLAMA1 As String
        Public Property KULACIKLAMA2 As String
        Public Property KULACIKLAMA3 As String
        Public Property KULACIKLAMA4 As String
        Public Property KULACIKLAMA5 As String
        Public Property KULGRUPKOD As String
        Public Property KULGECTAR As Date
        ''' <summary>
        ''' KULFOTO and KULBANNER hold System.Drawing.Image references, which are IDisposable. This
        ''' class has no Dispose, so whoever creates or replaces an image must dispose it.
        ''' </summary>
        Public Property KULFOTO As Drawing.Image
        Public Property KULMAILADI As String
        Public Property KULMAIL As String
        Public Property KULMAILSIFRE As String
        ''' <summary>
        ''' The port is stored as a String and KULMAILSSL as an Integer, so code that builds a mail
        ''' connection from this model has to convert the port text to a number itself.
        ''' </summary>
        Public Property KULMAILPORT As String
        Public Property KULMAILHOST As String
        Public Property KULMAILSSL As Integer
        Public Property KULMAILIMZA As String
        Public Property KULBANNER As Drawing.Image
        Public Property KULYONETICIFLAG As Integer
        Public Property KULYETKIKOD As Integer
        Public Property KULYETKIKODMOBIL As Integer
        Public Property KULKISITKOD As String
        Public Property KULTEMA As String
        Public Property KULADMINFLAG As Integer
        Public Property KULGOREV As String
    End Class

    Public Class OZELKOD
        ''' <summary>
        ''' All five properties are initialized, so a new item has 0 for module, subject and item
        ''' number and empty text for code and description.
        ''' </summary>
        Public Property OZKODMODUL As Integer = 0 ' Int
        Public Property OZKODKONU As Integer = 0 ' Int 
        Public Property OZKODITEMNO As Integer = 0 ' Int
        Public Property OZKODKODU As String = "" ' Kod
        Public Property OZKODACIKLAMA As String = "" ' Aciklama
    End Class

    ''' <summary>
    ''' Holds the keys and the data of one picture. Every Integer and String property is initialized
    ''' to 0 or empty text.
    ''' </summary>
    Public Class RESIMLER2

        Public Property RESIMMODUL As Integer = 0
        Public Property RESIMKONU As Integer = 0
        Public Property RESIMTIP As Integer = 0
        Public Property RESIMKOD As String = ""
        Public Property RESIMREFNO As Integer = 0
        Public Property RESIMITEMNO As Integer = 0
        Public Property RESIMACIKLAMA As String = ""
        Public Property RESIMPATH As String = ""
        ''' <summary>
        ''' RESIMDETAY has no initializer, so on a new instance it is Nothing rather than an empty
        ''' array. Readers must check it before using Length or writing its bytes.
        ''' </summary>
        Public Property RESIMDETAY As Byte()
    End Class


End Class
End Namespace
