' Two property bags with the same SABIT fields, differing only in their last members and holding
' no behavior of their own.
Namespace Data.PrileZo.Models

    Public Class ModelParametersMobil

        ''' <summary>
        ''' SABITMODUL and SABITKONU start at -1 rather than 0, so an unset value differs from a
        ''' zero a caller assigns.
        ''' </summary>
        Public Property SABITMODUL() As Integer = -1
        Public Property SABITKONU() As Integer = -1
        Public Property SABITINT() As Integer = 0
        Public Property SABITSTR() As String = ""
        Public Property SABITSIRKET() As String = ""
        Public Property SABITDBL() As Decimal = 0
        Public Property SABITDATE() As DateTime = "01.01.1900"
        ''' <summary>
        ''' These two exist only here; ModelParameters has SABITKULKOD instead.
        ''' </summary>
        Public Property SABITYETGRUPID() As Integer = 0
        Public Property SABITUYGULAMA() As Integer = 0

    End Class

    Public Class ModelParameters

        Public Property SABITMODUL() As Integer = -1
        Public Property SABITKONU() As Integer = -1
        Public Property SABITINT() As Integer = 0
        Public Property SABITSTR() As String = ""
        Public Property SABITSIRKET() As String = ""
        Public Property SABITDBL() As Decimal = 0
        Public Property SABITDATE() As DateTime = "01.01.1900"
        Public Property SABITKULKOD() As String = ""

    End Class
End Namespace
