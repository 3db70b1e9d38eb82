' Loads the restriction rows for one group code from the TKISIT table into a DataTable when the
' object is built, then answers lookups by module and topic. A lookup filters the shared DataView
' and returns the first matching row's TSORGU text prefixed with "AND ", or an empty string when
' nothing matches. Loading happens in both constructors, so lookups always run against
' already-filled data.
Imports System.Data.SqlClient

Namespace Kisit
    Public Class Controls
        ReadOnly Msg As New Editors.Messages(Islemler.ApplicationName)
        Public DtKisit As New DataTable
        Public DwKisit As New DataView

        Public Sub New(KisitGrupId As String, Command As SqlCommand)
            NewMethod(KisitGrupId, Command)
        End Sub

        ''' <summary>
        ''' Sets the shared Islemler.MasterName before loading, so the query reads from that
        ''' database; the value stays set for any later user of Islemler.
        ''' </summary>
        Public Sub New(KisitGrupId As String, Command As SqlCommand, _MasterName As String)
            Islemler.MasterName = _MasterName
            NewMethod(KisitGrupId, Command)
        End Sub

        Public Sub NewMethod(KisitGrupId As String, Command As SqlCommand)
            ' A separate connection is built from the caller's connection string, leaving the
            ' caller's command and connection untouched; Finally disposes it whether loading
            ' succeeds or fails.
            Dim Con As New SqlConnection(Command.Connection.ConnectionString)
            Try

                If Con.State = ConnectionState.Open Then Con.Close()

                Con.Open()
                Dim Cmd As New SqlCommand
                Cmd.Connection = Con

                Cmd.CommandText = "SELECT * FROM " & Islemler.MasterName & "..TKISIT WITH(NOLOCK) WHERE TGRUPKODU=@GrupKodu"
                ' A Nothing group code is sent as an empty string.
                Cmd.Parameters.AddWithValue("@GrupKodu", If(KisitGrupId, ""))
                Dim Da As New SqlDataAdapter(Cmd)
                Da.Fill(DtKisit)
                ' DwKisit is replaced by the table's default view, whose RowFilter each lookup
                ' overwrites.
                DwKisit = DtKisit.DefaultView
            Catch ex As Exception
                Msg.Hata(ex)
                Throw
            Finally
                Con.Dispose()
            End Try
        End Sub

        Public Function ModulKontrol(KisitModul As Enums.Moduller, KisitKonu As Integer) As String
            Try
                Dim FltString As String = ""
                Dim flag As Boolean = False
                Dim k As Integer = KisitModul
                If Not flag Then FltString = KisitKontrol(k, KisitKonu)
                Return FltString
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Private Function KisitKontrol(Modul As Integer, Konu As Integer) As String
            Try
                Dim FltString As String = ""
                ' Example: module 3 and topic 2 give the filter TMODUL='3' AND TKONU='2', which
                ' stays on the view after returning.
                DwKisit.RowFilter = "TMODUL='" & Modul & "' AND TKONU='" & Konu & "'"
                If DwKisit.Count = 0 Then
                    FltString = ""
                Else
                    ' Only the first matching row counts; a TSORGU of X=1 yields "AND X=1".
                    FltString = "AND " & DwKisit(0)("TSORGU")
                End If
                Return FltString
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
