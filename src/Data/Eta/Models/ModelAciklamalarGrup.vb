' Declares a nested data class with no behaviour, whose properties hold integer codes and text.
Namespace Data.Eta.Models
Public Class ModelAciklamalarGrup
    Public Class ACIKLAMALAR
        Public Property ACIKMODUL As Integer = 0
        Public Property ACIKKONU As Integer = 0
        Public Property ACIKTIP As Integer = 0
        ''' <summary>
        ''' The string properties start as empty strings, so a new instance never returns Nothing
        ''' for them.
        ''' </summary>
        Public Property ACIKKOD As String = ""
        Public Property ACIKREFNO As Integer = 0
        Public Property ACIKITEMNO As Integer = 0
        Public Property ACIKDETAY As String = ""
    End Class
End Class
End Namespace
