' Holds a PATH string and two integer keys, defaulting to empty and zero.
Namespace Data.PrileZo.Models

    Public Class ModelPath

        Public Property PATH() As String = ""
        Public Property PATHMODUL() As Integer = 0
        Public Property PATHKONU() As Integer = 0

    End Class
End Namespace
