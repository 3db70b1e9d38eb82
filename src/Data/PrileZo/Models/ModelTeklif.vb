' Declares plain data classes for a document made of a header, its lines and related records, with
' no logic beyond default values. TTEKFIS is the header and carries two lists, one of TTEKHAR
' lines and one of TSTKHAROZELLIK records; each TTEKHAR can in turn hold one TTEKSAT.
' TTEKFISTOPLAM and TTEKHARTOPLAM are parallel total records, and TTEKFISONAY records an approval
' step using the TeklifOnayDurum enum from the imported namespace. Apart from those object
' references, records are tied together only by integer fields that callers fill, and nothing here
' validates or recalculates any value.
Imports ElleVel.Obredex.Enums

Namespace Data.PrileZo.Models
''' <summary>
''' Has no members of its own and only qualifies the nested classes, so outside code names them as
''' ModelTeklif.TTEKFIS and so on, as TTEKHAR does for TTEKSAT.
''' </summary>
Public Class ModelTeklif


#Region "Model Fiş"

   'tekfis
   Public Class TTEKFIS
      Public Property TEKFISID As Integer = 0
      ''' <summary>
      ''' The string literal is converted to Date at run time when each object is built, which needs
      ''' Option Strict off and a culture that accepts the dotted form; since day and month are both
      ''' 1, either order gives 1 January 1900. An unset date therefore reads as that date, not as
      ''' Date.MinValue or Nothing, so checks for "no date" must compare against it.
      ''' </summary>
      Public Property TEKFISTAR As Date = "01.01.1900"
      Public Property TEKFISSIPREFNO As Integer = 0
      Public Property TEKFISEVRAKNO As String = ""
      Public Property TEKFISEVRAKNO2 As String = ""
      ''' <summary>
      ''' TEKFISTASKOD and TEKFISTASUNVAN are public fields, not properties like their neighbours,
      ''' so code that lists members through Type.GetProperties or binds to properties will not see
      ''' them and must read or write them by name.
      ''' </summary>
      Public TEKFISTASKOD As String = ""
      Public TEKFISTASUNVAN As String = ""

      Public Property TEKFISODEMESEKLI As String = ""
      Public Property TEKFISTESLIMATSEKLI As String = ""
      Public Property TEKFISTESLIMATSURE As Date = "01.01.1900"
      Public Property TEKFISGECERLILIKSURE As Date = "01.01.1900"
      Public Property TEKFISVADETAR As Date = "01.01.1900"

      Public Property TEKFISCARTIP As String = ""
      Public Property TEKFISCARKOD As String = ""
      Public Property TEKFISCARUNVAN As String = ""

      Public Property TEKFISYETKILI As String = ""
      Public Property TEKFISVERDAIRE As String = ""
      Public Property TEKFISVERHESNO As String = ""
      Public Property TEKFISEPOSTA As String = ""

      Public Property TEKFISOZKOD1 As String = ""
      Public Property TEKFISOZKOD2 As String = ""
      Public Property TEKFISOZKOD3 As String = ""
      Public Property TEKFISACIKLAMA As String = ""

      Public Property TEKFISSATKOD As String = ""
      Public Property TEKFISCARADR1 As String = ""
      Public Property TEKFISCARADR2 As String = ""
      Public Property TEKFISCARADR3 As String = ""
      Public Property TEKFISCARULKE As String = ""
      Public Property TEKFISCARIL As String = ""
      Public Property TEKFISCARILCE As String = ""

      Public Property TEKFISCARTEL As String = ""
      Public Property TEKFISCARTEL2 As String = ""
      Public Property TEKFISCARTEL3 As String = ""


      Public Property TEKFISDOVKOD As String = ""
      Public Property TEKFISDOVKUR As Decimal = 0
      Public Property TEKFISDOVTAR As Date = "01.01.1900"
      Public Property TEKFISDOVTUR As String = ""

      ''' <summary>
      ''' These totals are stored values only; nothing in this class sums the TEKHAREKET lines into
      ''' them, so they stay 0 until a caller sets them.
      ''' </summary>
      Public Property TEKFISGENDOVTOP As Decimal = 0
      Public Property TEKFISMALTOP As Decimal = 0
      Public Property TEKFISINDTOP As Decimal = 0
      Public Property TEKFISKDVMATRAHI As Decimal = 0
      Public Property TEKFISKDVTUTARI As Decimal = 0
      Public Property TEKFISGENTOP As Decimal = 0


      Public Property TEKFISILKTAR As Date = "01.01.1900"
      Public Property TEKFISSONTAR As Date = "01.01.1900"
      Public Property TEKFISILKKULKOD As String = ""
      Public Property TEKFISSONKULKOD As String = ""

      Public Property TEKFISSEVKCARKOD As String = ""
      Public Property TEKFISSEVKCARUNVAN As String = ""
      Public Property TEKFISSEVKYETKILI As String = ""
      Public Property TEKFISIHRAC As Integer = 0
      Public Property TEKFISILETISIM As Integer = 0
      Public Property TEKFISNAKLIYE As String = ""
      Public Property TEKFISPOSTAKODU As String = ""
      Public Property TEKFISFATADRTIP As Integer = 0
      Public Property TEKFISFATADR1 As String = ""
      Public Property TEKFISFATADR2 As String = ""
      Public Property TEKFISFATADR3 As String = ""
      Public Property TEKFISFATULKE As String = ""
      Public Property TEKFISFATIL As String = ""
      Public Property TEKFISFATILCE As String = ""
      Public Property TEKFISFATPOSTAKODU As String = ""
      Public Property TEKFISGENISKYUZ As Decimal = 0
      Public Property TEKFISGENISKTUT As Decimal = 0
      Public Property TEKFISKALINDTYOP As Decimal = 0
      Public Property TEKFISKAYNAK As Integer = 0
      Public Property TEKFISBASFLAG As Integer = 0
      Public Property TEKFISDEPOKOD As String = ""
      Public Property TEKFISHAZKOD As String = ""
      Public Property TEKFISKONTKOD As String = ""
      Public Property TEKFISONAYKOD As String = ""
      Public Property TEKFISKONTNOT As String = ""
      Public Property TEKFISHAZNOT As String = ""
      Public Property TEKFISONAYNOT As String = ""
      Public Property TEKFISKONTTAR As Date = "01.01.1900"
      Public Property TEKFISHAZTAR As Date = "01.01.1900"
      Public Property TEKFISONAYTAR As Date = "01.01.1900"
      Public Property TEKFISTALEPNO As String = ""
      Public Property TEKFISSEVNO As Integer = 0
      ''' <summary>
      ''' This initializer runs each time a TTEKFIS is constructed and takes whatever
      ''' Islemler.Ozellikler.IsyeriKodu returns at that moment; a later change to that value does
      ''' not reach objects already built.
      ''' </summary>
      Public Property TEKFISISYKOD As String = Islemler.Ozellikler.IsyeriKodu

      ''' <summary>
      ''' From here to TEKFISARACPLAKA the members are again fields rather than properties, with the
      ''' same reflection and binding limits as TEKFISTASKOD.
      ''' </summary>
      Public TEKFISVERKIMTIP As Integer = 0
      Public TEKFISVERKIMNO As String = ""
      Public TEKFISTESLIMEDEN As String = ""
      Public TEKFISSURUCUKODU As String = ""
      Public TEKFISSURUCUADI As String = ""
      Public TEKFISSURUCUSOYADI As String = ""
      Public TEKFISSURUCUTCNO As String = ""
      Public TEKFISARACPLAKA As String = ""

      ''' <summary>
      ''' These are plain strings, separate from the TeklifOnayDurum enum used in TTEKFISONAY;
      ''' nothing here keeps the two in step.
      ''' </summary>
      Public Property SONDURUM As String = ""
      Public Property ONAYDURUM As String = ""

      ''' <summary>
      ''' Both list fields start as Nothing because no initializer creates them and the constructor
      ''' is empty, so callers must assign a List before adding items, or Add throws a
      ''' NullReferenceException.
      ''' </summary>
      Public TEKHAREKET As List(Of TTEKHAR)
      Public TEKHAROZELLIK As List(Of TSTKHAROZELLIK)


      ''' <summary>
      ''' All property and field initializers above run before this empty body, so a new instance
      ''' already holds its zero, empty-string, 1900 and workplace-code defaults.
      ''' </summary>
      Public Sub New()

      End Sub
   End Class

   ''' <summary>
   ''' One line of the document, holding quantities, prices, currency values, dimensions and five
   ''' numbered ISKYUZ/ISKYTUT pairs exactly as assigned; no member computes TEKHARTUTAR or checks
   ''' it against quantity and price.
   ''' </summary>
   Public Class TTEKHAR
      Public Property TEKHARID As Integer = 0
      ''' <summary>
      ''' Only an integer; the line keeps no reference back to a TTEKFIS object, so the link is
      ''' whatever value callers store here.
      ''' </summary>
      Public Property TEKHARTEKFISID As Integer = 0
      Public Property TEKHARSIRANO As Integer = 0
      Public Property TEKHARKODTIP As Integer = 0
      Public Property TEKHARSTKKOD As String = ""
      Public Property TEKHARSTKCINS As String = ""
      Public Property TEKHARSTKBRM As String = ""
      Public Property TEKHARMIKTAR As Decimal = 0
      Public Property TEKHARMIKTAR2 As Decimal = 0
      Public Property TEKHARMIKTAR3 As Decimal = 0
      Public Property TEKHARFIYTIP As String = ""
      Public Property TEKHARFIYAT As Decimal = 0
      Public Property TEKHARKDVYUZ As Decimal = 0
      Public Property TEKHARKDVTUTAR As Decimal = 0
      Public Property TEKHARTUTAR As Decimal = 0
      Public Property TEKHARDOVKOD As String = ""
      Public Property TEKHARDOVKUR As Decimal = 0
      Public Property TEKHARDOVFIYAT As Decimal = 0
      Public Property TEKHARDOVTUTAR As Decimal = 0
      Public Property TEKHARISKYUZ1 As Decimal = 0
      Public Property TEKHARISKYUZ2 As Decimal = 0
      Public Property TEKHARISKYUZ3 As Decimal = 0
      Public Property TEKHARISKYUZ4 As Decimal = 0
      Public Property TEKHARISKYUZ5 As Decimal = 0
      Public Property TEKHARISKYTUT1 As Decimal = 0
      Public Property TEKHARISKYTUT2 As Decimal = 0
      Public Property TEKHARISKYTUT3 As Decimal = 0
      Public Property TEKHARISKYTUT4 As Decimal = 0
      Public Property TEKHARISKYTUT5 As Decimal = 0
      Public Property TEKHARINDTOP As Decimal = 0
      Public Property TEKHAREN As Decimal = 0
      Public Property TEKHARBOY As Decimal = 0
      Public Property TEKHARAGIRLIK As Decimal = 0
      Public Property TEKHARHACIM As Decimal = 0
      Public Property TEKHARACIKLAMA As String = ""
      Public Property TEKHARACIKLAMA2 As String = ""
      Public Property TEKHARACIKLAMA3 As String = ""
      Public Property TEKHARYUKSEKLIK As Decimal = 0
      ''' <summary>
      ''' Uses the same 1900 string-to-Date default as the header dates.
      ''' </summary>
      Public Property TEKHARTERMINTAR As Date = "01.01.1900"
      Public Property TEKHARALISFIYNO As Integer = 0
      Public Property TEKHARALISFIYAT As Decimal = 0
      Public Property TEKHARALISDOVKOD As String = ""
      Public Property TEKHARKARYUZ As Decimal = 0
      Public Property TEKHARBARKOD As String = ""
      Public Property TEKHAROZDESKOD As String = ""
      Public Property TEKHARBENZERKOD As String = ""
      Public Property TEKHARNETFIYAT As Decimal = 0
      Public Property TEKHARGENINDYUZ As Decimal = 0
      Public Property TEKHARGENINDTOP As Decimal = 0
      Public Property TEKHARKDVMATRAH As Decimal = 0
      Public Property TEKHARDOVTUR As String = ""
      Public Property TEKHARDEPOKOD As String = ""
      Public Property TEKHARDOVNETFIYAT As Decimal = 0
      Public Property TEKHAROZKOD As String = ""
      Public Property TEKHARPARTINO As String = ""
      ''' <summary>
      ''' TEKHARAMBALAJ, TEKHARAMBALAJMIK and TTEKSAT are fields, not properties, so property-based
      ''' reflection or binding skips them.
      ''' </summary>
      Public TEKHARAMBALAJ As String = ""
      ''' <summary>
      ''' Assigning Nothing to a Decimal gives its default value, so this starts at 0 like the
      ''' decimals set to 0 above.
      ''' </summary>
      Public TEKHARAMBALAJMIK As Decimal = Nothing
      ''' <summary>
      ''' The field has the same name as its type; it starts as Nothing, so code reading through it
      ''' must first check that a TTEKSAT was assigned.
      ''' </summary>
      Public TTEKSAT As ModelTeklif.TTEKSAT
   End Class

   ''' <summary>
   ''' A flat record with no reference to TTEKFIS; its 34 properties match those of TTEKHARTOPLAM
   ''' one for one in type and order, differing only in the TFT and THT prefixes.
   ''' </summary>
   Public Class TTEKFISTOPLAM

      Public Property TFTTAR As Date = "01.01.1900"
      Public Property TFTREFNO As Integer = 0
      Public Property TFTTIPI As Integer = 0
      Public Property TFTGCFLAG As Integer = 0
      Public Property TFTKAYONC As Integer = 0
      Public Property TFTAKFLAG As Integer = 0
      Public Property TFTKAYNAK As Integer = 0
      Public Property TFTIADEFLAG As Integer = 0
      Public Property TFTKDVDAHILFLAG As Integer = 0
      Public Property TFTCARKOD As String = ""
      Public Property TFTEVRAKNO1 As String = ""
      Public Property TFTEVRAKNO2 As String = ""
      Public Property TFTEVRAKNO3 As String = ""
      Public Property TFTKONU As Integer = 0
      Public Property TFTBASLIK As String = ""

      Public Property TFTTUTAR As Decimal = 0
      Public Property TFTONCELIK As Integer = 0
      ''' <summary>
      ''' Kept as text only; nothing in this class evaluates the formula or derives TFTTUTAR from
      ''' TFTMATRAH and TFTORAN.
      ''' </summary>
      Public Property TFTFORMUL As String = ""
      Public Property TFTMATRAH As Decimal = 0
      Public Property TFTORAN As Decimal = 0
      Public Property TFTKDVORAN As Decimal = 0

      Public Property TFTDOVKOD As String = ""
      Public Property TFTDOVTUR As String = ""
      Public Property TFTDOVTUTAR As Decimal = 0
      Public Property TFTVADETAR As Date = "01.01.1900"
      Public Property TFTTAMSAYI1 As Integer = 0
      Public Property TFTTAMSAYI2 As Integer = 0
      Public Property TFTTAMSAYI3 As Integer = 0
      Public Property TFTKOSUL As String = ""
      Public Property TFTACIKLAMA1 As String = ""

      Public Property TFTSAYI1 As Decimal = 0
      Public Property TFTVADESAYI As Integer = 0
      Public Property TFTKARTKOD As String = ""
      Public Property TFTEFATFLAG As Integer = 0

   End Class

   ''' <summary>
   ''' Also carries no reference to a TTEKHAR; its FLAG members are Integers rather than Booleans,
   ''' so any value fits and none is checked here.
   ''' </summary>
   Public Class TTEKHARTOPLAM

      Public Property THTTAR As Date = "01.01.1900"
      Public Property THTREFNO As Integer = 0
      Public Property THTTIPI As Integer = 0
      Public Property THTGCFLAG As Integer = 0
      Public Property THTKAYONC As Integer = 0
      Public Property THTAKFLAG As Integer = 0
      Public Property THTKAYNAK As Integer = 0
      Public Property THTIADEFLAG As Integer = 0
      Public Property THTKDVDAHILFLAG As Integer = 0
      Public Property THTCARKOD As String = ""
      Public Property THTEVRAKNO1 As String = ""
      Public Property THTEVRAKNO2 As String = ""
      Public Property THTEVRAKNO3 As String = ""
      Public Property THTKONU As Integer = 0
      Public Property THTBASLIK As String = ""

      Public Property THTTUTAR As Decimal = 0
      Public Property THTONCELIK As Integer = 0
      Public Property THTFORMUL As String = ""
      Public Property THTMATRAH As Decimal = 0
      Public Property THTORAN As Decimal = 0
      Public Property THTKDVORAN As Decimal = 0

      Public Property THTDOVKOD As String = ""
      Public Property THTDOVTUR As String = ""
      Public Property THTDOVTUTAR As Decimal = 0
      Public Property THTVADETAR As Date = "01.01.1900"
      Public Property THTTAMSAYI1 As Integer = 0
      Public Property THTTAMSAYI2 As Integer = 0
      Public Property THTTAMSAYI3 As Integer = 0
      Public Property THTKOSUL As String = ""
      Public Property THTACIKLAMA1 As String = ""

      Public Property THTSAYI1 As Decimal = 0
      Public Property THTVADESAYI As Integer = 0
      Public Property THTKARTKOD As String = ""
      Public Property THTEFATFLAG As Integer = 0

   End Class

   '' Onay Bilgileri

   Public Class TTEKFISONAY
      Public Property TEKFISONAYREFNO As Integer = 0
      Public Property TEKFISONAYKULKOD As String = ""
      Public Property TEKFISONAYKULADI As String = ""
      ''' <summary>
      ''' Has no initializer, so a new instance holds the enum value whose underlying number is 0,
      ''' whether or not TeklifOnayDurum names such a member.
      ''' </summary>
      Public Property TEKFISONAYFLAG As TeklifOnayDurum
      Public Property TEKFISONAYMESAJ As String = ""
      ''' <summary>
      ''' Shares its name with the TEKFISONAYTAR property of TTEKFIS, but the two are separate
      ''' values and nothing here copies one into the other.
      ''' </summary>
      Public Property TEKFISONAYTAR As Date = "01.01.1900"
      Public Property TEKFISONAYPCNAME As String = ""


   End Class

   ''stkfisozel

   Public Class TSTKHAROZELLIK


      ''' <summary>
      ''' The two integers are plain values with no reference to a header object; together with
      ''' STKHAROZSTKKOD they are the only members that tie the STKHAROZELLIK and STKHARDEGER
      ''' strings to anything.
      ''' </summary>
      Public Property STKFISID As Integer = 0
      Public Property STKMODUL As Integer = 0
      Public Property STKHAROZSTKKOD As String = ""
      Public Property STKHAROZELLIK As String = ""
      ''' <summary>
      ''' Kept as a string whatever kind of value it holds, so callers convert it themselves when
      ''' they need a number or date.
      ''' </summary>
      Public Property STKHARDEGER As String = ""



   End Class

   ''' <summary>
   ''' Holds three parallel groups of FIYAT, DOVKOD, CARKOD, CARUNVAN and CARTIP, the first
   ''' unsuffixed and the others suffixed 2 and 3, plus three TERMINTAR dates; nothing here chooses
   ''' among the groups, so callers decide which one applies.
   ''' </summary>
   Public Class TTEKSAT
      Public Property TEKSATID As Integer = 0
      Public Property TEKSATTEKFISID As Integer = 0
      Public Property TEKSATSTKKOD As String = ""
      Public Property TEKSATSTKCINS As String = ""
      Public Property TEKSATSTKBRM As String = ""
      Public Property TEKSATMIKTAR As Decimal = 0
      Public Property TEKSATTERMINTAR As Date = "01.01.1900"
      Public Property TEKSATACIKLAMA As String = ""
      Public Property TEKSATFIYAT As Decimal = 0
      Public Property TEKSATDOVKOD As String = ""
      Public Property TEKSATCARKOD As String = ""
      Public Property TEKSATCARUNVAN As String = ""
      Public Property TEKSATFIYAT2 As Decimal = 0
      Public Property TEKSATDOVKOD2 As String = ""
      Public Property TEKSATCARKOD2 As String = ""
      Public Property TEKSATCARUNVAN2 As String = ""
      Public Property TEKSATFIYAT3 As Decimal = 0
      Public Property TEKSATDOVKOD3 As String = ""
      Public Property TEKSATCARKOD3 As String = ""
      Public Property TEKSATCARUNVAN3 As String = ""
      Public Property TEKSATTERMINTAR2 As Date = "01.01.1900"
      Public Property TEKSATTERMINTAR3 As Date = "01.01.1900"
      Public Property TEKSATEURUSD As Decimal = 0
      Public Property TEKSATTLUSD As Decimal = 0
      ''' <summary>
      ''' Integer copies only; TTEKSAT keeps no reference to the TTEKHAR that points to it through
      ''' its TTEKSAT field, so these values must be kept in step by callers.
      ''' </summary>
      Public Property TEKSATHARID As Integer = 0
      Public Property TEKSATHARSIRANO As Integer = 0
      Public Property TEKSATCARTIP As String = ""
      Public Property TEKSATCARTIP2 As String = ""
      Public Property TEKSATCARTIP3 As String = ""
   End Class

#End Region

End Class
End Namespace
