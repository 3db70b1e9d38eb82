Namespace Data.PrileZo.Models
''' <summary>
''' Serves only as a container for nested classes and has no properties of its own, so the data tree
''' starts at TKALISFISISIL.
''' </summary>
Public Class ModelKaliteIsilGrup

    ''' <summary>
    ''' Header record whose ISLHAREKET list holds its lines; each line holds its own operation and
    ''' picture lists, forming a three-level tree.
    ''' </summary>
    Public Class TKALISFISISIL
        Public Property URTISID As Integer = 0
        Public Property URTISTAR As Date = "01.01.1900"
        Public Property URTISSIPFISREFNO As Integer = 0
        Public Property URTISNO As String = ""
        Public Property URTISNO2 As String = ""
        Public Property URTISCARKOD As String = ""
        Public Property URTISFISTIPI As Integer = 0
        Public Property URTISCARUNVAN As String = ""
        Public Property URTISACIKLAMA As String = ""
        Public Property URTISOZKOD1 As String = ""
        Public Property URTISOZKOD2 As String = ""
        Public Property URTISOZKOD3 As String = ""
        Public Property URTISDEPO As String = ""
        Public Property URTISILKKULKOD As String = ""
        Public Property URTISSONKULKOD As String = ""
        Public Property URTISILKTAR As Date = "01.01.1900"
        Public Property URTISSONTAR As Date = "01.01.1900"
        ''' <summary>
        ''' Starts empty; URTISHARFISID on the lines is neither set nor checked here, so the code
        ''' that fills this list must copy URTISID into each line.
        ''' </summary>
        Public Property ISLHAREKET As List(Of TKALISHARISIL) = New List(Of TKALISHARISIL)
    End Class

    ''' <summary>
    ''' Line record with three parallel unit and quantity pairs: BRM1 goes with MIKTAR1, and
    ''' likewise for 2 and 3.
    ''' </summary>
    Public Class TKALISHARISIL
        Public Property URTISHARID As Integer = 0
        Public Property URTISHARFISID As Integer = 0
        Public Property URTISHARTAR As Date = "01.01.1900"
        Public Property URTISHARSTKKOD As String = ""
        Public Property URTISHARSTKCINS As String = ""
        Public Property URTISHARSIPHARTAKIPNO As String = ""
        Public Property URTISHARSTKBRM1 As String = ""
        Public Property URTISHARSTKBRM2 As String = ""
        Public Property URTISHARSTKBRM3 As String = ""
        Public Property URTISHARMIKTAR1 As Decimal = 0
        Public Property URTISHARMIKTAR2 As Decimal = 0
        Public Property URTISHARMIKTAR3 As Decimal = 0
        Public Property URTISHARACIKLAMA As String = ""
        Public Property URTISHARISTISLEM As String = ""
        Public Property URTISHARISTSERTLIK As String = ""
        Public Property URTISHARISTCEKSERTLIK As String = ""
        ''' <summary>
        ''' These are Integers rather than Booleans, so values other than 0 and 1 can be stored.
        ''' </summary>
        Public Property URTISHARKRIYOJENIKISL As Integer = 0
        Public Property URTISHARTELDOGRAMA As Integer = 0
        Public Property URTISHARBASTAR As Date = "01.01.1900"
        Public Property URTISHARBITTAR As Date = "01.01.1900"
        ''' <summary>
        ''' ManageKaliteIsil writes this value to the URTISHARSURE column.
        ''' </summary>
        Public Property URTISHARSUREKAL As Decimal = 0
        Public Property HAREKETOPR As List(Of TKALISOPR) = New List(Of TKALISOPR)
        Public Property HAREKETRESIM As List(Of TKALISHARRESIM) = New List(Of TKALISHARRESIM)
    End Class

    ''' <summary>
    ''' Holds up to three operation steps per row in numbered slots of name, temperature, duration
    ''' and staff; slots left unused keep "" and 0.
    ''' </summary>
    Public Class TKALISOPR
        Public Property URTISOPRHARID As Integer = 0
        Public Property URTISOPRISLADI1 As String = ""
        Public Property URTISOPRISLSICAKLIK1 As Decimal = 0
        Public Property URTISOPRISLSURE1 As Decimal = 0
        Public Property URTISOPRISLPERSONEL1 As String = ""
        Public Property URTISOPRISLADI2 As String = ""
        Public Property URTISOPRISLSICAKLIK2 As Decimal = 0
        Public Property URTISOPRISLSURE2 As Decimal = 0
        Public Property URTISOPRISLPERSONEL2 As String = ""
        Public Property URTISOPRISLADI3 As String = ""
        Public Property URTISOPRISLSICAKLIK3 As Decimal = 0
        Public Property URTISOPRISLSURE3 As Decimal = 0
        Public Property URTISOPRISLPERSONEL3 As String = ""
    End Class

    ''' <summary>
    ''' Has no id field of its own, so a picture is tied to a line only by being in that line's
    ''' HAREKETRESIM list.
    ''' </summary>
    Public Class TKALISHARRESIM
        Public Property URTISHARRESIM As String = ""
        Public Property URTISHARRESIMPATH As String = ""
    End Class
End Class
End Namespace
