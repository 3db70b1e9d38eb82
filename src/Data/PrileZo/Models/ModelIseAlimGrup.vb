Namespace Data.PrileZo.Models
''' <summary>
''' Groups one candidate record with its related detail lists into a single object. The nested
''' classes define the shape of each row. Every list property starts empty, so a caller can add to
''' it or loop over it without creating it first.
''' </summary>
Public Class ModelIseAlimGrup
    ''' <summary>
    ''' Created eagerly, so Aday is never Nothing on a new instance; its fields keep their defaults
    ''' until assigned.
    ''' </summary>
    Public Property Aday As TIK_ISEALIMADAY = New TIK_ISEALIMADAY
    Public Property Ogrenim As List(Of TIK_ISEALIMOGRENIM) = New List(Of TIK_ISEALIMOGRENIM)
    Public Property Diller As List(Of TIK_ISEALIMDIL) = New List(Of TIK_ISEALIMDIL)
    Public Property Beceriler As List(Of TIK_ISEALIMBECERI) = New List(Of TIK_ISEALIMBECERI)
    Public Property Tecrubeler As List(Of TIK_ISEALIMTECRUBE) = New List(Of TIK_ISEALIMTECRUBE)
    Public Property Sertifikalar As List(Of TIK_ISEALIMSERTIFIKA) = New List(Of TIK_ISEALIMSERTIFIKA)
    Public Property Referanslar As List(Of TIK_ISEALIMREFERANS) = New List(Of TIK_ISEALIMREFERANS)
    Public Property Hobiler As List(Of TIK_ISEALIMHOBI) = New List(Of TIK_ISEALIMHOBI)
    Public Property Baglantilar As List(Of TIK_ISEALIMBAGLANTI) = New List(Of TIK_ISEALIMBAGLANTI)

    ''' <summary>
    ''' Flat record for one candidate: every String starts as "", every number at 0 and every Date
    ''' at the 1900 value, so a freshly built object can be read without null checks on any
    ''' property.
    ''' </summary>
    Public Class TIK_ISEALIMADAY
        ''' <summary>
        ''' Each row class below repeats this ADAYID field; nothing in these classes copies or
        ''' compares the value, so the code that fills the lists must set it to match the candidate.
        ''' </summary>
        Public Property ADAYID As Integer = 0
        Public Property ADAYTCFLAG As Integer = 0
        Public Property ADAYADI As String = ""
        Public Property ADAYSOYAD As String = ""
        Public Property ADAYTCNO As String = ""
        ''' <summary>
        ''' Assigning a String literal to a Date relies on implicit conversion, which parses the
        ''' text using the current culture when the object is built; every Date default in this file
        ''' follows the same pattern.
        ''' </summary>
        Public Property ADAYBASVURTAR As Date = "01.01.1900"
        Public Property ADAYCINSIYET As String = ""
        Public Property ADAYDOGTAR As Date = "01.01.1900"
        Public Property ADAYDOGYER As String = ""
        Public Property ADAYMEDENIHAL As String = ""
        Public Property ADAYEHLIYETFLAG As Integer = 0
        Public Property ADAYEHLIYETSINIF As String = ""
        Public Property ADAYBASVURUSEKLI As String = ""
        Public Property ADAYESDURUM As String = ""
        Public Property ADAYESMESLEK As String = ""
        Public Property ADAYCOCUKSAY As Integer = 0
        Public Property ADAYASKERLIKDURUM As String = ""
        Public Property ADAYTECILTAR As Date = "01.01.1900"
        Public Property ADAYSABIKAFLAG As Integer = 0
        Public Property ADAYOZURFLAG As Integer = 0
        Public Property ADAYTELNO As String = ""
        Public Property ADAYTELNO2 As String = ""
        Public Property ADAYEPOSTA As String = ""
        Public Property ADAYEVDURUM As String = ""
        Public Property ADAYADRES As String = ""
        ''' <summary>
        ''' Declared as Decimal, so the amount is held exactly in base ten rather than as a binary
        ''' floating-point value.
        ''' </summary>
        Public Property ADAYUCRETBEKLENTI As Decimal = 0
        Public Property ADAYBASVURUDEP As Integer = 0
        Public Property ADAYBASVURUPOZISYON As Integer = 0
        Public Property ADAYVARDIYAFLAG As Integer = 0
        Public Property ADAYMESAIFLAG As Integer = 0
        Public Property ADAYSEYEHATFLAG As Integer = 0
        Public Property ADAYKANGRUBU As String = ""
        Public Property ADAYSIGARAFLAG As Integer = 0
        Public Property ADAYFIZIKENGELFLAG As Integer = 0
        Public Property ADAYGECIRHASTALIK As String = ""
        Public Property ADAYKRONIKFLAG As Integer = 0
        Public Property ADAYGECIRAMELIYAT As String = ""
        Public Property ADAYACIK1 As String = ""
        Public Property ADAYACIK2 As String = ""
        Public Property ADAYACIK3 As String = ""
        Public Property ADAYACIK4 As String = ""
        Public Property ADAYACIK5 As String = ""
    End Class
    ''' <summary>
    ''' One education entry; the start and end dates share the same 1900 default, so an entry with
    ''' neither date filled reads as a zero-length period.
    ''' </summary>
    Public Class TIK_ISEALIMOGRENIM
        Public Property ADAYID As Integer = 0
        Public Property OGROKUL As String = ""
        Public Property OGROKULBOLUM As String = ""
        Public Property OGRIL As String = ""
        Public Property OGRBASTAR As Date = "01.01.1900"
        Public Property OGRBITTAR As Date = "01.01.1900"
        Public Property OGRNOTORT As Decimal = 0
    End Class
    ''' <summary>
    ''' Reading, writing and speaking levels are three separate integers; this class fixes no range
    ''' for them beyond the default 0.
    ''' </summary>
    Public Class TIK_ISEALIMDIL
        Public Property ADAYID As Integer = 0
        Public Property DILAD As String = ""
        Public Property DILOKUMA As Integer = 0
        Public Property DILYAZMA As Integer = 0
        Public Property DILKONUSMA As Integer = 0
    End Class
    ''' <summary>
    ''' Skill entry whose type and level are integers, while the name and description are free text.
    ''' </summary>
    Public Class TIK_ISEALIMBECERI
        Public Property ADAYID As Integer = 0
        Public Property BECERITIP As Integer = 0
        Public Property BECERIADI As String = ""
        Public Property BECERIDERECE As Integer = 0
        Public Property BECERIACIK As String = ""
    End Class
    ''' <summary>
    ''' TECTOPLAMCALISMA is a String, so the total working period is stored as entered and is not
    ''' computed from the entry and exit dates beside it.
    ''' </summary>
    Public Class TIK_ISEALIMTECRUBE
        Public Property ADAYID As Integer = 0
        Public Property TECFIRMA As String = ""
        Public Property TECGOREV As String = ""
        Public Property TECGIRTAR As Date = "01.01.1900"
        Public Property TECCIKTAR As Date = "01.01.1900"
        Public Property TECTOPLAMCALISMA As String = ""
        Public Property TECAYRILISNEDEN As String = ""
        Public Property TECACIK1 As String = ""
    End Class
    Public Class TIK_ISEALIMSERTIFIKA
        Public Property ADAYID As Integer = 0
        Public Property SRTKURSAD As String = ""
        Public Property SRTVERENFIRMA As String = ""
        Public Property SRTTAR As Date = "01.01.1900"
        Public Property SRTSURE As String = ""
        Public Property SRTAD As String = ""
    End Class
    Public Class TIK_ISEALIMREFERANS
        Public Property ADAYID As Integer = 0
        Public Property REFADSOYAD As String = ""
        Public Property REFFIRMA As String = ""
        Public Property REFPOZISYON As String = ""
        Public Property REFTELNO As String = ""
    End Class
    Public Class TIK_ISEALIMHOBI
        Public Property ADAYID As Integer = 0
        Public Property HOBIACIK As String = ""
    End Class
    ''' <summary>
    ''' Link entry with a free-text kind and address, both defaulting to "".
    ''' </summary>
    Public Class TIK_ISEALIMBAGLANTI
        Public Property ADAYID As Integer = 0
        Public Property BGLTUR As String = ""
        Public Property BGLADRES As String = ""
    End Class
End Class
End Namespace
