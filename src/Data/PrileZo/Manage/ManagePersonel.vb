Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.DB.SqlClientDB

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Writes and deletes TIK_PERIZIN rows in the database named by Islemler.IKName, each tied to
    ''' the PerId passed to the constructor; every statement fills or filters PERIZINPERID with that
    ''' id.
    ''' </summary>
    Public Class ManagePersonel
        Inherits ModelPersonel

        Private Command As SqlCommand
        Private PerId As Integer
        Private Msg As New Messages(Islemler.ApplicationName)
        Private Con As New Convert
        ''' <summary>
        ''' Holds the id of the last record inserted or updated; it is not reset between calls, so
        ''' it carries over from one InsertPerIzın call to the next.
        ''' </summary>
        Private PerIzinId As Integer = 0
        Private DatabaseName As String
        Private KulKod As String
        Public Sub New(_Command As SqlClient.SqlCommand, _PerId As Integer, _DatabaseName As String, _KulKod As String)
            ' Unlike the other managers, the connection is neither checked nor opened here, so it
            ' must already be open before any method runs.
            Command = _Command
            PerId = _PerId
            KulKod = _KulKod
        End Sub
        Private Function SqlText(Value As String) As String
            Return Replace(Value, "'", "''")
        End Function
        Public Function InsertPerIzın(_perIzin As List(Of PERIZIN)) As Integer
            Try
                ' Each item is checked and written in turn with its own statement, so items before
                ' one that fails are already saved when the exception propagates.
                For Each item In _perIzin
                    If PerId = 0 Then
                        Throw New Exception("Lütfen Personel Seçiniz ...")
                    ElseIf item.PERIZINBITTAR < item.PERIZINBASTAR Then
                        Throw New Exception("İzin Başlangıç Tarihi İzin Bitiş Tarihinden Büyük Girdiniz...")
                    End If
                    ' A PERIZINID of zero marks a new record to insert; any other value updates
                    ' the existing row through PerIzinUpdate.
                    If item.PERIZINID = 0 Then
                        ' Start and end are written with the yyyyMMdd HH:mm pattern, dropping
                        ' seconds, and decimal commas in the totals are swapped for dots, e.g. 1,5
                        ' becomes 1.5.
                        Command.CommandText = $"INSERT INTO {Islemler.IKName}..TIK_PERIZIN(PERIZINPERID,PERIZINTAR,PERIZINTUR,PERIZINTURTIPI,
                        PERIZINBASTAR,PERIZINBITTAR,PERIZINTOPSUREGUN,
                        PERIZINTOPSURESAAT,PERIZINTEL1,PERIZINTEL2,PERIZINPERGOREV,PERIZINPERDEP,
                        PERIZINAMIR,PERIZINADRES,PERIZINSEBEP,PERIZINACIKLAMA) 
                        VALUES('{PerId}','{Con.DateToSting(item.PERIZINTAR)}','{item.PERIZINTUR}','{item.PERIZINTURTIPI}',
                        '{item.PERIZINBASTAR.ToString("yyyyMMdd HH:mm")}','{item.PERIZINBITTAR.ToString("yyyyMMdd HH:mm")}','{Replace(item.PERIZINTOPSUREGUN.ToString, ",", ".")}',
                        '{Replace(item.PERIZINTOPSURESAAT.ToString, ",", ".")}','{SqlText(item.PERIZINTEL1)}','{SqlText(item.PERIZINTEL2)}','{SqlText(item.PERIZINPERGOREV)}','{SqlText(item.PERIZINPERDEP)}',
                        '{SqlText(item.PERIZINAMIR)}','{SqlText(item.PERIZINADRES)}','{SqlText(item.PERIZINSEBEP)}','{SqlText(item.PERIZINACIKLAMA)}') 
                        SELECT SCOPE_IDENTITY()"
                        ' SCOPE_IDENTITY at the end of the batch returns the new row's identity,
                        ' which is converted to Integer.
                        PerIzinId = Command.ExecuteScalar
                    Else
                        PerIzinId = PerIzinUpdate(item)
                    End If
                Next
                ' Returns the id of the last item only; for an empty list it returns whatever
                ' PerIzinId held before the call.
                Return PerIzinId
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function PerIzinUpdate(_perIzin As PERIZIN) As Integer
            Try
                ' The WHERE clause matches both PERIZINID and PerId, so a record belonging to
                ' another personnel id is left untouched.
                Command.CommandText = $"UPDATE {Islemler.IKName}..TIK_PERIZIN SET 
                            PERIZINPERID='{PerId}',
                            PERIZINTAR='{Con.DateToSting(_perIzin.PERIZINTAR)}',
                            PERIZINTUR='{_perIzin.PERIZINTUR}',
                            PERIZINTURTIPI='{_perIzin.PERIZINTURTIPI}',
                            PERIZINBASTAR='{_perIzin.PERIZINBASTAR.ToString("yyyyMMdd HH:mm")}',
                            PERIZINBITTAR='{_perIzin.PERIZINBITTAR.ToString("yyyyMMdd HH:mm")}',
                            PERIZINTOPSUREGUN='{Replace(_perIzin.PERIZINTOPSUREGUN.ToString, ",", ".")}',
                            PERIZINTOPSURESAAT='{Replace(_perIzin.PERIZINTOPSURESAAT.ToString, ",", ".")}',
                            PERIZINTEL1='{SqlText(_perIzin.PERIZINTEL1)}',
                            PERIZINTEL2='{SqlText(_perIzin.PERIZINTEL2)}',
                            PERIZINPERGOREV='{SqlText(_perIzin.PERIZINPERGOREV)}',
                            PERIZINPERDEP='{SqlText(_perIzin.PERIZINPERDEP)}',
                            PERIZINAMIR='{SqlText(_perIzin.PERIZINAMIR)}',
                            PERIZINADRES='{SqlText(_perIzin.PERIZINADRES)}',
                            PERIZINSEBEP='{SqlText(_perIzin.PERIZINSEBEP)}',
                            PERIZINACIKLAMA='{SqlText(_perIzin.PERIZINACIKLAMA)}' WHERE
                            PERIZINID = '{_perIzin.PERIZINID}' AND PERIZINPERID='{PerId}'"
                Command.ExecuteNonQuery()
                ' Returns the passed id whether or not any row matched.
                Return _perIzin.PERIZINID
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Sub PerIzinDelete(_perIzinId As Integer)
            Try
                ' A zero id turns the condition into PERIZINID = PERIZINID, which matches every
                ' row of this PerId whose PERIZINID is not null, so all of them are deleted; any
                ' other id deletes just that row.
                Command.CommandText = $"DELETE FROM {Islemler.IKName}..TIK_PERIZIN WHERE PERIZINID = {If(_perIzinId = 0, "PERIZINID", _perIzinId)} AND PERIZINPERID='{PerId}'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
