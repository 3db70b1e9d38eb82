' Plain data holders: ModelPersonel only groups two nested classes, Personel and PERIZIN, each
' made solely of auto-implemented properties with initial values. A new instance starts with "" in
' every String, 0 in numbers, False in Booleans and a 1 January 1900 placeholder in each
' non-nullable Date. There are no methods, shared state or required call order; callers set and
' read the properties directly.
Namespace Data.PrileZo.Models
''' <summary>
''' The outer class declares no members of its own, so the nested types are reached as
''' ModelPersonel.Personel and ModelPersonel.PERIZIN.
''' </summary>
Public Class ModelPersonel
    Public Class Personel
        Public Property PERID As Integer = 0
        Public Property PERADI As String = ""
        Public Property PERSOYAD As String = ""
        Public Property PERTCNO As String = ""
        Public Property PERKIMLIKSERINO As String = ""
        Public Property PERANNEADI As String = ""
        Public Property PERBABAADI As String = ""
        ''' <summary>
        ''' Assigning a String literal to a Date relies on implicit conversion (Option Strict Off),
        ''' done each time an instance is created and parsed with the current culture; day and month
        ''' are both 01, so their order does not change the result. The same holds for every Date
        ''' default below.
        ''' </summary>
        Public Property PERDOGTAR As Date = "01.01.1900"
        Public Property PERDOGYER As String = ""
        Public Property PERMEDENIHAL As String = ""
        Public Property PERKANGRUBU As String = ""
        Public Property PERCINSIYET As String = ""
        Public Property PERRAHATSIZLIK As Boolean = False
        Public Property PERTCVATANDASI As Boolean = False
        Public Property PERBANKADI As String = ""
        Public Property PERBANKSUBESI As String = ""
        Public Property PERBANKHESAPNO As String = ""
        Public Property PERBANKIBANNO As String = ""
        Public Property PERBANKSUBEKOD As String = ""
        Public Property PERBANKSIGORTALILIKTURU As String = ""

        Public Property PERTELNO As String = ""
        Public Property PEREPOSTA As String = ""
        Public Property PERADRES As String = ""
        Public Property PERYASADIGIIL As String = ""
        Public Property PERYASADIGIILCE As String = ""
        Public Property PERSERVISGUZERGAH As Integer = 0

        Public Property PERASKERLIKDURUM As String = ""
        Public Property PEROGRENIMDURUMU As String = ""
        Public Property PERISEGIRTAR As Date = "01.01.1900"
        Public Property PERCALISTIGISUBE As Integer = 0

        Public Property PERGOREV As Integer = 0
        Public Property PERFIRMA As Integer = 0
        Public Property PERDEPARTMAN As Integer = 0
        Public Property PERGOREV2 As String = ""
        ''' <summary>
        ''' This Nullable starts empty, so HasValue is False until it is set, and reading .Value on
        ''' a new instance throws.
        ''' </summary>
        Public Property PERISTENCIKTAR As Nullable(Of Date) = Nothing
        Public Property PERISTENCIKISNEDENI As Integer = 0
        Public Property PERDIGERMAAS As Decimal = 0
        Public Property PEREMEKLI As Boolean = False
        Public Property PEROZURLULUK As Boolean = False
        Public Property PEROZURLULUKDER As String = ""
        Public Property PERISTIHTAMDURUMU As String = ""
        Public Property PERNETMAAS As Decimal = 0


        Public Property PEREHLIYETNO As String = ""
        Public Property PEREHLIYETSINIF As String = ""
        ''' <summary>
        ''' Unlike PERISTENCIKTAR, this Nullable is given a value at construction, so HasValue is
        ''' already True on a new instance and cannot signal that the date was never set.
        ''' </summary>
        Public Property PEREHLIYETVERILISTAR As Nullable(Of Date) = New Nullable(Of Date)("01.01.1900")


        Public Property PEROZELKOD1 As String = ""
        Public Property PEROZELKOD2 As String = ""
        Public Property PEROZELKOD3 As String = ""
        Public Property PEROZELKOD4 As String = ""
        Public Property PEROZELKOD5 As String = ""

        Public Property PERSERVISGUZERGAH2 As Integer = 0
        Public Property PERSABIKALI As Boolean = False
        Public Property PERILKISEGIRTAR As Date = "01.01.1900"

        Public Property PERANNEKIZSOYAD As String = ""
        Public Property PERAYRILISACIKLAMA As String = ""
        Public Property PERPKNO As String = ""
    End Class
    ''' <summary>
    ''' PERIZIN follows the same defaulting pattern as Personel.
    ''' </summary>
    Public Class PERIZIN
        Public Property PERIZINID As Integer = 0
        Public Property PERIZINPERID As Integer = 0
        Public Property PERIZINTAR As Date = "01.01.1900"
        Public Property PERIZINTUR As Integer = 0

        Public Property PERIZINTURTIPI As Boolean = False
        Public Property PERIZINBASTAR As Date = "01.01.1900"
        Public Property PERIZINBITTAR As Date = "01.01.1900"
        ''' <summary>
        ''' Both totals are Decimal, so fractional days or hours fit. Nothing here derives them from
        ''' the start and end dates or keeps them consistent with those dates.
        ''' </summary>
        Public Property PERIZINTOPSUREGUN As Decimal = 0
        Public Property PERIZINTOPSURESAAT As Decimal = 0
        Public Property PERIZINTEL1 As String = ""
        Public Property PERIZINTEL2 As String = ""
        Public Property PERIZINPERGOREV As String = ""
        Public Property PERIZINPERDEP As String = ""
        Public Property PERIZINAMIR As String = ""
        Public Property PERIZINADRES As String = ""
        Public Property PERIZINSEBEP As String = ""
        Public Property PERIZINACIKLAMA As String = ""

    End Class

End Class
End Namespace
