' Defines plain data shapes with no behaviour: five classes nested in ModelFaturaGrup, each a flat
' set of public members given defaults, so a new instance has empty strings, zero numbers and a
' fixed date instead of Nothing, with one exception. FATFIS is the only type that refers to
' another, through its FATHAREKET list of FATHAR rows, so a FATFIS and its rows travel together as
' one object graph. TFATHARTOPLAM and FATFISTOPLAM repeat the same member layout under different
' prefixes, and FATFISTIP holds only integer and string settings. No member computes anything, so
' every total, rate and flag holds only what a caller assigns.
Namespace Data.Eta.Models
''' <summary>
''' The outer class declares no members of its own and only scopes the nested types, so callers
''' write ModelFaturaGrup.FATHAR and so on; an instance of ModelFaturaGrup itself carries no data.
''' </summary>
Public Class ModelFaturaGrup
    Public Class FATHAR
        ''' <summary>
        ''' The string literal is converted to Date when each instance is constructed, which needs
        ''' Option Strict Off to compile. Because day and month are both 01, the value is 1 January
        ''' 1900 whichever order the current culture reads them in. Every Date member in this file
        ''' uses the same default, so an unassigned date reads as 1 January 1900 rather than
        ''' Date.MinValue.
        ''' </summary>
        Public Property FATHARTAR As Date = "01.01.1900"
        Public Property FATHARREFNO As Integer = 0
        Public Property FATHARTIPI As Integer = 0
        Public Property FATHARGCFLAG As Integer = 0
        Public Property FATHARKAYONC As Integer = 0
        Public Property FATHARIPTALFLAG As Integer = 0
        Public Property FATHARKAYNAK As Integer = 0
        Public Property FATHARIADE As Integer = 0
        ''' <summary>
        ''' String members default to "" rather than Nothing, so a fresh instance can be
        ''' concatenated or measured with Length without a null check.
        ''' </summary>
        Public Property FATHARCARKOD As String = ""
        Public Property FATHARSIRANO As Integer = 0
        Public Property FATHARKODTIP As Integer = 0
        Public Property FATHARSTKKOD As String = ""
        Public Property FATHARSTKCINS As String = ""
        Public Property FATHARSTKBRM As String = ""
        Public Property FATHARDEPOKOD As String = ""
        Public Property FATHARBARKOD As String = ""
        Public Property FATHAROZDESKOD As String = ""
        Public Property FATHARBENZERKOD As String = ""
        ''' <summary>
        ''' The five quantity members are independent Decimals starting at 0; none is derived from
        ''' another or from the price members below.
        ''' </summary>
        Public Property FATHARMIKTAR As Decimal = 0
        Public Property FATHARMIKTAR2 As Decimal = 0
        Public Property FATHARMIKTAR3 As Decimal = 0
        Public Property FATHARMIKTAR4 As Decimal = 0
        Public Property FATHARMIKTAR5 As Decimal = 0
        Public Property FATHARFIYTIP As String = ""
        Public Property FATHARFIYAT As Decimal = 0
        Public Property FATHARTUTAR As Decimal = 0
        Public Property FATHARDOVKOD As String = ""
        Public Property FATHARDOVTUR As String = ""
        Public Property FATHARDOVTUTAR As Decimal = 0
        Public Property FATHAROZKOD As String = ""
        Public Property FATHARACIKLAMA As String = ""
        Public Property FATHARKDVYUZ As Decimal = 0
        ''' <summary>
        ''' The ISKYUZ, ISKYTUT and ISKGTUT groups each run from 1 to 5 as parallel sets, but
        ''' nothing here ties member n of one set to member n of another or keeps them consistent.
        ''' </summary>
        Public Property FATHARISKYUZ1 As Decimal = 0
        Public Property FATHARISKYUZ2 As Decimal = 0
        Public Property FATHARISKYUZ3 As Decimal = 0
        Public Property FATHARISKYUZ4 As Decimal = 0
        Public Property FATHARISKYUZ5 As Decimal = 0
        Public Property FATHARISKYTUT1 As Decimal = 0
        Public Property FATHARISKYTUT2 As Decimal = 0
        Public Property FATHARISKYTUT3 As Decimal = 0
        Public Property FATHARISKYTUT4 As Decimal = 0
        Public Property FATHARISKYTUT5 As Decimal = 0
        Public Property FATHARISKGTUT1 As Decimal = 0
        Public Property FATHARISKGTUT2 As Decimal = 0
        Public Property FATHARISKGTUT3 As Decimal = 0
        Public Property FATHARISKGTUT4 As Decimal = 0
        Public Property FATHARISKGTUT5 As Decimal = 0
        ''' <summary>
        ''' The amount members below are stored, not calculated: setting FATHARMIKTAR to 3 and
        ''' FATHARFIYAT to 10 leaves FATHARTUTAR, FATHARKDVTUTAR and FATHARTOPLAMTUT at 0 until a
        ''' caller assigns them.
        ''' </summary>
        Public Property FATHARDIGERIND As Decimal = 0
        Public Property FATHARTOPLAMIND As Decimal = 0
        Public Property FATHARKDVMATRAH As Decimal = 0
        Public Property FATHARKDVTUTAR As Decimal = 0
        Public Property FATHARTOPLAMTUT As Decimal = 0
        Public Property FATHARVADETAR As Date = "01.01.1900"
        Public Property FATHARACIKLAMA1 As String = ""
        Public Property FATHARACIKLAMA2 As String = ""
        Public Property FATHARACIKLAMA3 As String = ""
        Public Property FATHARPARTINO As String = ""
        Public Property FATHARMASMER As String = ""
        Public Property FATHARSERINO1 As String = ""
        Public Property FATHARSERINO2 As String = ""
        ''' <summary>
        ''' The five RB members are plain Integers defaulting to 0, with no range enforced.
        ''' </summary>
        Public Property FATHARRB1 As Integer = 0
        Public Property FATHARRB2 As Integer = 0
        Public Property FATHARRB3 As Integer = 0
        Public Property FATHARRB4 As Integer = 0
        Public Property FATHARRB5 As Integer = 0
        Public Property FATHARSATKOD As String = ""
        Public Property FATHARODEMEKOD As String = ""
        Public Property FATHARTOPLAMMAS As Decimal = 0
        Public Property FATHARNETTUTAR As Decimal = 0
        Public Property FATHARNETFIYAT As Decimal = 0
        Public Property FATHARMALIYET As Decimal = 0
        Public Property FATHAROTVMATRAH As Decimal = 0
        Public Property FATHAROTVORAN As Decimal = 0
        Public Property FATHAROTVFIYAT As Decimal = 0
        Public Property FATHARTOPOTV As Decimal = 0
        Public Property FATHAROTVTUTAR As Decimal = 0
        Public Property FATHARMUHKOD As String = ""
        Public Property FATHARMUHYANIND As Decimal = 0
        Public Property FATHARMUHYANMAS As Decimal = 0
        Public Property FATHARDOVFIYAT As Decimal = 0
        Public Property FATHAREBTEN As Decimal = 0
        Public Property FATHAREBTBOY As Decimal = 0
        Public Property FATHAREBTYUK As Decimal = 0
        Public Property FATHAREBTHCM As Decimal = 0
        Public Property FATHAREBTAGR As Decimal = 0
        ''' <summary>
        ''' Lines from here through FATHAREKORAN2 form seven pairs numbered 1 and 2, one pair per
        ''' data type. The two date members of the pair also start at 1 January 1900.
        ''' </summary>
        Public Property FATHAREKCHAR1 As String = ""
        Public Property FATHAREKCHAR2 As String = ""
        Public Property FATHAREKINT1 As Integer = 0
        Public Property FATHAREKINT2 As Integer = 0
        Public Property FATHAREKDATE1 As Date = "01.01.1900"
        Public Property FATHAREKDATE2 As Date = "01.01.1900"
        Public Property FATHAREKTUT1 As Decimal = 0
        Public Property FATHAREKTUT2 As Decimal = 0
        Public Property FATHAREKMIK1 As Decimal = 0
        Public Property FATHAREKMIK2 As Decimal = 0
        Public Property FATHAREKDOVTUT1 As Decimal = 0
        Public Property FATHAREKDOVTUT2 As Decimal = 0
        Public Property FATHAREKORAN1 As Decimal = 0
        Public Property FATHAREKORAN2 As Decimal = 0
        Public Property FATHARDOVKUR As Decimal = 0
        Public Property FATHAREFATFLAG As Integer = 0
        Public Property FATHAROTVVERKOD As String = ""
        Public Property FATHAREKVERGI As String = ""
        Public Property FATHARDISTIP As Integer = 0
        Public Property FATHARDISKOD As String = ""
        ''' <summary>
        ''' Unlike every other member of FATHAR, this and the next line are public fields rather
        ''' than auto-properties. Code that lists members through Type.GetProperties will not find
        ''' them, although ordinary reads and writes look the same.
        ''' </summary>
        Public FATHARAMBALAJ As String = ""
        ''' <summary>
        ''' Nothing assigned to a Decimal gives 0, so this starts at 0 like the other Decimal
        ''' members.
        ''' </summary>
        Public FATHARAMBALAJMIK As Decimal = Nothing

    End Class

    ''' <summary>
    ''' FATFIS keeps its own date, reference number, type and flag members with the same first seven
    ''' suffixes as FATHAR (TAR, REFNO, TIPI, GCFLAG, KAYONC, IPTALFLAG, KAYNAK). Nothing in this
    ''' class copies those values into the rows in FATHAREKET, so each row's matching members must
    ''' be set separately.
    ''' </summary>
    Public Class FATFIS
        Public Property FATFISTAR As Date = "01.01.1900"
        Public Property FATFISREFNO As Integer = 0
        Public Property FATFISTIPI As Integer = 0
        Public Property FATFISGCFLAG As Integer = 0
        Public Property FATFISKAYONC As Integer = 0
        Public Property FATFISIPTALFLAG As Integer = 0
        Public Property FATFISKAYNAK As Integer = 0
        ''' <summary>
        ''' These five reference numbers are plain Integers defaulting to 0; the class does not look
        ''' up or check what they point to.
        ''' </summary>
        Public Property FATFISSTKREFNO As Integer = 0
        Public Property FATFISCARREFNO As Integer = 0
        Public Property FATFISMUHREFNO As Integer = 0
        Public Property FATFISKASREFNO As Integer = 0
        Public Property FATFISBANREFNO As Integer = 0
        Public Property FATFISKAPFLAG As Integer = 0
        Public Property FATFISBASFLAG As Integer = 0
        Public Property FATFISOZELFIS As Integer = 0
        Public Property FATFISDEPOFLAG As Integer = 0
        Public Property FATFISIADEFLAG As Integer = 0
        Public Property FATFISKDVDAHILFLAG As Integer = 0
        Public Property FATFISTEVKIFATFLAG As Integer = 0
        Public Property FATFISANADEPO As String = ""
        Public Property FATFISPARTIKOD As String = ""
        Public Property FATFISODEMEKOD As String = ""
        Public Property FATFISSATKOD As String = ""
        Public Property FATFISMASMER As String = ""
        Public Property FATFISCARKOD As String = ""
        Public Property FATFISCARUNVAN As String = ""
        Public Property FATFISADRESNO As Integer = 0
        Public Property FATFISADRES1 As String = ""
        Public Property FATFISADRES2 As String = ""
        Public Property FATFISADRES3 As String = ""
        Public Property FATFISPOSTAKOD As String = ""
        Public Property FATFISULKE As String = ""
        Public Property FATFISIL As String = ""
        Public Property FATFISILCE As String = ""
        Public Property FATFISVERDAIRE As String = ""
        Public Property FATFISVERHESNO As String = ""
        Public Property FATFISSAAT As String = ""
        Public Property FATFISVADETAR As Date = "01.01.1900"
        Public Property FATFISKDVVADETAR As Date = "01.01.1900"
        Public Property FATFISIRSTAR As Date = "01.01.1900"
        Public Property FATFISIRSNO As String = ""
        Public Property FATFISEVRAKNO1 As String = ""
        Public Property FATFISEVRAKNO2 As String = ""
        Public Property FATFISEVRAKNO3 As String = ""
        Public Property FATFISOZKOD1 As String = ""
        Public Property FATFISOZKOD2 As String = ""
        Public Property FATFISOZKOD3 As String = ""
        Public Property FATFISACIKLAMA1 As String = ""
        Public Property FATFISACIKLAMA2 As String = ""
        Public Property FATFISACIKLAMA3 As String = ""
        Public Property FATFISHAZKOD As String = ""
        Public Property FATFISHAZTAR As Date = "01.01.1900"
        Public Property FATFISHAZNOT As String = ""
        Public Property FATFISKONTKOD As String = ""
        Public Property FATFISKONTTAR As Date = "01.01.1900"
        Public Property FATFISKONTNOT As String = ""
        Public Property FATFISONAYKOD As String = ""
        Public Property FATFISONAYTAR As Date = "01.01.1900"
        Public Property FATFISONAYNOT As String = ""
        Public Property FATFISKDVORANI As Decimal = 0
        ''' <summary>
        ''' These header totals are independent of the rows. Two FATHAR rows with FATHARTOPLAMTUT of
        ''' 50 each still leave FATFISGENTOPLAM at 0 until it is assigned.
        ''' </summary>
        Public Property FATFISMALTOP As Decimal = 0
        Public Property FATFISKALINDYTOP As Decimal = 0
        Public Property FATFISKALINDTTOP As Decimal = 0
        Public Property FATFISSATINDTOP As Decimal = 0
        Public Property FATFISGENINDTOP As Decimal = 0
        Public Property FATFISSATMASTOP As Decimal = 0
        Public Property FATFISGENMASTOP As Decimal = 0
        Public Property FATFISBRUTTOPLAM As Decimal = 0
        Public Property FATFISKDVMATRAHI As Decimal = 0
        Public Property FATFISKDVTUTARI As Decimal = 0
        Public Property FATFISARATOPLAM As Decimal = 0
        Public Property FATFISKDVALTIINDTOP As Decimal = 0
        Public Property FATFISKDVALTIEKTOP As Decimal = 0
        Public Property FATFISGENTOPLAM As Decimal = 0
        Public Property FATFISTEVTUTAR As Decimal = 0
        ''' <summary>
        ''' The header's currency members are separate from each row's FATHARDOVKOD, FATHARDOVTUR
        ''' and FATHARDOVKUR; no code here keeps them equal.
        ''' </summary>
        Public Property FATFISDOVTAR As Date = "01.01.1900"
        Public Property FATFISDOVKOD As String = ""
        Public Property FATFISDOVTUR As String = ""
        Public Property FATFISDOVKUR As Decimal = 0
        Public Property FATFISGENDOVTOP As Decimal = 0
        Public Property FATFISTEVNO As Integer = 0
        Public Property FATFISTEVORAN As Decimal = 0
        Public Property FATFISSEVNO As Integer = 0
        Public Property FATFISISYKOD As String = ""
        Public Property FATFISOTVFLAG As Integer = 0
        Public Property FATFISOTVKDVBLOKAJ As Integer = 0
        Public Property FATFISTOPOTV As Decimal = 0
        Public Property FATFISTOPOTUT As Decimal = 0
        Public Property FATFISTCKIMLIKNO As String = ""
        Public Property FATFISTRNTAR As Date = "01.01.1900"
        Public Property FATFISTRNREFNO As Integer = 0
        Public Property FATFISTRNTIPI As Integer = 0
        Public Property FATFISEFATFLAG As Integer = 0
        Public Property FATFISEKVERGIINDTOP As Decimal = 0
        Public Property FATFISEKVERGIILVTOP As Decimal = 0
        Public Property FATFISEKVERGITOP As Decimal = 0
        Public Property FATFISDISTIP As Integer = 0
        Public Property FATFISDISKOD As String = ""
        Public Property FATFISKASKOD As String = ""
        Public Property FATFISKSYKOD As String = ""
        Public Property FATFISADRFATYETKILI As String = ""
        Public Property FATFISADRFATTELEFON As String = ""
        ''' <summary>
        ''' The delivery address members sit beside the FATFISADRES members above, and neither set
        ''' is filled from the other.
        ''' </summary>
        Public Property FATFISSEVKADR1 As String = ""
        Public Property FATFISSEVKADR2 As String = ""
        Public Property FATFISSEVKADR3 As String = ""
        Public Property FATFISSEVKADRIL As String = ""
        Public Property FATFISSEVKADRILCE As String = ""
        Public Property FATFISSEVKADRULKE As String = ""
        Public Property FATFISSEVKADRYETKILI As String = ""
        Public Property FATFISSEVKADRTELEFON As String = ""
        Public Property FATFISSEVKADRPOSTA As String = ""
        Public Property FATFISSEVKADRNO As Integer = 0
        Public Property FATFISIHRAC As Integer = 0
        Public Property FATFISTASKOD As String = ""
        Public Property FATFISTASUNVAN As String = ""
        Public Property FATFISVERKIMTIP As Integer = 0
        Public Property FATFISVERKIMNO As String = ""
        Public Property FATFISTESLIMEDEN As String = ""
        Public Property FATFISSURUCUKODU As String = ""
        Public Property FATFISSURUCUADI As String = ""
        Public Property FATFISSURUCUSOYADI As String = ""
        Public Property FATFISSURUCUTCNO As String = ""
        Public Property FATFISARACPLAKA As String = ""
        Public Property FATFISADRTASKOD As String = ""
        Public Property FATFISADRTASYETKILI As String = ""
        Public Property FATFISADRVERHESNO As String = ""
        Public Property FATFISADRTARIH As Date = "01.01.1900"
        Public Property FATFISADRTAKIPNO As String = ""
        Public Property FATFISEPOSTA As String = ""
        Public Property FATFISGONDERIMSEKLI As String = ""
        ''' <summary>
        ''' This is the only member in the file without an initializer, so it is Nothing on a new
        ''' FATFIS. A caller must assign a New List(Of FATHAR) before calling Add, and before
        ''' iterating with For Each; otherwise a NullReferenceException is thrown.
        ''' </summary>
        Public Property FATHAREKET As List(Of FATHAR)
    End Class

    ''' <summary>
    ''' TFATHARTOPLAM matches FATFISTOPLAM member for member in the same order, 34 members each,
    ''' with an FHT prefix in place of FFT. The only suffix that differs is the fifth member: AKFLAG
    ''' here against IPTALFLAG there. Neither type is referenced by FATFIS or FATHAR in this file.
    ''' </summary>
    Public Class TFATHARTOPLAM
        Public Property FHTTAR As Date = "01.01.1900"
        Public Property FHTREFNO As Integer = 0
        Public Property FHTTIPI As Integer = 0
        Public Property FHTGCFLAG As Integer = 0
        Public Property FHTKAYONC As Integer = 0
        ''' <summary>
        ''' This is the position where FATFISTOPLAM has FFTIPTALFLAG, so a suffix-based copy between
        ''' the two types needs an explicit mapping for this one member.
        ''' </summary>
        Public Property FHTAKFLAG As Integer = 0
        Public Property FHTKAYNAK As Integer = 0
        Public Property FHTIADEFLAG As Integer = 0
        Public Property FHTKDVDAHILFLAG As Integer = 0
        Public Property FHTCARKOD As String = ""
        Public Property FHTEVRAKNO1 As String = ""
        Public Property FHTEVRAKNO2 As String = ""
        Public Property FHTEVRAKNO3 As String = ""
        Public Property FHTKONU As Integer = 0
        Public Property FHTBASLIK As String = ""
        Public Property FHTTUTAR As Decimal = 0
        Public Property FHTONCELIK As Integer = 0
        ''' <summary>
        ''' The formula and the FHTKOSUL condition text are stored as plain strings; nothing in this
        ''' model parses or evaluates them.
        ''' </summary>
        Public Property FHTFORMUL As String = ""
        Public Property FHTMATRAH As Decimal = 0
        Public Property FHTORAN As Decimal = 0
        Public Property FHTKDVORAN As Decimal = 0
        Public Property FHTDOVKOD As String = ""
        Public Property FHTDOVTUR As String = ""
        Public Property FHTDOVTUTAR As Decimal = 0
        Public Property FHTVADETAR As Date = "01.01.1900"
        Public Property FHTTAMSAYI1 As Integer = 0
        Public Property FHTTAMSAYI2 As Integer = 0
        Public Property FHTTAMSAYI3 As Integer = 0
        Public Property FHTKOSUL As String = ""
        Public Property FHTACIKLAMA1 As String = ""
        Public Property FHTSAYI1 As Decimal = 0
        Public Property FHTVADESAYI As Integer = 0
        Public Property FHTKARTKOD As String = ""
        Public Property FHTEFATFLAG As Integer = 0
    End Class

    ''' <summary>
    ''' FATFISTOPLAM uses the same layout as TFATHARTOPLAM under the FFT prefix, with the same
    ''' string, zero and 1900 defaults.
    ''' </summary>
    Public Class FATFISTOPLAM
        Public Property FFTTAR As Date = "01.01.1900"
        Public Property FFTREFNO As Integer = 0
        Public Property FFTTIPI As Integer = 0
        Public Property FFTGCFLAG As Integer = 0
        Public Property FFTKAYONC As Integer = 0
        ''' <summary>
        ''' This is where TFATHARTOPLAM has FHTAKFLAG instead, which is the one suffix mismatch
        ''' between the two otherwise identical types.
        ''' </summary>
        Public Property FFTIPTALFLAG As Integer = 0
        Public Property FFTKAYNAK As Integer = 0
        Public Property FFTIADEFLAG As Integer = 0
        Public Property FFTKDVDAHILFLAG As Integer = 0
        Public Property FFTCARKOD As String = ""
        Public Property FFTEVRAKNO1 As String = ""
        Public Property FFTEVRAKNO2 As String = ""
        Public Property FFTEVRAKNO3 As String = ""
        Public Property FFTKONU As Integer = 0
        Public Property FFTBASLIK As String = ""
        Public Property FFTTUTAR As Decimal = 0
        Public Property FFTONCELIK As Integer = 0
        ''' <summary>
        ''' As in TFATHARTOPLAM, formula and condition values are held only as text.
        ''' </summary>
        Public Property FFTFORMUL As String = ""
        Public Property FFTMATRAH As Decimal = 0
        Public Property FFTORAN As Decimal = 0
        Public Property FFTKDVORAN As Decimal = 0
        Public Property FFTDOVKOD As String = ""
        Public Property FFTDOVTUR As String = ""
        Public Property FFTDOVTUTAR As Decimal = 0
        Public Property FFTVADETAR As Date = "01.01.1900"
        Public Property FFTTAMSAYI1 As Integer = 0
        Public Property FFTTAMSAYI2 As Integer = 0
        Public Property FFTTAMSAYI3 As Integer = 0
        Public Property FFTKOSUL As String = ""
        Public Property FFTACIKLAMA1 As String = ""
        Public Property FFTSAYI1 As Decimal = 0
        Public Property FFTVADESAYI As Integer = 0
        Public Property FFTKARTKOD As String = ""
        Public Property FFTEFATFLAG As Integer = 0
    End Class

    ''' <summary>
    ''' FATFISTIP has no Date, reference number or list members; every member is an Integer
    ''' defaulting to 0 or a String defaulting to "", and the Integer flags are not limited to 0 or
    ''' 1.
    ''' </summary>
    Public Class FATFISTIP
        Public Property FATFTMODUL As Integer = 0
        Public Property FATFTNO As Integer = 0
        Public Property FATFTKOD As String = ""
        Public Property FATFTACIKLAMA As String = ""
        Public Property FATFTONAY As Integer = 0
        Public Property FATFTEVRAKNO As Integer = 0
        Public Property FATFTDIZDOS As String = ""
        Public Property FATFTMUHGRUP As String = ""
        Public Property FATFTSTKFTNO As Integer = 0
        Public Property FATFTCARFTNO As Integer = 0
        Public Property FATFTMUHFTNO As Integer = 0
        Public Property FATFTKASFTNO As Integer = 0
        Public Property FATFTBANFTNO As Integer = 0
        ''' <summary>
        ''' FATFTKDVDAHIL and FATFTOTVFLAG have counterparts on FATFIS named FATFISKDVDAHILFLAG and
        ''' FATFISOTVFLAG, but no code here copies a FATFISTIP setting into a FATFIS.
        ''' </summary>
        Public Property FATFTKDVDAHIL As Integer = 0
        Public Property FATFTKAPALI As Integer = 0
        Public Property FATFTTEVNO As Integer = 0
        Public Property FATFTISLGRPNO As Integer = 0
        Public Property FATFTCARMUHGRUP As String = ""
        Public Property FATFTMAXSATIR As Integer = 0
        Public Property FATFTOTVFLAG As Integer = 0
        ''' <summary>
        ''' The similarly named FATFIS member is FATFISOTVKDVBLOKAJ, with the two parts in the
        ''' opposite order, so mapping members by matching their suffixes will not pair these two.
        ''' </summary>
        Public Property FATFTKDVOTVBLOKAJ As Integer = 0
        Public Property FATFTEEVRAKNO As Integer = 0
    End Class
End Class
End Namespace
