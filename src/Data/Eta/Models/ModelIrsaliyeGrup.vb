' Groups plain data holders that have no behavior of their own. IRSFIS is a parent record that
' carries scalar values plus three child lists: IRSHAR rows, IRSFISTOPLAM rows and
' ModelAciklamalarGrup.ACIKLAMALAR items. IRSFISTIP and TIRSHARTOPLAM stand alone and are not
' referenced by the other classes here. Every scalar member starts from a fixed default (zero, an
' empty string, or a Date converted from the string "01.01.1900"), so no string member starts as
' Nothing. The child lists are the exception: nothing creates them, so callers must assign a list
' before adding items. Values only move through public members, and no method copies or derives
' values between the parent and its rows.
Namespace Data.Eta.Models
''' <summary>
''' Acts only as a container for the nested classes below and declares no members of its own, so
''' callers reach the types as ModelIrsaliyeGrup.IRSFIS, ModelIrsaliyeGrup.IRSHAR and so on.
''' </summary>
Public Class ModelIrsaliyeGrup
    ''' <summary>
    ''' Parent record. Its scalar members are plain stored values, and its three list members at the
    ''' end link it to its rows.
    ''' </summary>
    Public Class IRSFIS
        ''' <summary>
        ''' Each date default here is the same string literal converted to Date when the instance is
        ''' initialized. Visual Basic performs this conversion at run time under the current
        ''' culture, which requires Option Strict to be off. Day and month are both 01, so the
        ''' culture's day/month order does not change the resulting date.
        ''' </summary>
        Public Property IRSFISTAR As Date = "01.01.1900"
        ''' <summary>
        ''' The date, this number, and the five Integer members after it recur with the same
        ''' suffixes in IRSHAR and IRSFISTOPLAM. Nothing in these classes copies them from parent to
        ''' rows, so each row only carries what its filler assigns.
        ''' </summary>
        Public Property IRSFISREFNO As Integer = 0
        Public Property IRSFISTIPI As Integer = 0
        Public Property IRSFISGCFLAG As Integer = 0
        Public Property IRSFISKAYONC As Integer = 0
        Public Property IRSFISIPTALFLAG As Integer = 0
        Public Property IRSFISKAYNAK As Integer = 0
        Public Property IRSFISSTKREFNO As Integer = 0
        Public Property IRSFISFATREFNO As Integer = 0
        Public Property IRSFISFATTAR As Date = "01.01.1900"
        Public Property IRSFISFATKONT As Integer = 0
        ''' <summary>
        ''' The FLAG members are Integers, not Booleans, and all default to 0. No member limits
        ''' their range, so any integer value is stored as given.
        ''' </summary>
        Public Property IRSFISFATFLAG As Integer = 0
        Public Property IRSFISKAPFLAG As Integer = 0
        Public Property IRSFISBASFLAG As Integer = 0
        Public Property IRSFISOZELFIS As Integer = 0
        Public Property IRSFISDEPOFLAG As Integer = 0
        Public Property IRSFISIADEFLAG As Integer = 0
        Public Property IRSFISKDVDAHILFLAG As Integer = 0
        Public Property IRSFISTEVKIFATFLAG As Integer = 0
        Public Property IRSFISANADEPO As String = ""
        Public Property IRSFISPARTIKOD As String = ""
        Public Property IRSFISODEMEKOD As String = ""
        Public Property IRSFISSATKOD As String = ""
        Public Property IRSFISMASMER As String = ""
        Public Property IRSFISCARKOD As String = ""
        Public Property IRSFISCARUNVAN As String = ""
        Public Property IRSFISADRESNO As Integer = 0
        Public Property IRSFISADRES1 As String = ""
        Public Property IRSFISADRES2 As String = ""
        Public Property IRSFISADRES3 As String = ""
        Public Property IRSFISPOSTAKOD As String = ""
        Public Property IRSFISULKE As String = ""
        Public Property IRSFISIL As String = ""
        Public Property IRSFISILCE As String = ""
        Public Property IRSFISVERDAIRE As String = ""
        Public Property IRSFISVERHESNO As String = ""
        ''' <summary>
        ''' Kept as text, apart from the Date members. No member here combines it with IRSFISTAR or
        ''' any other date.
        ''' </summary>
        Public Property IRSFISSAAT As String = ""
        Public Property IRSFISVADETAR As Date = "01.01.1900"
        Public Property IRSFISKDVVADETAR As Date = "01.01.1900"
        Public Property IRSFISFATURATAR As Date = "01.01.1900"
        Public Property IRSFISFATURANO As String = ""
        Public Property IRSFISEVRAKNO1 As String = ""
        Public Property IRSFISEVRAKNO2 As String = ""
        Public Property IRSFISEVRAKNO3 As String = ""
        Public Property IRSFISOZKOD1 As String = ""
        Public Property IRSFISOZKOD2 As String = ""
        Public Property IRSFISOZKOD3 As String = ""
        Public Property IRSFISACIKLAMA1 As String = ""
        Public Property IRSFISACIKLAMA2 As String = ""
        Public Property IRSFISACIKLAMA3 As String = ""
        Public Property IRSFISHAZKOD As String = ""
        Public Property IRSFISHAZTAR As Date = "01.01.1900"
        Public Property IRSFISHAZNOT As String = ""
        Public Property IRSFISKONTKOD As String = ""
        Public Property IRSFISKONTTAR As Date = "01.01.1900"
        Public Property IRSFISKONTNOT As String = ""
        Public Property IRSFISONAYKOD As String = ""
        Public Property IRSFISONAYTAR As Date = "01.01.1900"
        Public Property IRSFISONAYNOT As String = ""
        ''' <summary>
        ''' Decimal defaults written as 0.0 use a Double literal that the compiler converts to
        ''' Decimal zero. IRSFISTEVORAN below uses the Integer literal 0 and gets the same value.
        ''' </summary>
        Public Property IRSFISKDVORANI As Decimal = 0.0
        ''' <summary>
        ''' These amounts are stored, not calculated. No member derives them from the IRSHAR rows or
        ''' from each other, so they stay zero until assigned and change only when set directly.
        ''' </summary>
        Public Property IRSFISMALTOP As Decimal = 0.0
        Public Property IRSFISKALINDYTOP As Decimal = 0.0
        Public Property IRSFISKALINDTTOP As Decimal = 0.0
        Public Property IRSFISSATINDTOP As Decimal = 0.0
        Public Property IRSFISGENINDTOP As Decimal = 0.0
        Public Property IRSFISSATMASTOP As Decimal = 0.0
        Public Property IRSFISGENMASTOP As Decimal = 0.0
        Public Property IRSFISBRUTTOPLAM As Decimal = 0.0
        Public Property IRSFISKDVMATRAHI As Decimal = 0.0
        Public Property IRSFISKDVTUTARI As Decimal = 0.0
        Public Property IRSFISARATOPLAM As Decimal = 0.0
        Public Property IRSFISKDVALTIINDTOP As Decimal = 0.0
        Public Property IRSFISKDVALTIEKTOP As Decimal = 0.0
        Public Property IRSFISGENTOPLAM As Decimal = 0.0
        Public Property IRSFISTEVTUTAR As Decimal = 0.0
        Public Property IRSFISDOVTAR As Date = "01.01.1900"
        Public Property IRSFISDOVKOD As String = ""
        Public Property IRSFISDOVTUR As String = ""
        Public Property IRSFISDOVKUR As Decimal = 0.0
        Public Property IRSFISGENDOVTOP As Decimal = 0.0
        Public Property IRSFISTEVNO As Integer = 0
        Public Property IRSFISTEVORAN As Decimal = 0
        Public Property IRSFISSEVNO As Integer = 0
        Public Property IRSFISISYKOD As String = ""
        Public Property IRSFISOTVFLAG As Integer = 0
        Public Property IRSFISOTVKDVBLOKAJ As Integer = 0
        Public Property IRSFISTOPOTV As Decimal = 0.0
        Public Property IRSFISTOPOTUT As Decimal = 0.0
        Public Property IRSFISTCKIMLIKNO As String = ""
        Public Property IRSFISTRNTAR As Date = "01.01.1900"
        Public Property IRSFISTRNREFNO As Integer = 0
        Public Property IRSFISTRNTIPI As Integer = 0
        Public Property IRSFISEFATFLAG As Integer = 0
        Public Property IRSFISEKVERGIINDTOP As Decimal = 0.0
        Public Property IRSFISEKVERGIILVTOP As Decimal = 0.0
        Public Property IRSFISEKVERGITOP As Decimal = 0.0
        Public Property IRSFISDISTIP As Integer = 0
        Public Property IRSFISDISKOD As String = ""

        ''' <summary>
        ''' From here to the end of the class the members are public fields, not properties. They
        ''' still get initial values, but reflection over properties and property-based data binding
        ''' will not list them, unlike the members above.
        ''' </summary>
        Public IRSFISADRSEVKYETKILI As String = ""
        Public IRSFISADRSEVKTELEFON As String = ""

        ''' <summary>
        ''' A second address block, separate from IRSFISADRES1-3 and IRSFISIL/ILCE/ULKE. Setting one
        ''' block leaves the other unchanged.
        ''' </summary>
        Public IRSFISFATADR1 As String = ""
        Public IRSFISFATADR2 As String = ""
        Public IRSFISFATADR3 As String = ""
        Public IRSFISFATADRIL As String = ""
        Public IRSFISFATADRILCE As String = ""
        Public IRSFISFATADRULKE As String = ""
        Public IRSFISFATADRYETKILI As String = ""
        Public IRSFISFATADRTELEFON As String = ""
        Public IRSFISFATADRPOSTA As String = ""
        Public IRSFISFATADRNO As Integer = 0
        Public IRSFISIHRAC As Integer = 0

        Public IRSFISTASKOD As String = ""
        Public IRSFISTASUNVAN As String = ""
        Public IRSFISVERKIMTIP As Integer = 0
        Public IRSFISVERKIMNO As String = ""
        Public IRSFISTESLIMEDEN As String = ""

        Public IRSFISSURUCUKODU As String = ""
        Public IRSFISSURUCUADI As String = ""
        Public IRSFISSURUCUSOYADI As String = ""
        Public IRSFISSURUCUTCNO As String = ""
        Public IRSFISARACPLAKA As String = ""

        Public IRSFISADRTASKOD As String = ""
        Public IRSFISADRTASYETKILI As String = ""
        Public IRSFISADRVERHESNO As String = ""
        ''' <summary>
        ''' Same run-time String-to-Date default as the properties above, here applied to a field.
        ''' </summary>
        Public IRSFISADRTARIH As Date = "01.01.1900"
        Public IRSFISADRTAKIPNO As String = ""
        Public IRSFISEPOSTA As String = ""
        Public IRSFISGONDERIMSEKLI As String = ""
        ''' <summary>
        ''' These three lists have no initializer, and the empty constructor does not create them,
        ''' so each starts as Nothing. Calling Add or iterating before a List is assigned raises a
        ''' NullReferenceException. The element type of IRSACIKLAMALAR is a nested class of
        ''' ModelAciklamalarGrup.
        ''' </summary>
        Public IRSHAREKET As List(Of IRSHAR)
        Public IRSTOPLAM As List(Of IRSFISTOPLAM)
        Public IRSACIKLAMALAR As List(Of ModelAciklamalarGrup.ACIKLAMALAR)
        ''' <summary>
        ''' The member initializers run before this empty body, so every default above is in place
        ''' once construction returns. Declaring it keeps a public parameterless constructor
        ''' available.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Row type held in IRSFIS.IRSHAREKET. It repeats the parent's key members at the top and adds
    ''' many Decimal amount and rate members. None of these members is computed from another inside
    ''' the class.
    ''' </summary>
    Public Class IRSHAR
        Public Property IRSHARTAR As Date = "01.01.1900"
        Public Property IRSHARREFNO As Integer = 0
        Public Property IRSHARTIPI As Integer = 0
        Public Property IRSHARGCFLAG As Integer = 0
        Public Property IRSHARKAYONC As Integer = 0
        Public Property IRSHARIPTALFLAG As Integer = 0
        Public Property IRSHARKAYNAK As Integer = 0
        Public Property IRSHARIADE As Integer = 0
        Public Property IRSHARCARKOD As String = ""
        Public Property IRSHARSIRANO As Integer = 0
        Public Property IRSHARKODTIP As Integer = 0
        Public Property IRSHARSTKKOD As String = ""
        Public Property IRSHARSTKCINS As String = ""
        Public Property IRSHARSTKBRM As String = ""
        Public Property IRSHARDEPOKOD As String = ""
        Public Property IRSHARBARKOD As String = ""
        Public Property IRSHAROZDESKOD As String = ""
        Public Property IRSHARBENZERKOD As String = ""
        ''' <summary>
        ''' Five independent Decimal slots. The class neither requires IRSHARMIKTAR2-5 to be set nor
        ''' relates them to IRSHARMIKTAR.
        ''' </summary>
        Public Property IRSHARMIKTAR As Decimal = 0.0
        Public Property IRSHARMIKTAR2 As Decimal = 0.0
        Public Property IRSHARMIKTAR3 As Decimal = 0.0
        Public Property IRSHARMIKTAR4 As Decimal = 0.0
        Public Property IRSHARMIKTAR5 As Decimal = 0.0
        Public Property IRSHARFIYTIP As String = ""
        Public Property IRSHARFIYAT As Decimal = 0.0
        Public Property IRSHARTUTAR As Decimal = 0.0
        Public Property IRSHARDOVKOD As String = ""
        Public Property IRSHARDOVTUR As String = ""
        Public Property IRSHARDOVTUTAR As Decimal = 0.0
        Public Property IRSHAROZKOD As String = ""
        Public Property IRSHARACIKLAMA As String = ""
        Public Property IRSHARKDVYUZ As Decimal = 0.0
        ''' <summary>
        ''' The ISK members come in three parallel sets of five numbered slots (YUZ, YTUT, GTUT).
        ''' Slot n of one set matches slot n of another by number only, because nothing here
        ''' calculates one from the other.
        ''' </summary>
        Public Property IRSHARISKYUZ1 As Decimal = 0.0
        Public Property IRSHARISKYUZ2 As Decimal = 0.0
        Public Property IRSHARISKYUZ3 As Decimal = 0.0
        Public Property IRSHARISKYUZ4 As Decimal = 0.0
        Public Property IRSHARISKYUZ5 As Decimal = 0.0
        Public Property IRSHARISKYTUT1 As Decimal = 0.0
        Public Property IRSHARISKYTUT2 As Decimal = 0.0
        Public Property IRSHARISKYTUT3 As Decimal = 0.0
        Public Property IRSHARISKYTUT4 As Decimal = 0.0
        Public Property IRSHARISKYTUT5 As Decimal = 0.0
        Public Property IRSHARISKGTUT1 As Decimal = 0.0
        Public Property IRSHARISKGTUT2 As Decimal = 0.0
        Public Property IRSHARISKGTUT3 As Decimal = 0.0
        Public Property IRSHARISKGTUT4 As Decimal = 0.0
        Public Property IRSHARISKGTUT5 As Decimal = 0.0
        Public Property IRSHARDIGERIND As Decimal = 0.0
        Public Property IRSHARTOPLAMIND As Decimal = 0.0
        Public Property IRSHARKDVMATRAH As Decimal = 0.0
        Public Property IRSHARKDVTUTAR As Decimal = 0.0
        Public Property IRSHARTOPLAMTUT As Decimal = 0.0
        Public Property IRSHARVADETAR As Date = "01.01.1900"
        Public Property IRSHARACIKLAMA1 As String = ""
        Public Property IRSHARACIKLAMA2 As String = ""
        Public Property IRSHARACIKLAMA3 As String = ""
        Public Property IRSHARPARTINO As String = ""
        Public Property IRSHARMASMER As String = ""
        Public Property IRSHARSERINO1 As String = ""
        Public Property IRSHARSERINO2 As String = ""
        Public Property IRSHARRB1 As Integer = 0
        Public Property IRSHARRB2 As Integer = 0
        Public Property IRSHARRB3 As Integer = 0
        Public Property IRSHARRB4 As Integer = 0
        Public Property IRSHARRB5 As Integer = 0
        Public Property IRSHARSATKOD As String = ""
        Public Property IRSHARODEMEKOD As String = ""
        Public Property IRSHARTOPLAMMAS As Decimal = 0.0
        Public Property IRSHARNETTUTAR As Decimal = 0.0
        Public Property IRSHARNETFIYAT As Decimal = 0.0
        Public Property IRSHARMALIYET As Decimal = 0.0
        Public Property IRSHAROTVMATRAH As Decimal = 0.0
        Public Property IRSHAROTVORAN As Decimal = 0.0
        Public Property IRSHAROTVFIYAT As Decimal = 0.0
        Public Property IRSHARTOPOTV As Decimal = 0.0
        Public Property IRSHAROTVTUTAR As Decimal = 0.0
        Public Property IRSHARMUHKOD As String = ""
        Public Property IRSHARMUHYANIND As Decimal = 0.0
        Public Property IRSHARMUHYANMAS As Decimal = 0.0
        Public Property IRSHARDOVFIYAT As Decimal = 0.0
        Public Property IRSHAREBTEN As Decimal = 0.0
        Public Property IRSHAREBTBOY As Decimal = 0.0
        Public Property IRSHAREBTYUK As Decimal = 0.0
        Public Property IRSHAREBTHCM As Decimal = 0.0
        Public Property IRSHAREBTAGR As Decimal = 0.0
        ''' <summary>
        ''' Two of each kind (CHAR, INT, DATE, TUT, MIK, DOVTUT, ORAN). The class gives these extra
        ''' slots no meaning beyond their types and defaults.
        ''' </summary>
        Public Property IRSHAREKCHAR1 As String = ""
        Public Property IRSHAREKCHAR2 As String = ""
        Public Property IRSHAREKINT1 As Integer = 0
        Public Property IRSHAREKINT2 As Integer = 0
        Public Property IRSHAREKDATE1 As Date = "01.01.1900"
        Public Property IRSHAREKDATE2 As Date = "01.01.1900"
        Public Property IRSHAREKTUT1 As Decimal = 0.0
        Public Property IRSHAREKTUT2 As Decimal = 0.0
        Public Property IRSHAREKMIK1 As Decimal = 0.0
        Public Property IRSHAREKMIK2 As Decimal = 0.0
        Public Property IRSHAREKDOVTUT1 As Decimal = 0.0
        Public Property IRSHAREKDOVTUT2 As Decimal = 0.0
        Public Property IRSHAREKORAN1 As Decimal = 0.0
        Public Property IRSHAREKORAN2 As Decimal = 0.0
        Public Property IRSHARDOVKUR As Decimal = 0.0
        Public Property IRSHAREFATFLAG As Integer = 0
        Public Property IRSHAROTVVERKOD As String = ""
        Public Property IRSHAREKVERGI As String = ""
        Public Property IRSHARDISTIP As Integer = 0
        Public Property IRSHARDISKOD As String = ""

        'Özel Liste Amaçlı
        Public IRSHARAMBALAJ As String = ""
        ''' <summary>
        ''' Initialized with Nothing, which for a Decimal is zero, so it starts at 0 like the 0.0
        ''' defaults. Like IRSHARAMBALAJ above it, this is a field rather than a property.
        ''' </summary>
        Public IRSHARAMBALAJMIK As Decimal = Nothing
        ''' <summary>
        ''' From here the members are auto-implemented properties again, so property-based
        ''' reflection sees them, unlike the two fields just above.
        ''' </summary>
        Public Property IRSHARTESALINANMIK As Decimal = 0.0
        Public Property IRSHARFAZLAMIK As Decimal = 0.0
        Public Property IRSHARREDSEBEP As String = ""
        Public Property IRSHARREDMIK As Decimal = 0.0
        Public Property IRSHARREDSEBEPKOD As String = ""
        Public Property IRSHAREKSIKMIK As Decimal = 0.0
        Public Property IRSHARZAMANSIKAYET As String = ""
        ''' <summary>
        ''' Empty like the IRSFIS constructor. The initializers above still run first, so a new row
        ''' has every default set.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Stand-alone settings row that no other class here references. It declares no constructor, so
    ''' Visual Basic supplies a public parameterless one, and the property initializers still apply.
    ''' </summary>
    Public Class IRSFISTIP
        Public Property IRSFTMODUL As Integer = 0
        Public Property IRSFTNO As Integer = 0
        Public Property IRSFTKOD As String = ""
        Public Property IRSFTACIKLAMA As String = ""
        Public Property IRSFTONAY As Integer = 0
        Public Property IRSFTEVRAKNO As Integer = 0
        Public Property IRSFTDIZDOS As String = ""
        Public Property IRSFTSTKFTNO As Integer = 0
        Public Property IRSFTFATFTNO As Integer = 0
        Public Property IRSFTFATKONT As Integer = 0
        Public Property IRSFTKDVDAHIL As Integer = 0
        Public Property IRSFTKAPALI As Integer = 0
        Public Property IRSFTTEVNO As Integer = 0
        Public Property IRSFTMAXSATIR As Integer = 0
        Public Property IRSFTOTVFLAG As Integer = 0
        Public Property IRSFTKDVOTVBLOKAJ As Integer = 0
        Public Property IRSFTEEVRAKNO As Integer = 0
    End Class

    ''' <summary>
    ''' Row type for IRSFIS.IRSTOPLAM. It has the same 34-member layout as TIRSHARTOPLAM, with the
    ''' IFT prefix in place of IHT, except for the sixth member: IFTIPTALFLAG here and IHTAKFLAG
    ''' there.
    ''' </summary>
    Public Class IRSFISTOPLAM
        Public Property IFTTAR As Date = "01.01.1900"
        Public Property IFTREFNO As Integer = 0
        Public Property IFTTIPI As Integer = 0
        Public Property IFTGCFLAG As Integer = 0
        Public Property IFTKAYONC As Integer = 0
        Public Property IFTIPTALFLAG As Integer = 0
        Public Property IFTKAYNAK As Integer = 0
        Public Property IFTIADEFLAG As Integer = 0
        Public Property IFTKDVDAHILFLAG As Integer = 0
        Public Property IFTCARKOD As String = ""
        Public Property IFTEVRAKNO1 As String = ""
        Public Property IFTEVRAKNO2 As String = ""
        Public Property IFTEVRAKNO3 As String = ""
        Public Property IFTKONU As Integer = 0
        Public Property IFTBASLIK As String = ""
        Public Property IFTTUTAR As Decimal = 0.0
        Public Property IFTONCELIK As Integer = 0
        ''' <summary>
        ''' Held only as a string. Nothing here evaluates it, so IFTTUTAR, IFTMATRAH and IFTORAN
        ''' keep whatever values are assigned to them.
        ''' </summary>
        Public Property IFTFORMUL As String = ""
        Public Property IFTMATRAH As Decimal = 0.0
        Public Property IFTORAN As Decimal = 0.0
        Public Property IFTKDVORAN As Decimal = 0.0
        Public Property IFTDOVKOD As String = ""
        Public Property IFTDOVTUR As String = ""
        Public Property IFTDOVTUTAR As Decimal = 0.0
        ''' <summary>
        ''' Same culture-based String-to-Date default as the other date members.
        ''' </summary>
        Public Property IFTVADETAR As Date = "01.01.1900"
        Public Property IFTTAMSAYI1 As Integer = 0
        Public Property IFTTAMSAYI2 As Integer = 0
        Public Property IFTTAMSAYI3 As Integer = 0
        Public Property IFTKOSUL As String = ""
        Public Property IFTACIKLAMA1 As String = ""
        Public Property IFTSAYI1 As Decimal = 0.0
        Public Property IFTVADESAYI As Integer = 0
        Public Property IFTKARTKOD As String = ""
        Public Property IFTEFATFLAG As Integer = 0
    End Class

    ''' <summary>
    ''' Parallel to IRSFISTOPLAM but not referenced by IRSFIS or IRSHAR, so its instances are built
    ''' and held separately. The two classes share no base type or interface, so code written for
    ''' one cannot accept the other without copying values member by member.
    ''' </summary>
    Public Class TIRSHARTOPLAM
        Public Property IHTTAR As Date = "01.01.1900"
        Public Property IHTREFNO As Integer = 0
        Public Property IHTTIPI As Integer = 0
        Public Property IHTGCFLAG As Integer = 0
        Public Property IHTKAYONC As Integer = 0
        Public Property IHTAKFLAG As Integer = 0
        Public Property IHTKAYNAK As Integer = 0
        Public Property IHTIADEFLAG As Integer = 0
        Public Property IHTKDVDAHILFLAG As Integer = 0
        Public Property IHTCARKOD As String = ""
        Public Property IHTEVRAKNO1 As String = ""
        Public Property IHTEVRAKNO2 As String = ""
        Public Property IHTEVRAKNO3 As String = ""
        Public Property IHTKONU As Integer = 0
        Public Property IHTBASLIK As String = ""
        Public Property IHTTUTAR As Decimal = 0.0
        Public Property IHTONCELIK As Integer = 0
        ''' <summary>
        ''' As with IFTFORMUL, this is only text that nothing here evaluates. IHTTUTAR and IHTMATRAH
        ''' are stored independently of it.
        ''' </summary>
        Public Property IHTFORMUL As String = ""
        Public Property IHTMATRAH As Decimal = 0.0
        Public Property IHTORAN As Decimal = 0.0
        Public Property IHTKDVORAN As Decimal = 0.0
        Public Property IHTDOVKOD As String = ""
        Public Property IHTDOVTUR As String = ""
        Public Property IHTDOVTUTAR As Decimal = 0.0
        ''' <summary>
        ''' Same culture-based String-to-Date default as the other date members.
        ''' </summary>
        Public Property IHTVADETAR As Date = "01.01.1900"
        Public Property IHTTAMSAYI1 As Integer = 0
        Public Property IHTTAMSAYI2 As Integer = 0
        Public Property IHTTAMSAYI3 As Integer = 0
        Public Property IHTKOSUL As String = ""
        Public Property IHTACIKLAMA1 As String = ""
        Public Property IHTSAYI1 As Decimal = 0.0
        Public Property IHTVADESAYI As Integer = 0
        Public Property IHTKARTKOD As String = ""
        Public Property IHTEFATFLAG As Integer = 0
    End Class
End Class
End Namespace
