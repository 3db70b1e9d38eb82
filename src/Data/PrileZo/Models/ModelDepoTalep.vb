' Two nested data classes describe a header record, TDEPTALFIS, and its line records, TDEPTALHAR,
' with the header holding the lines in its HAREKET list. Scalar properties start at 0, an empty
' string or the date converted from "01.01.1900", and both classes carry a Moduller enum value
' that starts at 0. The classes do no validation or work of their own, so the code that fills them
' decides which values are meaningful.
Imports ElleVel.Obredex.Enums

Namespace Data.PrileZo.Models
Public Class ModelDepoTalep
    Public Class TDEPTALHAR
        Public Property TALHARID() As Integer = 0
        Public Property TALHARFISID() As Integer = 0
        Public Property TALHARTAKIPNO() As String = ""
        Public Property TALHARSTKKOD() As String = ""
        Public Property TALHARSTKCINS() As String = ""
        Public Property TALHARSTKBRM() As String = ""
        Public Property TALHARSTKMIKTAR() As Decimal = 0
        Public Property TALHARACIKLAMA() As String = ""
        Public Property TALHARTALTAR() As Date = "01.01.1900"
        Public Property TALHARKAYNAKREF() As Integer = 0
        ''' <summary>
        ''' Assigning 0 to an enum property sets its underlying value, and this is valid even if
        ''' Moduller names no member with that value.
        ''' </summary>
        Public Property TALHARKAYNAK() As Moduller = 0
        Public Property TALHARDEPO() As String = ""
        Public Property TALHARONDEPO() As String = ""
    End Class

    Public Class TDEPTALFIS
        Public Property TALFISID() As Integer = 0
        Public Property TALFISTAR() As Date = "01.01.1900"
        Public Property TALFISEVRNO() As String = ""
        Public Property TALFISCARKOD() As String = ""
        Public Property TALFISCARUNVAN() As String = ""
        Public Property TALFISEPOSTA() As String = ""
        Public Property TALFISYETKILI() As String = ""
        Public Property TALFISOZKOD1() As String = ""
        Public Property TALFISOZKOD2() As String = ""
        Public Property TALFISOZKOD3() As String = ""
        Public Property TALFISCARADR1() As String = ""
        Public Property TALFISCARADR2() As String = ""
        Public Property TALFISCARADR3() As String = ""
        Public Property TALFISCARULKE() As String = ""
        Public Property TALFISCARIL() As String = ""
        Public Property TALFISCARILCE() As String = ""
        Public Property TALFISCARTEL() As String = ""
        Public Property TALFISCARTEL2() As String = ""
        Public Property TALFISCARTEL3() As String = ""
        Public Property TALFISKAYNAK() As Moduller = 0
        Public Property TALFISSEVNO() As String = ""
        Public Property TALFISDEPO() As String = ""
        ''' <summary>
        ''' This is the only property without an initializer, so it stays Nothing on a new instance
        ''' and the list must be created before lines are added.
        ''' </summary>
        Public Property HAREKET() As List(Of TDEPTALHAR)
    End Class
End Class
End Namespace
