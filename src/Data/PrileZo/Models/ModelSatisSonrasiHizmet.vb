' Holds plain data classes nested in one container class, with no methods or logic of their own.
' Every scalar property starts at a non-Nothing default (0, 0D, an empty string or a date), so a
' new instance can be read without null checks. Two classes also carry a public list field that
' starts as Nothing. Values are only stored: nothing here validates, converts or computes one
' property from another.
Namespace Data.PrileZo.Models
''' <summary>
''' Acts only as a container, so callers reach each model through a qualified name such as
''' ModelSatisSonrasiHizmet.TSERVIS; it has no members besides the nested classes.
''' </summary>
Public Class ModelSatisSonrasiHizmet
#Region "PRILEZO TSERVIS Modelleri"

    Public Class TSERVIS

        Property SERID As Integer = 0
        Property SERFLAG As Integer = 0
        Property SERDURUM As Integer = 0
        Property SERGARANTIFLAG As Integer = 0
        Property SERCARKOD As String = ""
        Property SERCARUNVAN As String = ""
        Property SERBILDIREN As String = ""
        Property SERBILDIRENTEL As String = ""
        Property SEREPOSTA As String = ""
        Property SERCARULKE As String = ""
        Property SERCARIL As String = ""
        Property SERCARILCE As String = ""
        Property SERCARADRES As String = ""
        Property SERCARACIKLAMA As String = ""
        ''' <summary>
        ''' Visual Basic converts this string literal to DateTime each time an instance is created,
        ''' using the current culture; day.month.year and month.day.year order both give 1 January
        ''' 1900. Every other DateTime default in this file is seeded the same way.
        ''' </summary>
        Property SERTAR As DateTime = "01.01.1900"
        Property SERNO As String = ""
        Property SERSTKKOD As String = ""
        Property SERSTKCINSI As String = ""
        Property SERSTKSERINO As String = ""
        Property SERTEMSILCI As String = ""
        Property SERONCELIK As String = ""
        Property SERTALEP As String = ""
        Property SERBASTAR As DateTime = "01.01.1900"
        Property SERBITTAR As DateTime = "01.01.1900"
        ''' <summary>
        ''' Start and end times are free strings kept apart from the SERBASTAR and SERBITTAR dates,
        ''' so no time format is enforced and the date and time parts can disagree.
        ''' </summary>
        Property SERBASTIME As String = ""
        Property SERBITTIME As String = ""
        Property SERKATEGORI As Integer = 0
        Property SERARIZA As Integer = 0
        Property SEROZKOD1 As String = ""
        Property SEROZKOD2 As String = ""
        Property SEROZKOD3 As String = ""
        Property SEROZKOD4 As String = ""
        Property SEROZKOD5 As String = ""
        Property SERILKKULKOD As String = ""
        Property SERILKTAR As DateTime = "01.01.1900"
        Property SERSONKULKOD As String = ""
        Property SERSONTAR As DateTime = "01.01.1900"

        ''' <summary>
        ''' This is a public field rather than a property, and it is not initialized, so it is
        ''' Nothing on a new instance; code must assign a list before calling Add or iterating it.
        ''' </summary>
        Public TSERVISARIZA As List(Of TSERVISARIZA)

        Property ENLEMBOYLAM As String = ""

    End Class

    Public Class TSERVISAKT

        Property SERAKTID As Integer = 0
        Property SERAKTSERID As Integer = 0
        Property SERAKTTARIH As DateTime = "01.01.1900"
        Property SERAKTDURUM As Integer = 0
        Property SERAKTGONTIP As Integer = 0
        Property SERAKTEKIP As Integer = 0
        Property SERAKTARAC As Integer = 0
        Property SERAKTARACKM As Decimal = 0D
        Property SERAKTBASTAR As DateTime = "01.01.1900"
        Property SERAKTBASSAAT As String = ""
        Property SERAKTSERSAAT As String = ""
        Property SERAKTMAKSAAT As String = ""
        Property SERAKTACIKLAMA As String = ""
        Property SERAKTILKKULKOD As String = ""
        Property SERAKTILKTAR As DateTime = "01.01.1900"
        Property SERAKTSONKULKOD As String = ""
        Property SERAKTSONTAR As DateTime = "01.01.1900"

        ''' <summary>
        ''' Like the list on TSERVIS, this field starts as Nothing and must be created by the caller
        ''' before use.
        ''' </summary>
        Public TSERVISHARPAR As List(Of TSERVISHARPAR)

    End Class

    Public Class TSERVISHARPAR

        Property SERHARPARID As Integer = 0
        Property SERHARPARFISID As Integer = 0
        Property SERHARPARKOD As String = ""
        Property SERHARPARCINS As String = ""
        Property SERHARPARBIRIM As String = ""
        Property SERHARPARMIKTAR As Decimal = 0D
        Property SERHARPARFIYAT As Decimal = 0D
        ''' <summary>
        ''' SERHARPARTUTAR is not derived from SERHARPARMIKTAR or SERHARPARFIYAT; setting those two
        ''' leaves it at 0D until a caller assigns it.
        ''' </summary>
        Property SERHARPARTUTAR As Decimal = 0D
        Property SERHARPARDOVKOD As String = ""
        Property SERHARPARDOVKUR As Decimal = 0D
        Property SERHARPARKODTIP As Integer = 0

    End Class

    Public Class TSERVISARIZA

        Property ARIZAID As Integer = 0
        Property SERFISID As Integer = 0
        Property ARIZAKOD As String = ""
        Property ARIZAACIK As String = ""
        Property ARIZAACIK2 As String = ""
        Property ARIZAACIK3 As String = ""

    End Class

    Public Class TSERVISEKIP

        Property EKIPID As Integer = 0
        Property EKIPACIK As String = ""

    End Class

    Public Class TSERVISGONTIP

        Property GONTIPID As Integer = 0
        Property GONTIPACIKLAMA As String = ""

    End Class


    Public Class TSERVISTANARAC

        Property SERARACCINS As String = ""
        Property SERARACID As Integer = 0
        Property SERARACMARKA As String = ""
        Property SERARACMODEL As String = ""
        ''' <summary>
        ''' The model year is kept as a string, so no numeric or range check applies to it.
        ''' </summary>
        Property SERARACMODELYIL As String = ""
        Property SERARACPLAKA As String = ""

    End Class

    Public Class TSERVISTANARIZA

        Property SERARIZAACIK As String = ""
        Property SERARIZAACIK2 As String = ""
        Property SERARIZAACIK3 As String = ""
        Property SERARIZAID As Integer = 0
        Property SERARIZAKOD As String = ""
        Property SERARIZAOZKOD1 As String = ""
        Property SERARIZAOZKOD2 As String = ""
        Property SERARIZAOZKOD3 As String = ""

    End Class

    Public Class TSERVISTANARIZACOZ

        Property SERARIZACOZACIK As String = ""
        Property SERARIZACOZFISID As Integer = 0
        Property SERARIZACOZID As Integer = 0
        Property SERARIZACOZKEYID As Integer = 0
        Property SERARIZACOZPARENTID As Integer = 0

    End Class

    Public Class TSERVISTANEKIP

        Property EKIPFISACIK As String = ""
        Property EKIPFISID As Integer = 0
        Property EKIPGOREV As String = ""
        Property EKIPKULADI As String = ""
        Property EKIPKULKOD As String = ""
        Property EKIPPERID As Integer = 0

    End Class

    Public Class TSERVISTANTIP

        Property SERTIPACIKLAMA As String = ""
        Property SERTIPID As Integer = 0
        Property SERTIPTIPI As Integer = 0

    End Class


#End Region

End Class
End Namespace
