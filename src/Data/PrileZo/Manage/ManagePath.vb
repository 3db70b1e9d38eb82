Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Enums

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Rebuilds and clears the path list in TPATH of the database named by Islemler.SirketName.
    ''' </summary>
    Public Class ManagePath
        Private Command As SqlClient.SqlCommand
        Private Con As New Convert
        Public Sub New(_command As SqlClient.SqlCommand)
            Command = _command
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            ElseIf Command.Connection.State = ConnectionState.Closed Then
                Command.Connection.Open()
            End If
        End Sub
        Public Sub Create(_PathList As List(Of ModelPath))
            Try
                ' One INSERT per path is appended to a cleared text and all run in one call;
                ' quotes in PATH are doubled inline, while module and subject are written as they
                ' are.
                Command.CommandText = ""
                For Each item In _PathList
                    Command.CommandText += $" INSERT INTO {Islemler.SirketName}..TPATH([PATH],[PATHMODUL],[PATHKONU]) 
                    VALUES('{item.PATH.Replace("'", "''")}','{item.PATHMODUL}','{item.PATHKONU}') "
                Next
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        Public Sub Delete()
            Try
                ' There is no WHERE clause, so every row of TPATH is removed, for all modules and
                ' subjects.
                Command.CommandText = $"DELETE FROM {Islemler.SirketName}..TPATH"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
