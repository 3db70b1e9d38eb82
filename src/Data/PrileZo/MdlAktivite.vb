' Plain data shapes for activity records: Aktivite holds one activity's fields plus a list of
' Ilgili entries, and AktiviteTip describes an activity type with an image. The classes have no
' behavior. Each property starts at a default (0, empty string, False, GenelModul or 1 January
' 1900) except the list and byte array, which start as Nothing.
Namespace Data.PrileZo
Public Class MdlAktivite
    Public Class Aktivite
        Public Property TEKAKTREFNO As Integer = 0
        Public Property TEKAKTKOD As String = ""
        Public Property TEKAKTSIRANO As Integer = 0

        Public Property TEKAKTMODUL As Enums.Moduller = Enums.Moduller.GenelModul
        Public Property TEKAKTTAMAM As Boolean = False
        ''' <summary>
        ''' The string is converted to Date each time an instance is created; day and month are both
        ''' 1, so either reading order gives 1 January 1900.
        ''' </summary>
        Public Property TEKAKTTAR As Date = "01.01.1900"
        Public Property TEKAKTNOT As String = ""
        Public Property TEKAKTHATIRLAT As Boolean = False
        Public Property TEKAKTHATTAR As Date = "01.01.1900"
        Public Property TEKAKTHATNOT As String = ""
        Public Property TEKAKTEKLEYEN As String = ""
        Public Property TEKAKTGUNCELLEYEN As String = ""
        Public Property TEKAKTEKLEMETAR As Date = "01.01.1900"
        Public Property TEKAKTGUNCELLEMETAR As Date = "01.01.1900"
        Public Property TEKAKTDURUMU As String = ""
        Public Property TEKAKTNEDEN As Integer = 0
        Public Property TEKAKTOKMESAJ As String = ""
        Public Property TEKAKTENLEM As String = ""
        Public Property TEKAKTBOYLAM As String = ""
        ''' <summary>
        ''' Starts as Nothing, so assign a list before adding Ilgili entries.
        ''' </summary>
        Public Property LISTILGILI As List(Of Ilgili)
    End Class

    Public Class Ilgili
        Public Property TEKAKTILGSATKOD As String = ""
        Public Property TEKAKTILGREFNO As Integer = 0
        Public Property TEKAKTILGSIRANO As Integer = 0

        Public Property TEKAKTILGTAMAM As Boolean = False
        Public Property TEKAKTILGKOD As String = ""
        Public Property TEKAKTILGMODUL As Enums.Moduller = Enums.Moduller.GenelModul
    End Class

    Public Class AktiviteTip
        Public Property ID As Integer = 0
        Public Property ACIKLAMA As String = ""
        ''' <summary>
        ''' A plain Integer here, unlike the Enums.Moduller properties of the other two classes.
        ''' </summary>
        Public Property MODUL As Integer = 0
        Public Property RESIM As Byte()
        Public Property AKTIF As Integer = 0
    End Class

End Class
End Namespace
