' Plain data classes nested in ModelFuar describe a configurable form and the records filled in
' with it. Headings hold sub-headings, which hold content items, and each level carries its own
' SIRANO ordering value. A TFUARFIS record carries contact details plus a list of TFUARHAR
' answers, each tying a value to a heading and sub-heading by ID. TFUARTAN is a separate record
' with start and end dates.
Namespace Data.PrileZo.Models
Public Class ModelFuar

    Public Class TFUARTANANABASLIK
        Public Property ID As Integer = 0
        Public Property BASLIKADI As String = ""
        Public Property SIRANO As Integer = 0
        Public Property AKTIF As Integer = 0
        ''' <summary>
        ''' This is a public field, not a property, and has no initializer, so it stays Nothing
        ''' until it is assigned; callers must check for Nothing before iterating it.
        ''' </summary>
        Public TFUARTANALTBASLIK As List(Of TFUARTANALTBASLIK)
    End Class
    Public Class TFUARTANALTBASLIK
        Public Property ID As Integer = 0
        ''' <summary>
        ''' Links back to the owning TFUARTANANABASLIK by its ID.
        ''' </summary>
        Public Property ANABASLIKID As Integer = 0
        Public Property BASLIKADI As String = ""
        Public Property SECENEKTIPI As Integer = 0
        Public Property SIRANO As Integer = 0
        Public Property ZORUNLU As Integer = 0
        Public Property AKTIF As Integer = 0
        ''' <summary>
        ''' Like the heading's list, this field starts as Nothing rather than as an empty list.
        ''' </summary>
        Public TFUARTANICERIK As List(Of TFUARTANICERIK)
    End Class

    Public Class TFUARTANICERIK
        Public Property ID As Integer = 0
        Public Property ALTBASLIKID As Integer = 0
        Public Property ICERIKADI As String = ""
        Public Property SIRANO As Integer = 0
    End Class
    Public Class TFUARFIS
        Public Property ID As Integer = 0
        Public Property FUARADI As String = ""
        Public Property GORUSMEYAPAN As String = ""
        ''' <summary>
        ''' Visual Basic's implicit conversion turns the string into a Date when the object is
        ''' built, giving a placeholder value instead of Date's own minimum.
        ''' </summary>
        Public Property TARIH As Date = "01.01.1900"
        Public Property FIRMAADI As String = ""
        Public Property ULKE As String = ""
        Public Property ADSOYAD As String = ""
        Public Property UNVAN As String = ""
        Public Property MAIL As String = ""
        Public Property WEB As String = ""
        Public Property NOTLAR As String = ""
        Public Property TELEFON As String = ""
        Public Property ONCELIK As String = ""
        Public Property ZIYARETCITIPI As String = ""
        Public Property AKTIVITETIPI As String = ""
        Public Property KARTVIZITON As String = ""
        Public Property KARTVIZITARKA As String = ""
        Public Property KARTVIZITPATH As String = ""
        Public Property ONERIKOD As String = ""
        Public Property DIL As String = ""
        ''' <summary>
        ''' Unlike the heading lists, this starts as an empty list, so answers can be added without
        ''' creating it first.
        ''' </summary>
        Public Property TFUARHAREKET As List(Of TFUARHAR) = New List(Of TFUARHAR)
    End Class

    Public Class TFUARHAR
        Public Property ID As Integer = 0
        ''' <summary>
        ''' FISID names the owning TFUARFIS, while ANABASLIKID and ALTBASLIKID name the heading and
        ''' sub-heading that the DEGER answer belongs to.
        ''' </summary>
        Public Property FISID As Integer = 0
        Public Property ANABASLIKID As Integer = 0
        Public Property ALTBASLIKID As Integer = 0
        Public Property DEGER As String = ""
    End Class
    Public Class TFUARTAN
        Public Property ID As Integer = 0
        Public Property BASTAR As Date = "01.01.1900"
        Public Property BITTAR As Date = "01.01.1900"
        Public Property ADI As String = ""
        Public Property ORGANIZATOR As String = ""
        Public Property KONU As String = ""
        Public Property ULKE As String = ""
        Public Property IL As String = ""
        Public Property STAND As String = ""
        Public Property YER As String = ""
        Public Property ADRES As String = ""
        Public Property WEBSITE As String = ""
        Public Property VARSAYILAN As Integer = 0
    End Class
End Class
End Namespace
