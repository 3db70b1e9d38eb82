Namespace Data.Eta
    ''' <summary>
    ''' Opens the connection of the command a caller hands in, when it is closed, so the SQL that
    ''' follows runs on an open connection.
    ''' </summary>
    Public Class Connections
        Public Sub Open(ByVal _Command As SqlClient.SqlCommand)
            Try
                If _Command.Connection.State = ConnectionState.Closed Then _Command.Connection.Open()
            Catch ex As Exception
                Throw
            End Try
        End Sub
    End Class
End Namespace
