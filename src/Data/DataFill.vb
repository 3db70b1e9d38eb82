Namespace Data
    ''' <summary>
    ''' Runs a command's SELECT and fills a table with its rows.
    ''' </summary>
    Public Class DataFill
        Public Shared Function Datatable(ByVal Command As SqlClient.SqlCommand) As DataTable
            Try
                Dim Tablo As New DataTable
                View(Command, Tablo)
                Return Tablo
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Fills the given table; rows already in it stay.
        ''' </summary>
        Public Shared Sub View(ByVal Command As SqlClient.SqlCommand, ByVal Tablo As DataTable)
            Try
                Dim Adaptor As New SqlClient.SqlDataAdapter(Command)
                Adaptor.Fill(Tablo)
            Catch ex As Exception
                Throw
            End Try
        End Sub
    End Class
End Namespace
