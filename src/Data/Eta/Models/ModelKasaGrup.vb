' Three plain data shapes are nested here: a KASAFIS header record that owns a list of KASAHAR
' line records, and a standalone KASAKART record. They hold values only and carry no logic.
' KASAFIS and KASAHAR give every property a set starting value: zero, an empty string or 1 January
' 1900. KASAKART uses bare fields that start at the type defaults, so an unset value looks
' different in the two groups.
Namespace Data.Eta.Models
''' <summary>
''' The outer class has no members of its own and only scopes the nested types, which are written as
''' ModelKasaGrup.KASAFIS, ModelKasaGrup.KASAHAR and ModelKasaGrup.KASAKART.
''' </summary>
Public Class ModelKasaGrup
	''' <summary>
	''' One header record, with each property prefixed KASFIS; many of its suffixes (TAR, REFNO,
	''' TIPI, KAYONC, KASKOD and others) repeat on KASAHAR with the KASHAR prefix.
	''' </summary>
	Public Class KASAFIS
		''' <summary>
		''' The string literal is implicitly converted to DateTime each time an instance is built,
		''' which only compiles with Option Strict Off. Day and month are both 1, so a day-first or
		''' month-first reading gives the same date, 1 January 1900. Every DateTime property in
		''' KASAFIS and KASAHAR uses this same default.
		''' </summary>
		Public Property KASFISTAR() As DateTime = "01.01.1900"
		Public Property KASFISREFNO() As Integer = 0
		Public Property KASFISTIPI() As Integer = 0
		Public Property KASFISKAYONC() As Integer = 0
		Public Property KASFISOZELFIS() As Integer = 0
		Public Property KASFISKAYNAK() As Integer = 0
		Public Property KASFISGCFLAG() As Integer = 0
		Public Property KASFISKARREFNO() As Integer = 0
		Public Property KASFISMUHREFNO() As Integer = 0
		Public Property KASFISKASKOD() As String = ""
		Public Property KASFISKASADI() As String = ""
		Public Property KASFISKASKARSIKOD() As String = ""
		Public Property KASFISKASKARSIADI() As String = ""
		Public Property KASFISOZKOD1() As String = ""
		Public Property KASFISOZKOD2() As String = ""
		Public Property KASFISOZKOD3() As String = ""
		Public Property KASFISACIKLAMA1() As String = ""
		Public Property KASFISACIKLAMA2() As String = ""
		Public Property KASFISACIKLAMA3() As String = ""
		Public Property KASFISEVRAKNO1() As String = ""
		Public Property KASFISEVRAKNO2() As String = ""
		Public Property KASFISEVRAKNO3() As String = ""
		Public Property KASFISDOVTAR() As DateTime = "01.01.1900"
		''' <summary>
		''' The four totals are stored values, not computed from KASAHARLIST, and nothing in this
		''' class recalculates them when lines are added, removed or changed.
		''' </summary>
		Public Property KASFISBORCTOP() As Decimal = 0.00
		Public Property KASFISALACAKTOP() As Decimal = 0.00
		Public Property KASFISDOVBORCTOP() As Decimal = 0.00
		Public Property KASFISDOVALACAKTOP() As Decimal = 0.00
		Public Property KASFISHAZKOD() As String = ""
		Public Property KASFISHAZTAR() As DateTime = "01.01.1900"
		Public Property KASFISHAZNOT() As String = ""
		Public Property KASFISKONTKOD() As String = ""
		Public Property KASFISKONTTAR() As DateTime = "01.01.1900"
		Public Property KASFISKONTNOT() As String = ""
		Public Property KASFISONAYKOD() As String = ""
		Public Property KASFISONAYTAR() As DateTime = "01.01.1900"
		Public Property KASFISONAYNOT() As String = ""
		Public Property KASFISMASMER() As String = ""
		Public Property KASFISTOPCARREFNO() As Integer = 0
		Public Property KASFISTOPREFNO() As Integer = 0
		Public Property KASFISSEVNO() As Integer = 0
		Public Property KASFISISYKOD() As String = ""
		Public Property KASFISDOVKOD() As String = ""
		Public Property KASFISDOVTUR() As String = ""
		Public Property KASFISDOVKUR() As Decimal = 0.00
		Public Property KASFISKARTDOVTOP() As Decimal = 0.00
		Public Property KASFISTRNTAR() As DateTime = "01.01.1900"
		Public Property KASFISTRNREFNO() As Integer = 0
		Public Property KASFISTRNTIPI() As Integer = 0

		''' <summary>
		''' This is a public field, unlike the properties above, and it has no initializer, so it is
		''' Nothing on a new KASAFIS. Assign a new List(Of KASAHAR) before adding or iterating
		''' lines, or a NullReferenceException follows.
		''' </summary>
		Public KASAHARLIST As List(Of KASAHAR)
	End Class
	''' <summary>
	''' One line record belonging to a KASAFIS through its KASAHARLIST. It repeats the header's
	''' identifying fields and adds its own KASHARSIRANO, so each line carries enough to be read
	''' without its header.
	''' </summary>
	Public Class KASAHAR
		Public Property KASHARTAR() As DateTime = "01.01.1900"
		Public Property KASHARREFNO() As Integer = 0
		Public Property KASHARTIPI() As Integer = 0
		Public Property KASHARKAYONC() As Integer = 0
		Public Property KASHAROZELFIS() As Integer = 0
		Public Property KASHARKAYNAK() As Integer = 0
		Public Property KASHARGCFLAG() As Integer = 0
		Public Property KASHARKARREFNO() As Integer = 0
		Public Property KASHARMUHREFNO() As Integer = 0
		Public Property KASHARKASKOD() As String = ""
		Public Property KASHARKASADI() As String = ""
		Public Property KASHARKASKARSIKOD() As String = ""
		Public Property KASHARKASKARSIADI() As String = ""
		Public Property KASHARSIRANO() As Integer = 0
		Public Property KASHARISTIPNO() As Integer = 0
		Public Property KASHARISTIPKOD() As String = ""
		Public Property KASHARCARKOD() As String = ""
		Public Property KASHARCARUNVAN() As String = ""
		Public Property KASHARMUHKOD() As String = ""
		Public Property KASHARMUHADI() As String = ""
		Public Property KASHAREVRAKNO() As String = ""
		Public Property KASHARACIKLAMA() As String = ""
		''' <summary>
		''' KASHARTUTAR, KASHARDOVTUTAR, KASHARDOVTUTAR2 and KASHARNETTUTAR are separate stored
		''' amounts; nothing in this class derives one from another or from the rate and percentage
		''' properties.
		''' </summary>
		Public Property KASHARTUTAR() As Decimal = 0.00
		Public Property KASHARDOVKOD() As String = ""
		Public Property KASHARDOVTUR() As String = ""
		Public Property KASHARDOVTUTAR() As Decimal = 0.00
		Public Property KASHARDOVKOD2() As String = ""
		Public Property KASHARDOVTUR2() As String = ""
		Public Property KASHARDOVTUTAR2() As Decimal = 0.00
		Public Property KASHAROZKOD() As String = ""
		Public Property KASHARACIKLAMA1() As String = ""
		Public Property KASHARACIKLAMA2() As String = ""
		Public Property KASHARACIKLAMA3() As String = ""
		Public Property KASHARMASMER() As String = ""
		Public Property KASHARMAKKDVYUZ() As Decimal = 0.00
		Public Property KASHARMAKKDVTUTAR() As Decimal = 0.00
		Public Property KASHARMAKKDVMUHKOD() As String = ""
		Public Property KASHARMAKSTPYUZ() As Decimal = 0.00
		Public Property KASHARMAKSTPTUTAR() As Decimal = 0.00
		Public Property KASHARMAKSTPMUHKOD() As String = ""
		Public Property KASHARMAKFONYUZ() As Decimal = 0.00
		Public Property KASHARMAKFONTUTAR() As Decimal = 0.00
		Public Property KASHARMAKFONMUHKOD() As String = ""
		Public Property KASHARTOPCARREFNO() As Integer = 0
		Public Property KASHARTOPREFNO() As Integer = 0
		Public Property KASHARNETTUTAR() As Decimal = 0.00
		''' <summary>
		''' The numbered EK properties are typed spare slots (text, integer, date, amount, quantity,
		''' rate). They start at the same empty, zero and 1900 defaults as the rest.
		''' </summary>
		Public Property KASHAREKCHAR1() As String = ""
		Public Property KASHAREKCHAR2() As String = ""
		Public Property KASHAREKINT1() As Integer = 0
		Public Property KASHAREKINT2() As Integer = 0
		Public Property KASHAREKDATE1() As DateTime = "01.01.1900"
		Public Property KASHAREKDATE2() As DateTime = "01.01.1900"
		Public Property KASHAREKTUT1() As Decimal = 0.00
		Public Property KASHAREKTUT2() As Decimal = 0.00
		Public Property KASHAREKMIK1() As Decimal = 0.00
		Public Property KASHAREKMIK2() As Decimal = 0.00
		Public Property KASHAREKDOVTUT1() As Decimal = 0.00
		Public Property KASHAREKDOVTUT2() As Decimal = 0.00
		Public Property KASHAREKORAN1() As Decimal = 0.00
		Public Property KASHAREKORAN2() As Decimal = 0.00
		Public Property KASHARDOVKUR() As Decimal = 0.00
		Public Property KASHARDOVKUR2() As Decimal = 0.00
		Public Property KASHARVADETAR() As DateTime = "01.01.1900"
		Public Property KASHARODEREFNO() As Integer = 0
		Public Property KASHARODESIRANO() As Integer = 0
		Public Property KASHARDISTIP() As Integer = 0
		Public Property KASHARDISKOD() As String = ""
		Public Property KASHARKASMUHKOD() As String = ""
	End Class
	''' <summary>
	''' Public fields with no initializers, so a new instance has Nothing strings, zero numbers and
	''' DateTime.MinValue (1 January 0001) dates. Code that treats 1 January 1900 or an empty string
	''' as unset will not recognise unset KASAKART values.
	''' </summary>
	Public Class KASAKART
		Public KASKOD As String
		Public KASADI As String
		Public KASADI2 As String
		Public KASADI3 As String
		Public KASYETKILI As String
		Public KASYETKILI2 As String
		Public KASYETKILI3 As String
		Public KASOZKOD1 As String
		Public KASOZKOD2 As String
		Public KASOZKOD3 As String
		Public KASOZKOD4 As String
		Public KASOZKOD5 As String
		Public KASDOVKOD As String
		Public KASDOVTUR As String
		Public KASACIK1 As String
		Public KASACIK2 As String
		Public KASACIK3 As String
		Public KASACIK4 As String
		Public KASACIK5 As String
		Public KASMUHKODU As String
		Public KASENAZTUT As Decimal
		Public KASENFAZLATUT As Decimal
		Public KASCALFLAG As Integer
		Public KASTERSBAK As Integer
		Public KASTARKONT As Integer
		Public KASSONTAHTAR As DateTime
		Public KASSONTEDTAR As DateTime
		Public KASONAYTAR As DateTime
		Public KASBORCTOP As Decimal
		Public KASALACAKTOP As Decimal
		''' <summary>
		''' KASBAKIYE and KASOZELBAKIYE are plain fields beside their totals. The class never
		''' derives them, so they keep whatever was last assigned, even if the totals change.
		''' </summary>
		Public KASBAKIYE As Decimal
		Public KASSEVNO As Integer
		Public KASOZELBORCTOP As Decimal
		Public KASOZELALACAKTOP As Decimal
		Public KASOZELBAKIYE As Decimal
	End Class

End Class
End Namespace
