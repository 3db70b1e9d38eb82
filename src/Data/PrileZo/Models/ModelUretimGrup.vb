' Plain property bags with no behaviour of their own, nested so callers reach them through the
' outer class. List properties form two trees. A TURTISFIS owns TURTISHAR rows, and each of those
' rows owns two separate TMAKINEAKT lists. A TURTRECKART owns TURTRECDETAY rows, and TURTLOG
' stands alone. Every scalar starts at a non-null default, but no list is created, so each list
' property stays Nothing until a caller assigns one.
Namespace Data.PrileZo.Models
''' <summary>
''' The outer class has no members besides its nested types and serves only as a naming scope, so
''' references read as ModelUretimGrup.TURTISFIS and so on.
''' </summary>
Public Class ModelUretimGrup

    ''' <summary>
    ''' Header record that owns its rows only through ISHAREKET; its integers default to 0, its
    ''' booleans to False and its strings to empty.
    ''' </summary>
    Public Class TURTISFIS
        Public Property URTISID As Integer = 0
        Public Property URTISTIPNO As Integer = 0
        ''' <summary>
        ''' The String literal is converted to Date implicitly when the object is built; since day
        ''' and month are both 1, either field order gives 1 January 1900. Every Date property in
        ''' these classes uses this default, so a test for an unset date must compare against it,
        ''' not against Nothing.
        ''' </summary>
        Public Property URTISTAR As Date = "01.01.1900"
        Public Property URTISNO As String = ""
        Public Property URTISNO2 As String = ""
        Public Property URTISACIKLAMA As String = ""
        Public Property URTISOZKOD1 As String = ""
        Public Property URTISOZKOD2 As String = ""
        Public Property URTISOZKOD3 As String = ""
        Public Property URTISILKKULKOD As String = ""
        Public Property URTISSONKULKOD As String = ""
        Public Property URTISILKTAR As Date = "01.01.1900"
        Public Property URTISSONTAR As Date = "01.01.1900"
        ''' <summary>
        ''' Not initialized, so reading it or adding to it before a list is assigned throws
        ''' NullReferenceException.
        ''' </summary>
        Public Property ISHAREKET As List(Of TURTISHAR)
        Public Property STOKTUKETIMIKAPALI As Boolean = False
        Public Property PARTITUKETIMIKAPALI As Boolean = False

    End Class

    ''' <summary>
    ''' Row record; nothing in these classes ties a row to its header except membership in
    ''' ISHAREKET, and URTISHARFISID is just an Integer defaulting to 0.
    ''' </summary>
    Public Class TURTISHAR
        Public Property URTISHARID As Integer = 0
        Public Property URTISHARFISID As Integer = 0
        Public Property URTISHAROPRID As Integer = 0
        Public Property URTISHARURTEMRID As Integer = 0
        Public Property URTISHAROPRTAKIPNO As String = ""
        Public Property URTISHARISEMRNO As String = ""
        Public Property URTISHARTAR As Date = "01.01.1900"
        Public Property URTISHARDEPOKOD As String = ""
        Public Property URTISHARRECKOD As String = ""
        Public Property URTISHARUSTRECKOD As String = ""
        Public Property URTISHARSTKKOD As String = ""
        Public Property URTISHARSTKCINS As String = ""
        Public Property URTISHARSTKBRM As String = ""
        ''' <summary>
        ''' Decimal keeps quantities exact in base 10, so adding 0.1 and 0.2 gives exactly 0.3,
        ''' which Double would not.
        ''' </summary>
        Public Property URTISHARMIKTAR As Decimal = 0D
        Public Property URTISHARISTASYON As String = ""
        Public Property URTISHAROPERATORKOD As String = ""
        Public Property URTISHAROPERASYON As String = ""
        Public Property URTISHARSONRAKIOPR As String = ""
        Public Property URTISHARACIKLAMA As String = ""
        Public Property URTISHARBASTAR As Date = "01.01.1900"
        Public Property URTISHARBITTAR As Date = "01.01.1900"
        ''' <summary>
        ''' Held as a String rather than a number, like URTISHARSURE below, so any sum or comparison
        ''' must parse it first and must cope with the empty default.
        ''' </summary>
        Public Property URTISHAREKSURE As String = ""
        Public Property URTISHARBASFLAG As Integer = 0
        Public Property URTISHARSURE As String = ""
        Public Property URTISHARRECKEY As Integer = 0
        Public Property URTISHARPARENT As Integer = 0
        ''' <summary>
        ''' Two lists of the same element type, told apart only by which property holds them; both
        ''' start as Nothing.
        ''' </summary>
        Public Property ISHARARIZALAR As List(Of TMAKINEAKT)
        Public Property ISHARDURUSLAR As List(Of TMAKINEAKT)

    End Class

    ''' <summary>
    ''' Flat record with no list of its own, the leaf of the tree under TURTISFIS.
    ''' </summary>
    Public Class TMAKINEAKT
        Public Property MAKKATID As Integer = 0
        Public Property MAKAKTTAR As Date = "01.01.1900"
        Public Property MAKAKTKOD As String = ""
        Public Property MAKAKTDURUM As Integer = 0
        Public Property MAKAKTISLKOD As String = ""
        Public Property MAKAKTISLACIK As String = ""
        Public Property MAKAKTNEDEN As String = ""
        Public Property MAKAKTOPRID As Integer = 0
        Public Property MAKAKTOPRKOD As String = ""
        Public Property MAKAKTPCNAME As String = ""

    End Class

    ''' <summary>
    ''' Header of the second tree; URTRECMAMMIKTAR defaults to 0D, so an unset amount cannot be told
    ''' from a real zero.
    ''' </summary>
    Public Class TURTRECKART
        Public Property URTRECID As Integer = 0
        Public Property URTRECKOD As String = ""
        Public Property URTRECACIKLAMA As String = ""
        Public Property URTRECACIKLAMA2 As String = ""
        Public Property URTRECACIKLAMA3 As String = ""
        Public Property URTRECTIPI As Integer = 0
        Public Property URTRECCALFLAG As Boolean = False
        Public Property URTRECDEPOKOD As String = ""
        Public Property URTRECMAMKOD As String = ""
        Public Property URTRECMAMCINS As String = ""
        Public Property URTRECMAMBRM As String = ""
        Public Property URTRECMAMMIKTAR As Decimal = 0D
        Public Property URTRECOZKOD1 As String = ""
        Public Property URTRECOZKOD2 As String = ""
        Public Property URTRECOZKOD3 As String = ""
        Public Property URTRECOZKOD4 As String = ""
        Public Property URTRECOZKOD5 As String = ""
        Public Property URTRECREVKOD As String = ""
        Public Property URTRECREVTAR As Date = "01.01.1900"
        Public Property URTRECILKKULKOD As String = ""
        Public Property URTRECILKTAR As Date = "01.01.1900"
        Public Property URTRECSONKULKOD As String = ""
        Public Property URTRECSONTAR As Date = "01.01.1900"
        ''' <summary>
        ''' Shares its name with its element type, which VB allows; in a type position such as
        ''' List(Of ...) the name still means the class. Starts as Nothing.
        ''' </summary>
        Public Property TURTRECDETAY As List(Of TURTRECDETAY)

    End Class

    ''' <summary>
    ''' Detail row; URTRECKEY and URTRECPARENT are Strings here while the similarly named fields on
    ''' TURTISHAR are Integers, so copying between them needs a conversion.
    ''' </summary>
    Public Class TURTRECDETAY
        Public Property URTRECDETID As Integer = 0
        Public Property URTRECKOD As String = ""
        Public Property URTRECKEY As String = ""
        Public Property URTRECPARENT As String = ""
        Public Property URTRECSATIRTIP As Integer = 0
        Public Property URTRECSTKKOD As String = ""
        Public Property URTRECSTKCINS As String = ""
        Public Property URTRECSTKBRM As String = ""
        Public Property URTRECSTKGRUP As String = ""
        ''' <summary>
        ''' Three quantities and three dimensions, all Decimal with a 0D default.
        ''' </summary>
        Public Property URTRECMIKTAR As Decimal = 0D
        Public Property URTRECMIKTAR2 As Decimal = 0D
        Public Property URTRECMIKTAR3 As Decimal = 0D
        Public Property URTRECEN As Decimal = 0D
        Public Property URTRECBOY As Decimal = 0D
        Public Property URTRECKALINLIK As Decimal = 0D
        Public Property URTRECKALITE As String = ""
        Public Property URTRECACIKLAMA As String = ""
        Public Property URTRECISTASYON As String = ""
        Public Property URTRECOPR As String = ""
        ''' <summary>
        ''' These four values are Strings with empty defaults; numeric use requires parsing, and an
        ''' empty string will not parse as a number.
        ''' </summary>
        Public Property URTRECOPRSURE As String = ""
        Public Property URTRECSETUPSURE As String = ""
        Public Property URTRECFASONMALIYET As String = ""
        Public Property URTRECOPRMALIYET As String = ""

    End Class

    ''' <summary>
    ''' Standalone record with no list properties; its reference numbers are Integers defaulting to
    ''' 0, and its text fields default to empty.
    ''' </summary>
    Public Class TURTLOG
        Public Property LOGID As Integer = 0
        Public Property LOGTAR As Date = "01.01.1900"
        Public Property LOGKONU As Integer = 0
        Public Property LOGKYTKOD As String = ""
        Public Property LOGKYTKOD2 As String = ""
        Public Property LOGREFNO As Integer = 0
        Public Property LOGREFNO2 As Integer = 0
        Public Property LOGKULKOD As String = ""
        Public Property LOGACIK1 As String = ""
        Public Property LOGACIK2 As String = ""
        Public Property LOGACIK3 As String = ""
        Public Property LOGACIK4 As String = ""
        Public Property LOGACIK5 As String = ""

    End Class

End Class
End Namespace
