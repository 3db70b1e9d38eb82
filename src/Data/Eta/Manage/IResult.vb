' Carries three integer properties and one string property as plain data, with no logic or checks.
Namespace Data.Eta.Manage
    Public Class IResult
        Public Property RefNo() As Integer
        Public Property KarRefNo() As Integer
        Public Property MuhRefNo() As Integer
        ''' <summary>
        ''' The integer properties start at 0, but this one starts as Nothing until a caller sets
        ''' it.
        ''' </summary>
        Public Property EvrakNo() As String
    End Class
End Namespace
