' Declares plain data containers, nested inside ModelCariGrup, with no behavior of their own.
' Every member is a public field or an auto-property, so reading or writing them never validates
' or triggers anything. Two classes form hierarchies. CARFIS carries a List(Of CARHAR), and
' CARKART carries six lists of the sibling classes ADRESLER, MUHKONTROL, KIMLIKLER, STKTEDARIK,
' RESIMLER and TCARGENEL, so one filled object holds a record together with its child rows. The
' classes differ in how an unset member looks: some start at 0, an empty string or the 1900 date,
' CARKONT starts at Nothing, and the rest keep the language defaults.
Namespace Data.Eta.Models
''' <summary>
''' The outer class has no members of its own and acts only as a container. Code outside it must
''' qualify the nested types, as in ModelCariGrup.CARHAR, while the nested classes can name each
''' other directly, which is how CARKART declares its lists.
''' </summary>
Public Class ModelCariGrup

    ''' <summary>
    ''' This is the one field-bearing class here that uses auto-implemented properties with no
    ''' initializers. Its strings therefore start as Nothing rather than an empty string, and its
    ''' integers start at 0. Because they are properties rather than fields, code that enumerates
    ''' properties by reflection will see them.
    ''' </summary>
    Public Class CARMUHGRUP
        Public Property CMGGRUPKOD As String
        Public Property CMGGRUPADI As String
        Public Property CMGGRUPOZKOD As String
        Public Property CMGISLEMNO As Integer
        Public Property CMGMUHKOD As String
        Public Property CMGGCFLAG As Integer
        Public Property CMGCSKENDIFLAG As Integer
        Public Property CMGIADEFLAG As Integer
        Public Property CMGMUHACK As String

    End Class

    ''' <summary>
    ''' Every member is nullable, so a value that was never set stays Nothing instead of falling
    ''' back to 0 or a default date. Readers must check HasValue or use GetValueOrDefault before
    ''' doing arithmetic; otherwise an unset amount propagates Nothing through lifted operators.
    ''' </summary>
    Public Class CARKONT
        Public CARKONTCARKOD As String
        Public CARKONTTARIH As Date?
        Public CARKONTCARBORC As Decimal?
        Public CARKONTCARALACAK As Decimal?
        Public CARKONTCARBAKIYE As Decimal?
    End Class

    ''' <summary>
    ''' Every field is initialized, so a freshly created instance never holds Nothing. A string
    ''' reads as "", a number as 0, and each date as the value parsed from "01.01.1900". Code that
    ''' tests for "not set" on this class must compare against those values, not against Nothing.
    ''' </summary>
    Public Class CARHAR
        ''' <summary>
        ''' CDate parses this string once per field for every new instance. Because day and month
        ''' are both 01, reading it as day-month or month-day gives the same day, so the culture's
        ''' field order does not change the result.
        ''' </summary>
        Public CARHARTAR As Date = CDate("01.01.1900")
        Public CARHARREFNO As Integer = 0
        Public CARHARTIPI As Integer = 0
        Public CARHARKAYONC As Integer = 0
        Public CARHAROZELFIS As Integer = 0
        Public CARHARKAYNAK As Integer = 0
        Public CARHARKARREFNO As Integer = 0
        Public CARHARMUHREFNO As Integer = 0
        Public CARHARCARKOD As String = ""
        Public CARHARCARUNVAN As String = ""
        Public CARHARCARKARSIKOD As String = ""
        Public CARHARCARKARSIUNVAN As String = ""
        Public CARHARSIRANO As Integer = 0
        Public CARHARISTIPNO As Integer = 0
        Public CARHARISTIPKOD As String = ""
        Public CARHAREVRAKNO As String = ""
        Public CARHARACIKLAMA As String = ""
        Public CARHARGCFLAG As Integer = 0
        ''' <summary>
        ''' Amounts are Decimal rather than Double, so sums of many rows keep exact decimal cents
        ''' without binary rounding drift.
        ''' </summary>
        Public CARHARTUTAR As Decimal = 0
        Public CARHARDOVKOD As String = ""
        Public CARHARDOVTUR As String = ""
        Public CARHARDOVTUTAR As Decimal = 0
        Public CARHARVADETAR As Date = CDate("01.01.1900")
        Public CARHARVALORTAR As Date = CDate("01.01.1900")
        Public CARHAROZKOD As String = ""
        Public CARHARCSKENDI As Integer = 0
        Public CARHARODENDI As Integer = 0
        Public CARHARACIKLAMA1 As String = ""
        Public CARHARACIKLAMA2 As String = ""
        Public CARHARACIKLAMA3 As String = ""
        Public CARHARMUHKOD As String = ""
        Public CARHARMASMER As String = ""
        Public CARHARIADEFLAG As Integer = 0
        Public CARHARKDVVADESI As Date = CDate("01.01.1900")
        Public CARHARKDVTUTAR As Decimal = 0
        Public CARHARTOPREFNO As Integer = 0
        Public CARHAREKCHAR1 As String = ""
        Public CARHAREKCHAR2 As String = ""
        Public CARHAREKINT1 As Integer = 0
        Public CARHAREKINT2 As Integer = 0
        Public CARHAREKDATE1 As Date = CDate("01.01.1900")
        Public CARHAREKDATE2 As Date = CDate("01.01.1900")
        Public CARHAREKTUT1 As Decimal = 0
        Public CARHAREKTUT2 As Decimal = 0
        Public CARHAREKMIK1 As Decimal = 0
        Public CARHAREKMIK2 As Decimal = 0
        Public CARHAREKDOVTUT1 As Decimal = 0
        Public CARHAREKDOVTUT2 As Decimal = 0
        Public CARHAREKORAN1 As Decimal = 0
        Public CARHAREKORAN2 As Decimal = 0
        Public CARHARDOVKOD2 As String = ""
        Public CARHARDOVTUR2 As String = ""
        Public CARHARDOVTUTAR2 As Decimal = 0
        Public CARHARDOVKUR As Decimal = 0
        Public CARHARDOVKUR2 As Decimal = 0
        Public CARHARODENEN As Decimal = 0
        Public CARHARKALAN As Decimal = 0
        Public CARHARODEREFNO As Integer = 0
        Public CARHARODESIRANO As Integer = 0
        Public CARHARDISTIP As Integer = 0
        Public CARHARDISKOD As String = ""
    End Class

    ''' <summary>
    ''' None of these fields has an initializer. Strings start as Nothing, numbers as 0, and Date
    ''' fields as Date.MinValue (year 1), which differs from the 1900 value CARHAR uses. A CARFIS
    ''' copied into a CARHAR without mapping dates therefore carries year 1, not 1900.
    ''' </summary>
    Public Class CARFIS

        Public CARFISTAR As Date

        Public CARFISREFNO As Integer

        Public CARFISTIPI As Integer

        Public CARFISKAYONC As Integer

        Public CARFISOZELFIS As Integer

        Public CARFISKAYNAK As Integer

        Public CARFISKARREFNO As Integer

        Public CARFISMUHREFNO As Integer

        Public CARFISCARKOD As String

        Public CARFISCARUNVAN As String

        Public CARFISCARKARSIKOD As String

        Public CARFISCARKARSIUNVAN As String

        Public CARFISOZKOD1 As String

        Public CARFISOZKOD2 As String

        Public CARFISOZKOD3 As String

        Public CARFISACIKLAMA1 As String

        Public CARFISACIKLAMA2 As String

        Public CARFISACIKLAMA3 As String

        Public CARFISEVRAKNO1 As String

        Public CARFISEVRAKNO2 As String

        Public CARFISEVRAKNO3 As String

        Public CARFISDOVTAR As Date

        Public CARFISHAZKOD As String

        Public CARFISHAZTAR As Date

        Public CARFISHAZNOT As String

        Public CARFISKONTKOD As String

        Public CARFISKONTTAR As Date

        Public CARFISKONTNOT As String

        Public CARFISONAYKOD As String

        Public CARFISONAYTAR As Date

        Public CARFISONAYNOT As String

        Public CARFISMASMER As String

        Public CARFISTOPREFNO As Integer

        Public CARFISSEVNO As Integer

        Public CARFISISYKOD As String

        Public CARFISDOVKOD As String

        Public CARFISDOVTUR As String

        ''' <summary>
        ''' Decimal keeps the rate exact to its stored digits. For example, 32.5 times an amount of
        ''' 100 gives 3250 exactly.
        ''' </summary>
        Public CARFISDOVKUR As Decimal

        Public CARFISKARTDOVTOP As Decimal

        Public CARFISTRNTAR As Date

        Public CARFISTRNREFNO As Integer

        Public CARFISTRNTIPI As Integer

        ''' <summary>
        ''' The list starts as Nothing. Callers must assign a new List(Of CARHAR) before calling
        ''' Add, or the first Add throws a NullReferenceException. Each element is a full CARHAR
        ''' with its own copies of date and code fields, so the list does not share values with the
        ''' CARFIS fields above it.
        ''' </summary>
        Public CARHARLIST As List(Of CARHAR)


    End Class

    ''' <summary>
    ''' Only CARLISFIYNO has an initializer. The other strings start as Nothing, numbers as 0, dates
    ''' as Date.MinValue, and the six child lists as Nothing. Code that reads a partly filled
    ''' CARKART should expect Nothing in any string except CARLISFIYNO.
    ''' </summary>
    Public Class CARKART

        Public CARKOD As String

        Public CARUNVAN As String

        Public CARUNVAN2 As String

        Public CARUNVAN3 As String

        Public CARYETKILI As String

        Public CARYETKILI2 As String

        Public CARYETKILI3 As String

        Public CAROZKOD1 As String

        Public CAROZKOD2 As String

        Public CAROZKOD3 As String

        Public CAROZKOD4 As String

        Public CAROZKOD5 As String

        Public CARDOVKOD1 As String

        Public CARDOVTUR1 As String

        Public CARDOVKOD2 As String

        Public CARDOVTUR2 As String

        Public CARDOVKOD3 As String

        Public CARDOVTUR3 As String

        Public CARDOVKOD4 As String

        Public CARDOVTUR4 As String

        Public CARDOVKOD5 As String

        Public CARDOVTUR5 As String

        Public CARVERDAIRE As String

        Public CARVERHESNO As String

        Public CAROZELKARTNO As String

        Public CARODASICILNO As String

        Public CARACIK1 As String

        Public CARACIK2 As String

        Public CARACIK3 As String

        Public CARACIK4 As String

        Public CARACIK5 As String

        ''' <summary>
        ''' The type is an enum, so an unset field holds the enum's zero value, whether or not that
        ''' value has a named member.
        ''' </summary>
        Public CARCALFLAG As ElleVel.Obredex.Enums.Eta.CalFlag

        Public CARDERECE As String

        Public CARUYARI As String

        Public CARISKYUZ As Decimal

        Public CARMUAFGUN As Integer

        Public CARTAHSILKOD As String

        Public CARTAHSILACK As String

        Public CARKREDILIMIT As Decimal

        Public CARRISKLIMIT As Decimal

        Public CARSIPALIMLIMIT As Decimal

        Public CARSIPSATIMLIMIT As Decimal

        Public CARHESAPGUN As Integer

        Public CARVADENO As String

        Public CARODEPLANGRUPNO As String

        Public CARTAKSITGRUPNO As String

        Public CARMUTABAKATTAR As Date

        Public CARMUTABAKATTUT As Decimal

        Public CARGRUPKODU As String

        Public CARSEKTORKODU As String

        Public CARBOLGEKODU As String

        Public CARSTKALISFIYNO As String

        Public CARSTKSATISFIYNO As String

        ''' <summary>
        ''' This is the only CARKART member given a starting value. It reads as "" on a new instance
        ''' while its sibling strings read as Nothing, so a String.IsNullOrEmpty check treats both
        ''' the same but an equality test against Nothing does not.
        ''' </summary>
        Public CARLISFIYNO As String = ""

        Public CARKEFILKODU1 As String

        Public CARKEFILKODU2 As String

        Public CARKEFILKODU3 As String

        Public CARKEFILKODU4 As String

        Public CARKEFILKODU5 As String

        Public CARMUHTIPI As Integer

        Public CARMUHKODU As String

        Public CARYAZADRNO As Integer

        Public CARFATADRNO As Integer

        Public CARIRSADRNO As Integer

        ''' <summary>
        ''' This field and the following two are independent stored values. Nothing here keeps
        ''' CARBAKIYE in step with CARBORCTOP and CARALACAKTOP, so whoever fills the object must set
        ''' all three consistently.
        ''' </summary>
        Public CARBORCTOP As Decimal

        Public CARALACAKTOP As Decimal

        Public CARBAKIYE As Decimal

        Public CARKREDIDOVKOD As String

        Public CARKREDIDOVTUR As String

        Public CARRISKDOVKOD As String

        Public CARRISKDOVTUR As String

        Public CARTEMINATTUT As Decimal

        Public CARTEMDOVKOD As String

        Public CARTEMDOVTUR As String

        Public CARGRUPKOD As String

        Public CARKARALISTEFLAG As Integer

        Public CARKARALISTEACK As String

        Public CARSEVNO As Integer

        Public CARGIRIRSTOP As Decimal

        Public CARCIKIRSTOP As Decimal

        Public CARGIRSIPTOPTUT As Decimal

        Public CARCIKSIPTOPTUT As Decimal

        Public CARGIRSIPTUTFLAG As Integer

        Public CARGIRSIPMINTUT As Decimal

        Public CARGIRSIPMAXTUT As Decimal

        Public CARCIKSIPTUTFLAG As Integer

        Public CARCIKSIPMINTUT As Decimal

        Public CARCIKSIPMAXTUT As Decimal

        Public CAROZELBORCTOP As Decimal

        Public CAROZELALACAKTOP As Decimal

        Public CAROZELBAKIYE As Decimal

        Public CAREKCHAR1 As String

        Public CAREKCHAR2 As String

        Public CAREKINT1 As Integer

        Public CAREKINT2 As Integer

        Public CAREKDATE1 As Date

        Public CAREKDATE2 As Date

        Public CAREKDBL1 As Decimal

        Public CAREKDBL2 As Decimal

        Public CAREFATFLAG As Integer

        Public CAREFATSENARYO As Integer

        Public CAREFATEMAIL As String

        Public CAREFATDONEMTIP As Integer

        Public CAREFATDONEMDEG As Integer

        ''' <summary>
        ''' Each of the six lists starts as Nothing. A caller adding addresses, images or other
        ''' child rows must create the list first, and a reader must treat Nothing and an empty list
        ''' as distinct states.
        ''' </summary>
        Public LISTADRESLER As List(Of ADRESLER)

        Public LISTMUHKONTROL As List(Of MUHKONTROL)

        Public LISTKIMLIKLER As List(Of KIMLIKLER)

        Public LISTSTKTEDARIK As List(Of STKTEDARIK)

        Public LISTRESIMLER As List(Of RESIMLER)

        ''' <summary>
        ''' The element type is TCARGENEL, the sibling class with one slot for each value type.
        ''' </summary>
        Public LISTGENEL As List(Of TCARGENEL)
    End Class

    ''' <summary>
    ''' None of the fields is initialized, so strings are Nothing and dates are Date.MinValue on a
    ''' new instance. The five decimal fields from CARFIYISKYUZ1 to CARFIYISKYUZ5 are separate
    ''' values; nothing here combines them.
    ''' </summary>
    Public Class CARFIYAT
        Public CARFIYKODTIP As Integer
        Public CARFIYKOD As String
        Public CARFIYADI As String
        Public CARFIYACIKLAMA As String
        Public CARFIYITEMNO As Integer
        Public CARFIYSTKTIP As Integer
        Public CARFIYSTKKOD As String
        Public CARFIYDEPKOD As String
        Public CARFIYBASMIKTAR As Decimal
        Public CARFIYBITMIKTAR As Decimal
        Public CARFIYNO As String
        Public CARFIYTUTAR As Decimal
        Public CARFIYDOVKOD As String
        Public CARFIYDOVTUR As String
        Public CARFIYISKYUZ1 As Decimal
        Public CARFIYISKYUZ2 As Decimal
        Public CARFIYISKYUZ3 As Decimal
        Public CARFIYISKYUZ4 As Decimal
        Public CARFIYISKYUZ5 As Decimal
        Public CARFIYKDVNO As Integer
        Public CARFIYKDVFLAG As Integer
        ''' <summary>
        ''' A Date field is paired with a separate String field here and again below, so the two
        ''' parts live apart and any combining into one point in time happens outside this class.
        ''' </summary>
        Public CARFIYBASTAR As Date
        Public CARFIYBASSAAT As String
        Public CARFIYBITTAR As Date
        Public CARFIYBITSAAT As String
        Public CARFIYTARTIP As Integer
        Public CARFIYTARGUN As Integer
        Public CARFIYSAAT1 As String
        Public CARFIYSAAT2 As String
    End Class

    ''' <summary>
    ''' This is a flat row with no initializers: strings start as Nothing and integers as 0.
    ''' </summary>
    Public Class CARFISTIP
        Public CARFTMODUL As Integer
        Public CARFTNO As Integer
        Public CARFTKOD As String
        Public CARFTACIKLAMA As String
        Public CARFTONAY As Integer
        Public CARFTEVRAKNO As Integer
        Public CARFTDIZDOS As String
        Public CARFTMUHFTNO As Integer
        Public CARFTMUHGRUP As String
        Public CARFTKARFTNO As Integer
    End Class

    ''' <summary>
    ''' CARBANKARTSONYIL and CARBANKARTSONAY are stored as two separate integers rather than one
    ''' Date, so no date validation applies to them in this class.
    ''' </summary>
    Public Class CARBANKA
        Public CARBANCARKOD As String
        Public CARBANHESKOD As String
        Public CARBANBANKKOD As String
        Public CARBANSUBKOD As String
        Public CARBANOZKOD As String
        Public CARBANACIK1 As String
        Public CARBANACIK2 As String
        Public CARBANACIK3 As String
        Public CARBANITEMNO As Integer
        Public CARBANTIP As Integer
        Public CARBANKARTTIPKOD As String
        Public CARBANKARTNO As String
        Public CARBANKARTSONYIL As Integer
        Public CARBANKARTSONAY As Integer
        Public CARBANKARTONAY As Integer
        Public CARBANIBANNO As String
    End Class

    ''' <summary>
    ''' Every property is initialized, so a new address is already tagged with the Cari module and a
    ''' topic value of 1, and its text fields read as "". A caller who leaves ADRMODUL or ADRKONU
    ''' untouched keeps those values, not 0.
    ''' </summary>
    Public Class ADRESLER
        Public Property ADRMODUL As ElleVel.Obredex.Enums.Moduller = ElleVel.Obredex.Enums.Moduller.Cari
        ''' <summary>
        ''' This starts at 1, while the matching topic property in MUHKONTROL, KIMLIKLER, RESIMLER
        ''' and TCARGENEL starts at 0.
        ''' </summary>
        Public Property ADRKONU As Integer = 1
        Public Property ADRTIP As Integer = 0
        Public Property ADRKOD1 As String = ""
        Public Property ADRKOD2 As String = ""
        Public Property ADRREFNO As Integer = 0
        Public Property ADRITEMNO As Integer = 0
        Public Property ADRYETKILI As String = ""
        Public Property ADRADRES1 As String = ""
        Public Property ADRADRES2 As String = ""
        Public Property ADRADRES3 As String = ""
        Public Property ADRPOSTAKOD As String = ""
        Public Property ADRULKE As String = ""
        Public Property ADRIL As String = ""
        Public Property ADRILCE As String = ""
        Public Property ADRTEL1 As String = ""
        Public Property ADRTEL2 As String = ""
        Public Property ADRTEL3 As String = ""
        Public Property ADRFAX1 As String = ""
        Public Property ADRFAX2 As String = ""
        Public Property ADRFAX3 As String = ""
        Public Property ADREMAIL1 As String = ""
        Public Property ADREMAIL2 As String = ""
        Public Property ADREMAIL3 As String = ""
        Public Property ADRURL1 As String = ""
        Public Property ADRURL2 As String = ""
        Public Property ADRURL3 As String = ""
    End Class

    ''' <summary>
    ''' Each row has one typed slot per kind of value (integer, string, decimal, date). The values
    ''' are keyed by module, topic, type, code, reference and item numbers, all defaulting to 0, ""
    ''' or the 1900 date.
    ''' </summary>
    Public Class MUHKONTROL
        Public Property MUHKONTMODUL As ElleVel.Obredex.Enums.Moduller = ElleVel.Obredex.Enums.Moduller.Cari
        Public Property MUHKONTKONU As Integer = 0
        Public Property MUHKONTTIP As Integer = 0
        Public Property MUHKONTKOD As String = ""
        Public Property MUHKONTREFNO As Integer = 0
        Public Property MUHKONTISLEM As Integer = 0
        Public Property MUHKONTITEMNO As Integer = 0
        Public Property MUHKONTINT As Integer = 0
        Public Property MUHKONTSTR As String = ""
        Public Property MUHKONTDBL As Decimal = 0
        ''' <summary>
        ''' This uses the same "01.01.1900" default as CARHAR, so an unset date here compares equal
        ''' to an unset date there.
        ''' </summary>
        Public Property MUHKONTDATE As Date = CDate("01.01.1900")
    End Class

    ''' <summary>
    ''' Every property is a String except the first four numbers and the two KIMUYRUK integers.
    ''' Values that look like dates, such as KIMDOGTAR, are therefore stored as text with no parsing
    ''' or format check.
    ''' </summary>
    Public Class KIMLIKLER
        ''' <summary>
        ''' This is a plain Integer, unlike ADRMODUL and MUHKONTMODUL, which use the Moduller enum.
        ''' Assigning from that enum needs an explicit conversion under Option Strict.
        ''' </summary>
        Public Property KIMMODUL As Integer = 0
        Public Property KIMKONU As Integer = 0
        Public Property KIMKOD As String = ""
        Public Property KIMITEMNO As Integer = 0
        Public Property KIMVERDAIRE As String = ""
        Public Property KIMVERHESNO As String = ""
        Public Property KIMDOGTAR As String = ""
        Public Property KIMDOGYERI As String = ""
        Public Property KIMBABAADI As String = ""
        Public Property KIMANAADI As String = ""
        Public Property KIMCINSIYET As String = ""
        Public Property KIMMEDENIHAL As String = ""
        Public Property KIMTAHSIL As String = ""
        Public Property KIMDINI As String = ""
        Public Property KIMKANGRUBU As String = ""
        Public Property KIMNUFBELSERI As String = ""
        Public Property KIMNUFBELNO As String = ""
        Public Property KIMNUFIL As String = ""
        Public Property KIMNUFILCE As String = ""
        Public Property KIMNUFMAHKOY As String = ""
        Public Property KIMNUFCILT As String = ""
        Public Property KIMNUFAILENO As String = ""
        Public Property KIMNUFSIRA As String = ""
        Public Property KIMNUFVERYER As String = ""
        Public Property KIMNUFVERNEDEN As String = ""
        Public Property KIMNUFVERKAYIT As String = ""
        Public Property KIMNUFVERTARIH As String = ""
        Public Property KIMEHLIYETNO As String = ""
        Public Property KIMEHLIYETSINIF As String = ""
        Public Property KIMEHLVERTARIH As String = ""
        Public Property KIMSSKNO As String = ""
        Public Property KIMBAGKURNO As String = ""
        Public Property KIMPASAPORTNO As String = ""
        Public Property KIMMERNISNO As String = ""
        Public Property KIMDIGEVRAK As String = ""
        Public Property KIMOZKOD As String = ""
        Public Property KIMACIK1 As String = ""
        Public Property KIMACIK2 As String = ""
        Public Property KIMACIK3 As String = ""
        Public Property KIMUYRUKTC As Integer = 0
        Public Property KIMUYRUKDIGER As Integer = 0
        Public Property KIMDIGULKE As String = ""
    End Class

    ''' <summary>
    ''' Every property is initialized, so a new row has empty codes and zero day and quantity
    ''' values. The minimum and maximum quantities are not checked against each other here.
    ''' </summary>
    Public Class STKTEDARIK
        Public Property STKTEDSTKKOD As String = ""
        Public Property STKTEDBKOD As String = ""
        Public Property STKTEDSIRANO As Integer = 0
        Public Property STKTEDCARKOD As String = ""
        Public Property STKTEDGUN As Integer = 0
        Public Property STKTEDSIPMINMIKTAR As Decimal = 0
        Public Property STKTEDSIPMAXMIKTAR As Decimal = 0
    End Class

    ''' <summary>
    ''' All properties except RESIMDETAY are initialized. A new row has an empty path and a Nothing
    ''' image, so the image and the path can be set independently.
    ''' </summary>
    Public Class RESIMLER
        Public Property RESIMMODUL As Integer = 0
        Public Property RESIMKONU As Integer = 0
        Public Property RESIMTIP As Integer = 0
        Public Property RESIMKOD As String = ""
        Public Property RESIMREFNO As Integer = 0
        Public Property RESIMITEMNO As Integer = 0
        Public Property RESIMACIKLAMA As String = ""
        Public Property RESIMPATH As String = ""
        ''' <summary>
        ''' System.Drawing.Image implements IDisposable, and this class defines no Dispose.
        ''' Releasing the image therefore falls to whatever code creates or owns the RESIMLER
        ''' instance.
        ''' </summary>
        Public Property RESIMDETAY As System.Drawing.Image
    End Class

    ''' <summary>
    ''' Each property has a starting value, so an unused slot reads as 0, "" or the 1900 date rather
    ''' than Nothing.
    ''' </summary>
    Public Class TCARGENEL
        Public Property GENCARKOD As String = ""
        Public Property GENMODUL As Integer = 0
        Public Property GENKONU As Integer = 0
        ''' <summary>
        ''' GENINT, GENSTR, GENDBL and GENDATE are parallel slots. A row can carry one value of each
        ''' type, and readers pick the slot that matches the type they expect.
        ''' </summary>
        Public Property GENINT As Integer = 0
        Public Property GENSTR As String = ""
        Public Property GENDBL As Decimal = 0
        Public Property GENDATE As Date = CDate("01.01.1900")
    End Class

End Class
End Namespace
