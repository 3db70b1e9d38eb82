' Declares plain data-holder classes for bank-related records, nested inside ModelBankaGrup so
' other code names them as ModelBankaGrup.BANKAFIS, ModelBankaGrup.BANKAHAR and so on. Every
' member is an auto-implemented read/write property with an initializer, except
' BANKAFIS.BANKAHAREKET, so a new instance starts with empty strings, zeros and a 1 January 1900
' date rather than Nothing. BANKAFIS is the only class that refers to another: its BANKAHAREKET
' list holds BANKAHAR records, while BANKHESAP and BANKA stand alone. No class has methods,
' validation or derived values, so each property holds exactly what a caller last assigned.
Namespace Data.Eta.Models
''' <summary>
''' Has no members of its own and only groups the four nested classes; because nested classes in VB
''' need no instance of the outer class, ModelBankaGrup itself never has to be created.
''' </summary>
Public Class ModelBankaGrup
    ''' <summary>
    ''' A flat record made only of scalar properties; nothing in it points back to a BANKAFIS, so
    ''' which header a record belongs to is decided by the list it is placed in.
    ''' </summary>
    Public Class BANKAHAR
        ''' <summary>
        ''' Initialising a Date from a string literal is an implicit String-to-Date conversion,
        ''' which compiles only with Option Strict Off and runs each time an instance is
        ''' constructed; because day and month are both 01, a day-first or month-first reading gives
        ''' the same 1 January 1900.
        ''' </summary>
        Public Property BANHARTAR() As Date = "01.01.1900"
        Public Property BANHARREFNO() As Integer = 0
        Public Property BANHARTIPI() As Integer = 0
        Public Property BANHARKAYONC() As Integer = 0
        Public Property BANHAROZELFIS() As Integer = 0
        Public Property BANHARKAYNAK() As Integer = 0
        Public Property BANHARGCFLAG() As Integer = 0
        Public Property BANHARKARREFNO() As Integer = 0
        Public Property BANHARMUHREFNO() As Integer = 0
        ''' <summary>
        ''' String properties start as "" rather than Nothing, so calls like Trim or Length on a
        ''' fresh instance do not throw; assigning Nothing later brings the null back.
        ''' </summary>
        Public Property BANHARHESKOD() As String = ""
        Public Property BANHARHESADI() As String = ""
        Public Property BANHARHESKARSIKOD() As String = ""
        Public Property BANHARHESKARSIADI() As String = ""
        Public Property BANHARSIRANO() As Integer = 0
        Public Property BANHARISTIPNO() As Integer = 0
        Public Property BANHARISTIPKOD() As String = ""
        Public Property BANHARKARTIP() As Integer = 0
        Public Property BANHARKARKOD() As String = ""
        Public Property BANHARKARUNVAN() As String = ""
        Public Property BANHARKARMUHKOD() As String = ""
        Public Property BANHARMUHADI() As String = ""
        Public Property BANHAREVRAKNO() As String = ""
        Public Property BANHARACIKLAMA() As String = ""
        ''' <summary>
        ''' Decimal keeps amounts exact in base 10, so 0.1 + 0.2 gives exactly 0.3, unlike Double;
        ''' none of the amount properties here is computed from another.
        ''' </summary>
        Public Property BANHARBORC() As Decimal = 0
        Public Property BANHARALACAK() As Decimal = 0
        Public Property BANHARDOVKOD() As String = ""
        Public Property BANHARDOVTUR() As String = ""
        Public Property BANHARDOVALACAK() As Decimal = 0
        Public Property BANHARDOVBORC() As Decimal = 0
        ''' <summary>
        ''' Date is a value type and cannot hold Nothing (assigning Nothing yields 1 January 0001),
        ''' so code that needs to tell whether a date was filled has to compare it with the 1900
        ''' default.
        ''' </summary>
        Public Property BANHARVALORTAR() As Date = "01.01.1900"
        Public Property BANHARVADETAR() As Date = "01.01.1900"
        Public Property BANHAROZKOD() As String = ""
        Public Property BANHARACIKLAMA1() As String = ""
        Public Property BANHARACIKLAMA2() As String = ""
        Public Property BANHARACIKLAMA3() As String = ""
        Public Property BANHARMASMER() As String = ""
        Public Property BANHARMASYUZ() As Decimal = 0
        Public Property BANHARMASTUT() As Decimal = 0
        Public Property BANHARMASMUHKOD() As String = ""
        Public Property BANHARSTPYUZ() As Decimal = 0
        Public Property BANHARSTPTUT() As Decimal = 0
        Public Property BANHARSTPMUHKOD() As String = ""
        Public Property BANHARFONYUZ() As Decimal = 0
        Public Property BANHARFONTUT() As Decimal = 0
        Public Property BANHARFONMUHKOD() As String = ""
        ''' <summary>
        ''' These reference numbers are plain Integers with no object link behind them; 0 is the
        ''' value on a record where they were never set.
        ''' </summary>
        Public Property BANHARTOPCARREFNO() As Integer = 0
        Public Property BANHARTOPKASREFNO() As Integer = 0
        Public Property BANHARODENDI() As Integer = 0
        Public Property BANHAREKCHAR1() As String = ""
        Public Property BANHAREKCHAR2() As String = ""
        Public Property BANHAREKINT1() As Integer = 0
        Public Property BANHAREKINT2() As Integer = 0
        ''' <summary>
        ''' The numbered pairs (EKDATE1 and EKDATE2, EKTUT1 and EKTUT2, and so on) are independent
        ''' properties; nothing keeps the two members of a pair in step.
        ''' </summary>
        Public Property BANHAREKDATE1() As Date = "01.01.1900"
        Public Property BANHAREKDATE2() As Date = "01.01.1900"
        Public Property BANHAREKTUT1() As Decimal = 0
        Public Property BANHAREKTUT2() As Decimal = 0
        Public Property BANHAREKMIK1() As Decimal = 0
        Public Property BANHAREKMIK2() As Decimal = 0
        Public Property BANHAREKDOVTUT1() As Decimal = 0
        Public Property BANHAREKDOVTUT2() As Decimal = 0
        Public Property BANHAREKORAN1() As Decimal = 0
        Public Property BANHAREKORAN2() As Decimal = 0
        ''' <summary>
        ''' BANHARDOVTUTAR2 is stored, not calculated from BANHARDOVKUR2 or any other property, so a
        ''' caller that wants these values consistent must set each one.
        ''' </summary>
        Public Property BANHARDOVKOD2() As String = ""
        Public Property BANHARDOVTUR2() As String = ""
        Public Property BANHARDOVTUTAR2() As Decimal = 0
        Public Property BANHARDOVKUR() As Decimal = 0
        Public Property BANHARDOVKUR2() As Decimal = 0
        Public Property BANHARKARBANKOD() As String = ""
        Public Property BANHARKARSUBKOD() As String = ""
        Public Property BANHARKARHESAPNO() As String = ""
        Public Property BANHARKARIBANNO() As String = ""
        Public Property BANHARKARFIRADRES() As String = ""
        Public Property BANHARKARFIRTEL() As String = ""
        Public Property BANHARKARFIRVERADI() As String = ""
        Public Property BANHARKARFIRVERNO() As String = ""
        Public Property BANHARKARFIRTCNO() As String = ""
        Public Property BANHARKARKARTNO() As String = ""
        ''' <summary>
        ''' BANHARNETTUTAR is likewise an assigned value and does not change when BANHARBORC,
        ''' BANHARALACAK or the other amounts change.
        ''' </summary>
        Public Property BANHARNETTUTAR() As Decimal = 0
        Public Property BANHARODEREFNO() As Integer = 0
        Public Property BANHARODESIRANO() As Integer = 0
        Public Property BANHARDISTIP() As Integer = 0
        Public Property BANHARDISKOD() As String = ""
    End Class
    ''' <summary>
    ''' Its first thirteen properties repeat the suffixes of BANKAHAR's first thirteen (TAR, REFNO,
    ''' TIPI through HESKARSIADI) under a BANFIS prefix; no code copies values between a BANKAFIS
    ''' and its BANKAHAR records, so any such mapping is up to the caller.
    ''' </summary>
    Public Class BANKAFIS
        Public Property BANFISTAR() As Date = "01.01.1900"
        Public Property BANFISREFNO() As Integer = 0
        Public Property BANFISTIPI() As Integer = 0
        Public Property BANFISKAYONC() As Integer = 0
        Public Property BANFISOZELFIS() As Integer = 0
        Public Property BANFISKAYNAK() As Integer = 0
        Public Property BANFISGCFLAG() As Integer = 0
        Public Property BANFISKARREFNO() As Integer = 0
        Public Property BANFISMUHREFNO() As Integer = 0
        Public Property BANFISHESKOD() As String = ""
        Public Property BANFISHESADI() As String = ""
        Public Property BANFISHESKARSIKOD() As String = ""
        Public Property BANFISHESKARSIADI() As String = ""
        Public Property BANFISOZKOD1() As String = ""
        Public Property BANFISOZKOD2() As String = ""
        Public Property BANFISOZKOD3() As String = ""
        Public Property BANFISACIKLAMA1() As String = ""
        Public Property BANFISACIKLAMA2() As String = ""
        Public Property BANFISACIKLAMA3() As String = ""
        Public Property BANFISEVRAKNO1() As String = ""
        Public Property BANFISEVRAKNO2() As String = ""
        Public Property BANFISEVRAKNO3() As String = ""
        Public Property BANFISDOVTAR() As Date = "01.01.1900"
        ''' <summary>
        ''' These four totals are stored values; adding, removing or editing records in BANKAHAREKET
        ''' does not update them. For example, two records with BANHARBORC 100 and 50 leave
        ''' BANFISBORCTOP at 0 until a caller assigns 150.
        ''' </summary>
        Public Property BANFISBORCTOP() As Decimal = 0
        Public Property BANFISALACAKTOP() As Decimal = 0
        Public Property BANFISDOVBORCTOP() As Decimal = 0
        Public Property BANFISDOVALACAKTOP() As Decimal = 0
        Public Property BANFISHAZKOD() As String = ""
        ''' <summary>
        ''' The HAZ, KONT and ONAY groups each pair a String KOD, a Date TAR and a String NOT,
        ''' starting at "", 1 January 1900 and ""; each property is set on its own, so filling one
        ''' group leaves the others at their defaults.
        ''' </summary>
        Public Property BANFISHAZTAR() As Date = "01.01.1900"
        Public Property BANFISHAZNOT() As String = ""
        Public Property BANFISKONTKOD() As String = ""
        Public Property BANFISKONTTAR() As Date = "01.01.1900"
        Public Property BANFISKONTNOT() As String = ""
        Public Property BANFISONAYKOD() As String = ""
        Public Property BANFISONAYTAR() As Date = "01.01.1900"
        Public Property BANFISONAYNOT() As String = ""
        Public Property BANFISMASMER() As String = ""
        Public Property BANFISTOPCARREFNO() As Integer = 0
        Public Property BANFISTOPKASREFNO() As Integer = 0
        Public Property BANFISSEVNO() As Integer = 0
        Public Property BANFISISYKOD() As String = ""
        Public Property BANFISDOVKOD() As String = ""
        Public Property BANFISDOVTUR() As String = ""
        Public Property BANFISDOVKUR() As Decimal = 0
        Public Property BANFISKARTDOVTOP() As Decimal = 0
        Public Property BANFISTRNTAR() As Date = "01.01.1900"
        Public Property BANFISTRNREFNO() As Integer = 0
        Public Property BANFISTRNTIPI() As Integer = 0
        ''' <summary>
        ''' Unlike every other property here, this list has no initializer, so it is Nothing on a
        ''' new BANKAFIS; calling Add or looping over it before assigning a New List(Of BANKAHAR)
        ''' throws NullReferenceException. List is a reference type, so the BANKAFIS and whoever
        ''' built the list share the same instance.
        ''' </summary>
        Public Property BANKAHAREKET() As List(Of BANKAHAR)
    End Class
    ''' <summary>
    ''' Holds only scalar values and has no object reference to BANKA, BANKAFIS or BANKAHAR.
    ''' </summary>
    Public Class BANKHESAP
        Public Property BANHESKOD() As String = ""
        Public Property BANHESADI() As String = ""
        Public Property BANHESADI2() As String = ""
        Public Property BANHESADI3() As String = ""
        Public Property BANHESTIPKOD() As String = ""
        Public Property BANHESBANKOD() As String = ""
        Public Property BANHESSUBKOD() As String = ""
        Public Property BANHESOZKOD1() As String = ""
        Public Property BANHESOZKOD2() As String = ""
        Public Property BANHESOZKOD3() As String = ""
        Public Property BANHESOZKOD4() As String = ""
        Public Property BANHESOZKOD5() As String = ""
        Public Property BANHESDOVKOD() As String = ""
        Public Property BANHESDOVTUR() As String = ""
        Public Property BANHESACIK1() As String = ""
        Public Property BANHESACIK2() As String = ""
        Public Property BANHESACIK3() As String = ""
        Public Property BANHESACIK4() As String = ""
        Public Property BANHESACIK5() As String = ""
        Public Property BANHESHESAPNO() As String = ""
        Public Property BANHESCEKEVRAKNO() As Integer = 0
        Public Property BANHESVADEGUN() As Integer = 0
        Public Property BANHESKOMTUTAR() As Decimal = 0
        Public Property BANHESKOMORAN() As Decimal = 0
        Public Property BANHESFAIZORAN() As Decimal = 0
        Public Property BANHESFAIZKOMTUTAR() As Decimal = 0
        Public Property BANHESFAIZKOMORAN() As Decimal = 0
        Public Property BANHESFAIZDVORAN() As Decimal = 0
        Public Property BANHESBSMVORAN() As Decimal = 0
        Public Property BANHESKAYKULORAN() As Decimal = 0
        Public Property BANHESMUTABAKATTAR() As Date = "01.01.1900"
        Public Property BANHESMUTABAKATTUT() As Decimal = 0
        Public Property BANHESTEMINATTAR() As Date = "01.01.1900"
        Public Property BANHESTEMINATTUT() As Decimal = 0
        Public Property BANHESTEMINATNOT() As String = ""
        Public Property BANHESMUHKODU() As String = ""
        ''' <summary>
        ''' Each MIN and MAX pair is stored as given with no check between them; for example,
        ''' BANHESMINTUT 500 with BANHESMAXTUT 100 is accepted.
        ''' </summary>
        Public Property BANHESMINTUT() As Decimal = 0
        Public Property BANHESMAXTUT() As Decimal = 0
        Public Property BANHESGIRMINTUT() As Decimal = 0
        Public Property BANHESGIRMAXTUT() As Decimal = 0
        Public Property BANHESCIKMINTUT() As Decimal = 0
        Public Property BANHESCIKMAXTUT() As Decimal = 0
        ''' <summary>
        ''' These flag properties are Integers rather than Booleans, so any Integer value can be
        ''' stored; a new instance starts with 0.
        ''' </summary>
        Public Property BANHESCALFLAG() As Integer = 0
        Public Property BANHESTERSBAK() As Integer = 0
        Public Property BANHESTARKONT() As Integer = 0
        Public Property BANHESSONGIRTAR() As Date = "01.01.1900"
        Public Property BANHESSONCIKTAR() As Date = "01.01.1900"
        ''' <summary>
        ''' BANHESBAKIYE is not derived from the two totals; setting BANHESBORCTOP to 100 and
        ''' BANHESALACAKTOP to 40 leaves BANHESBAKIYE at 0 until it is assigned. The same holds for
        ''' the OZEL totals and BANHESOZELBAKIYE below.
        ''' </summary>
        Public Property BANHESBORCTOP() As Decimal = 0
        Public Property BANHESALACAKTOP() As Decimal = 0
        Public Property BANHESBAKIYE() As Decimal = 0
        Public Property BANHESTAKASKOD() As String = ""
        Public Property BANHESSEVNO() As Integer = 0
        Public Property BANHESCEKMUHKODU() As String = ""
        Public Property BANHESOZELBORCTOP() As Decimal = 0
        Public Property BANHESOZELALACAKTOP() As Decimal = 0
        Public Property BANHESOZELBAKIYE() As Decimal = 0
        Public Property BANHESPKOMORAN() As Decimal = 0
        Public Property BANHESPTAKKIRFLAG() As Integer = 0
        Public Property BANHESPTAKKIRKODU() As String = ""
        Public Property BANHESPTEKPUANORAN() As Decimal = 0
        Public Property BANHESPTAKPUANORAN() As Decimal = 0
        ''' <summary>
        ''' From here the POSTEK, POSTAK and POSATM blocks repeat one suffix set (BLKGUN,
        ''' BLKGUNKODU, KOMORAN, PUANORAN, PUANBLKGUN and a final ORAN) for each of KEN, DIG and
        ''' YDS; the POSTAK groups add IBLKGUN, DBLKGUN, KIRFLAG and KIRKODU. Every group is a
        ''' separate set of properties, so nothing is shared or copied between them.
        ''' </summary>
        Public Property BANHESPOSTEKKENBLKGUN() As Integer = 0
        Public Property BANHESPOSTEKKENBLKGUNKODU() As String = ""
        Public Property BANHESPOSTEKKENKOMORAN() As Decimal = 0
        Public Property BANHESPOSTEKKENPUANORAN() As Decimal = 0
        Public Property BANHESPOSTEKKENPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSTEKKENISLEMORAN() As Decimal = 0
        Public Property BANHESPOSTEKDIGBLKGUN() As Integer = 0
        Public Property BANHESPOSTEKDIGBLKGUNKODU() As String = ""
        Public Property BANHESPOSTEKDIGKOMORAN() As Decimal = 0
        Public Property BANHESPOSTEKDIGPUANORAN() As Decimal = 0
        Public Property BANHESPOSTEKDIGPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSTEKDIGISLEMORAN() As Decimal = 0
        Public Property BANHESPOSTEKYDSBLKGUN() As Integer = 0
        Public Property BANHESPOSTEKYDSBLKGUNKODU() As String = ""
        Public Property BANHESPOSTEKYDSKOMORAN() As Decimal = 0
        Public Property BANHESPOSTEKYDSPUANORAN() As Decimal = 0
        Public Property BANHESPOSTEKYDSPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSTEKYDSISLEMORAN() As Decimal = 0
        Public Property BANHESPOSTAKKENIBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKKENDBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKKENBLKGUNKODU() As String = ""
        Public Property BANHESPOSTAKKENKOMORAN() As Decimal = 0
        Public Property BANHESPOSTAKKENPUANORAN() As Decimal = 0
        Public Property BANHESPOSTAKKENPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKKENISLEMORAN() As Decimal = 0
        Public Property BANHESPOSTAKKENKIRFLAG() As Integer = 0
        Public Property BANHESPOSTAKKENKIRKODU() As String = ""
        Public Property BANHESPOSTAKDIGIBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKDIGDBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKDIGBLKGUNKODU() As String = ""
        Public Property BANHESPOSTAKDIGKOMORAN() As Decimal = 0
        Public Property BANHESPOSTAKDIGPUANORAN() As Decimal = 0
        Public Property BANHESPOSTAKDIGPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKDIGISLEMORAN() As Decimal = 0
        Public Property BANHESPOSTAKDIGKIRFLAG() As Integer = 0
        Public Property BANHESPOSTAKDIGKIRKODU() As String = ""
        Public Property BANHESPOSTAKYDSIBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKYDSDBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKYDSBLKGUNKODU() As String = ""
        Public Property BANHESPOSTAKYDSKOMORAN() As Decimal = 0
        Public Property BANHESPOSTAKYDSPUANORAN() As Decimal = 0
        Public Property BANHESPOSTAKYDSPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSTAKYDSISLEMORAN() As Decimal = 0
        Public Property BANHESPOSTAKYDSKIRFLAG() As Integer = 0
        Public Property BANHESPOSTAKYDSKIRKODU() As String = ""
        Public Property BANHESPOSATMKENBLKGUN() As Integer = 0
        Public Property BANHESPOSATMKENBLKGUNKODU() As String = ""
        Public Property BANHESPOSATMKENKOMORAN() As Decimal = 0
        Public Property BANHESPOSATMKENPUANORAN() As Decimal = 0
        Public Property BANHESPOSATMKENPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSATMKENSLEMORAN() As Decimal = 0
        Public Property BANHESPOSATMDIGBLKGUN() As Integer = 0
        Public Property BANHESPOSATMDIGBLKGUNKODU() As String = ""
        Public Property BANHESPOSATMDIGKOMORAN() As Decimal = 0
        Public Property BANHESPOSATMDIGPUANORAN() As Decimal = 0
        Public Property BANHESPOSATMDIGPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSATMDIGSLEMORAN() As Decimal = 0
        Public Property BANHESPOSATMYDSBLKGUN() As Integer = 0
        Public Property BANHESPOSATMYDSBLKGUNKODU() As String = ""
        Public Property BANHESPOSATMYDSKOMORAN() As Decimal = 0
        Public Property BANHESPOSATMYDSPUANORAN() As Decimal = 0
        Public Property BANHESPOSATMYDSPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSATMYDSSLEMORAN() As Decimal = 0
        ''' <summary>
        ''' These trailing POS properties stand outside the repeated groups and are set separately
        ''' from them; the TIP and SEKLI values are Integers with no range check.
        ''' </summary>
        Public Property BANHESPOSTEKPUANBLKGUN() As Integer = 0
        Public Property BANHESPOSTEKPUANKOMORAN() As Decimal = 0
        Public Property BANHESPOSKULUCRET() As Decimal = 0
        Public Property BANHESPOSVALGUNTIP() As Integer = 0
        Public Property BANHESPOSYUVARLAMATIP() As Integer = 0
        Public Property BANHESPOSKIRDIRMASEKLI() As Integer = 0
        ''' <summary>
        ''' Stored as a plain String with no format or length check; it starts as "".
        ''' </summary>
        Public Property BANHESHESAPIBANNO() As String = ""
    End Class
    ''' <summary>
    ''' The smallest class here, with five String properties, all starting as "" and none linked to
    ''' the other classes by reference.
    ''' </summary>
    Public Class BANKA
        ''' <summary>
        ''' Because BANKNO is a String, leading zeros are kept, so "0012" and "12" are different
        ''' values; any code that compares bank numbers compares them as text.
        ''' </summary>
        Public Property BANKNO() As String = ""
        Public Property BANKADI() As String = ""
        Public Property BANKACIKLAMA1() As String = ""
        Public Property BANKACIKLAMA2() As String = ""
        Public Property BANKACIKLAMA3() As String = ""
    End Class
End Class
End Namespace
