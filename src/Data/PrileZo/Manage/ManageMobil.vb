Imports ElleVel.Obredex.Data.PrileZo.Models

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Writes and removes rows of TSABITLERMOBIL in the database named by MasterName, through a
    ''' command whose connection the constructor opens.
    ''' </summary>
    Public Class ManageMobil
        Private Command As SqlClient.SqlCommand
        Private Con As New Convert
        Private MasterName As String = ""
        Public Sub New(_command As SqlClient.SqlCommand, _MasterName As String)
            MasterName = _MasterName
            Command = _command
            ' An empty connection string is rejected before use; a closed connection is opened
            ' here, and any other state is left as it is.
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            ElseIf Command.Connection.State = ConnectionState.Closed Then
                Command.Connection.Open()
            End If
        End Sub
        ''' <summary>
        ''' Doubles each single quote so a text value stays inside its quoted SQL literal, e.g. a'b
        ''' becomes a''b.
        ''' </summary>
        Private Function SqlText(Value As String) As String
            Return Replace(Value, "'", "''")
        End Function
        Public Sub Create(_ParamList As List(Of ModelParametersMobil))
            Try
                ' The text is cleared first, then one INSERT per item is appended and the whole
                ' batch is sent in a single ExecuteNonQuery.
                Command.CommandText = ""
                For Each item In _ParamList
                    Command.CommandText += $" INSERT INTO {MasterName}..TSABITLERMOBIL(SABITSIRKET,SABITMODUL,SABITKONU,
                    SABITINT,SABITSTR,SABITDBL,SABITDATE,SABITYETGRUPID,SABITUYGULAMA) 
                    VALUES('{SqlText(item.SABITSIRKET)}','{item.SABITMODUL}','{item.SABITKONU}','{item.SABITINT}',
                    '{SqlText(item.SABITSTR)}','{Con.DecimalToSting(item.SABITDBL)}',
                    '{Con.DateToSting(item.SABITDATE)}','{item.SABITYETGRUPID}','{item.SABITUYGULAMA}') "
                Next
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        Public Sub Delete(Sirket As String, YetGrupId As Integer)
            Try
                ' Removes every row for the given company and group id.
                Command.CommandText = $"DELETE FROM {MasterName}..TSABITLERMOBIL 
WHERE  SABITSIRKET='{SqlText(Sirket)}' AND SABITYETGRUPID='{YetGrupId}'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
