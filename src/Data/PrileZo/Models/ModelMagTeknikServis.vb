' Plain data classes with settable properties and defaults for a TMAGTEKSERFIS record and its
' TMAGTEKSERHAR items, nested inside an outer class that only groups them. The record holds its
' items in TEKNIKSERVISHAREKET, and no method here fills or links the two, so the code that uses
' them does that.
Imports DevExpress.XtraPivotGrid.ViewInfo
Imports DevExpress.Utils.Frames
Imports DevExpress.CodeParser
Imports DevExpress.XtraPrinting.Drawing

Namespace Data.PrileZo.Models

    Public Class ModelMagTeknikServis
        Public Class TMAGTEKSERFIS

            Public Property ID() As Integer = 0
            ''' <summary>
            ''' VB's implicit conversion turns the string default into a DateTime each time an
            ''' instance is created; EKLEMETAR and GUNCELLEMETAR use the same default.
            ''' </summary>
            Public Property TARIH() As DateTime = "01.01.1900"
            Public Property CARIKODU() As String = ""
            Public Property CARIUNVAN() As String = ""
            Public Property YETKILI() As String = ""
            Public Property ACIKLAMA1() As String = ""
            Public Property ACIKLAMA2() As String = ""
            Public Property ACIKLAMA3() As String = ""
            Public Property ENLEM() As String = ""
            Public Property BOYLAM() As String = ""
            Public Property EKLEYEN() As String = ""
            Public Property EKLEMETAR() As DateTime = "01.01.1900"
            Public Property GUNCELLEYEN() As String = ""
            Public Property GUNCELLEMETAR() As DateTime = "01.01.1900"

            ''' <summary>
            ''' Unlike the other properties, this list has no initializer, so it is Nothing until a
            ''' caller assigns one.
            ''' </summary>
            Public Property TEKNIKSERVISHAREKET As List(Of TMAGTEKSERHAR)


        End Class


        Public Class TMAGTEKSERHAR

            Public Property ID() As Integer = 0
            Public Property FISID() As Integer = 0
            Public Property MAKINEKODU() As String = ""
            Public Property MAKINEADI() As String = ""
            Public Property KULLANILANURUN() As String = ""
            ''' <summary>
            ''' Every numeric property in this class defaults to 0, so an unset value cannot be told
            ''' apart from a recorded zero.
            ''' </summary>
            Public Property REFRAKTOMETREDEGERBAS() As Decimal = 0
            Public Property REFRAKTOMETREDEGERBIT() As Decimal = 0
            Public Property IDEALKONSANTRASYONBAS() As Decimal = 0
            Public Property IDEALKONSANTRASYONBIT() As Decimal = 0
            Public Property IDEALPHBAS() As Decimal = 0
            Public Property IDEALPHBIT() As Decimal = 0
            Public Property ILETKENLIKDEGERIMAX() As Decimal = 0

            Public Property REFRAKTOMETREDEGERI() As Decimal = 0
            Public Property IDEALKONSANTRASYONDEGERI() As Decimal = 0
            Public Property PHDEGERI() As Decimal = 0
            Public Property ILETKENLIKDEGERI() As Decimal = 0
            Public Property KAPALIMAKINE() As Integer = 0
            Public Property TEMIZLIK() As Integer = 0
            Public Property ACIKLAMA1() As String = ""
            Public Property ACIKLAMA2() As String = ""
            Public Property ACIKLAMA3() As String = ""


        End Class

    End Class

End Namespace
