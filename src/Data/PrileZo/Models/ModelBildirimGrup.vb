' Two nested plain data classes hold the fields of a record and of a second record carrying an
' integer BILDIRIMID and a KULKOD string. Every property starts at 0, an empty string or a fixed
' date, so none starts as Nothing.
Imports ElleVel.Obredex.Enums

Namespace Data.PrileZo.Models
Public Class ModelBildirimGrup
    Public Class TBILDIRIM
        Public Property ID() As Integer = 0
        Public Property MODUL() As Integer = 0
        Public Property KONU() As Integer = 0
        Public Property TIP() As Integer = 0
        Public Property ACIKLAMA() As String = ""
        Public Property KYTKOD() As String = ""
        Public Property KYTREFNO() As Integer = 0
        Public Property OLUSTURAN() As String = ""
        ''' <summary>
        ''' Visual Basic converts this string literal to a Date when each instance is created;
        ''' OKUNMATARIHI gets the same default.
        ''' </summary>
        Public Property OLUSTURMATARIHI() As Date = "01.01.1900"
    End Class
    Public Class TBILDIRIMAKT
        Public Property ID() As Integer = 0
        Public Property BILDIRIMID() As Integer = 0
        Public Property KULKOD() As String = ""
        Public Property OKUNDU() As Integer = 0
        Public Property OKUNMATARIHI() As Date = "01.01.1900"
    End Class
End Class
End Namespace
