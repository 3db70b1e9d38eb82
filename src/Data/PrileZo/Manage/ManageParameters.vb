Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Enums

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Inserts and deletes TSABITLER rows in the database named by Islemler.SirketName.
    ''' </summary>
    Public Class ManageParameters
        Private Command As SqlClient.SqlCommand
        Private Con As New Convert
        Public Sub New(_command As SqlClient.SqlCommand)
            Command = _command
            ' An empty connection string throws; a closed connection is opened, and other states
            ' are left unchanged.
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            ElseIf Command.Connection.State = ConnectionState.Closed Then
                Command.Connection.Open()
            End If
        End Sub
        ''' <summary>
        ''' Doubles single quotes so text values stay inside their SQL literals; numeric and enum
        ''' values are written without it.
        ''' </summary>
        Private Function SqlText(Value As String) As String
            Return Replace(Value, "'", "''")
        End Function
        Public Sub Create(_ParamList As List(Of ModelParameters))
            Try
                ' The command text is not cleared, so each INSERT is appended to whatever text the
                ' command already holds, and that text runs first in the same batch.
                For Each item In _ParamList
                    Command.CommandText += $"INSERT INTO {Islemler.SirketName}..TSABITLER(SABITMODUL,SABITKONU,
                    SABITINT,SABITSTR,SABITDBL,SABITDATE,SABITKULKOD) 
                    VALUES('{item.SABITMODUL}','{item.SABITKONU}','{item.SABITINT}',
                    '{SqlText(item.SABITSTR)}','{Con.DecimalToSting(item.SABITDBL)}',
                    '{Con.DateToSting(item.SABITDATE)}','{SqlText(item.SABITKULKOD)}')"
                Next
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        Public Sub Delete(_Mdl As Moduller, Konu As Integer, KulKod As String)
            Try
                ' CInt writes the enum's numeric value; the delete is limited to one module,
                ' subject and user code.
                Command.CommandText = $"DELETE FROM {Islemler.SirketName}..TSABITLER 
WHERE SABITMODUL='{CInt(_Mdl)}' AND SABITKONU='{Konu}'  AND SABITKULKOD='{SqlText(KulKod)}'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Builds the same statement as Delete but returns it without running it, leaving execution
        ''' to the caller.
        ''' </summary>
        Public Function DeleteStr(_Mdl As Moduller, Konu As Integer, KulKod As String) As String
            Try
                Return $"DELETE FROM {Islemler.SirketName}..TSABITLER WHERE SABITMODUL='{CInt(_Mdl)}' AND SABITKONU='{Konu}'  AND SABITKULKOD='{SqlText(KulKod)}'"
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Sub DeleteUser(_Mdl As Moduller, KulKod As String)
            Try
                ' Removes every subject of one module for the user code.
                Command.CommandText = $"DELETE FROM {Islemler.SirketName}..TSABITLER 
WHERE SABITMODUL='{CInt(_Mdl)}' AND SABITKULKOD='{SqlText(KulKod)}'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        Public Sub DeleteUser(KulKod As String)
            Try
                ' Removes the user's rows across all modules.
                Command.CommandText = $"DELETE FROM {Islemler.SirketName}..TSABITLER 
WHERE SABITKULKOD='{SqlText(KulKod)}'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
