Namespace Data.Eta.Models
''' <summary>
''' Container for the lot (parti) models of ManageParti. PARTI is filled by HelperList from the two
''' lot lists, so its members carry the output names of those SELECTs.
''' </summary>
Public Class ModelPartiGrup
    ''' <summary>
    ''' One lot with its balance. PARTIBIRIM, GIRISMIK and CIKIS are filled by the balance list
    ''' only, PARTIEBT* by the lot list only.
    ''' </summary>
    Public Class PARTI
        Public PARTIKOD As String = ""
        Public PARTIACIKLAMA As String = ""
        Public PARTIKAYKOD As String = ""
        Public PARTIKAYPROG As String = ""
        Public PARTIACIKLAMA1 As String = ""
        Public PARTIACIKLAMA2 As String = ""
        Public PARTIACIKLAMA3 As String = ""
        Public PARTIACIKLAMA4 As String = ""
        Public PARTIACIKLAMA5 As String = ""
        Public PARTIOZKOD1 As String = ""
        Public PARTIOZKOD2 As String = ""
        Public PARTIOZKOD3 As String = ""
        Public PARTIOZKOD4 As String = ""
        Public PARTIOZKOD5 As String = ""
        Public PARTIKAYCINS As String = ""
        Public PARTIEBTEN As Decimal = 0
        Public PARTIEBTBOY As Decimal = 0
        Public PARTIEBTYUK As Decimal = 0
        Public PARTIEBTHCM As Decimal = 0
        Public PARTIEBTAGR As Decimal = 0
        Public PARTIDEPKOD As String = ""
        Public PARTIBAKIYE As Decimal = 0
        Public PARTIBIRIM As String = ""
        Public GIRISMIK As Decimal = 0
        Public CIKIS As Decimal = 0
    End Class
End Class
End Namespace
