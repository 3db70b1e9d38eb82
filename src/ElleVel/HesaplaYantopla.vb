' Links a DevExpress grid view to stock-card lookups. The constructor finds the grid columns whose
' field names start with STKKOD and STKCINS, then subscribes to cell value changes, which pass
' through view_changed to yantopla. UrunGetir reads one STKKART row by stock code over the
' class-wide connection. It writes the code and its STKCINSI value into those two columns of the
' focused row.
Imports ElleVel.Obredex
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid.Views.Grid

Namespace Global.ElleVel
Public Class HesaplaYantopla

    Dim View As GridView
    Dim Komut As New SqlCommand
    Dim baglan As New SqlConnection(Islemler.Command.Connection.ConnectionString)
    Dim Msg As New Obredex.Editors.Messages()
    Dim General As Obredex.Data.Eta.Genel
    Dim Con As New Obredex.Convert
    ''' <summary>
    ''' Starts True and is cleared only at the end of the constructor, so view_changed ignores edits
    ''' until the column names have been found.
    ''' </summary>
    Dim YanBekle As Boolean = True


    'STOK ÜZERİNDEKİ İLGİLİ ALANLAR
    Dim FStkKod As String = ""
    Dim FStkCins As String = ""
    Dim FStkBirim As String = ""
    Dim FMiktar As String = ""
    Public Sub New(_View As GridView)
        View = _View
        AddHandler View.CellValueChanged, AddressOf view_changed


        ' STKKOD is tested first. If several columns share a prefix, the last one in column order
        ' wins. If none matches, the field name stays empty.
        For Each _column As GridColumn In View.Columns
            If _column.FieldName.StartsWith("STKKOD") Then
                FStkKod = _column.FieldName
            ElseIf _column.FieldName.StartsWith("STKCINS") Then
                FStkCins = _column.FieldName
            End If
        Next
        YanBekle = False
    End Sub


    Private Sub view_changed(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs)
        Try
            ' Exceptions raised while handling the change are caught and discarded here.
            If Not YanBekle Then
                yantopla(e)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Sub yantopla(e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs)
        Try
            Dim _file As String = e.Column.FieldName.ToString()

            If _file.EndsWith("STKKOD") Then

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UrunGetir(Kod As String)
        Try
            ' Closing first makes each lookup start from a freshly opened connection. The Finally
            ' block closes it again even when the query or the grid update throws.
            If baglan.State = ConnectionState.Open Then
                baglan.Close()
            End If
            baglan.Open()
            Dim Komut As New SqlCommand
            Komut.Connection = baglan
            Komut.CommandText = "select TOP 1 * FROM STKKART WITH(NOLOCK) WHERE STKKOD=@STKKOD"
            Komut.Parameters.AddWithValue("@STKKOD", If(Kod, ""))
            Dim Sonuctext As SqlDataReader = Komut.ExecuteReader()
            ' If no row matches, the code itself is used: for Kod "A1" with no STKKART row, both
            ' cells receive "A1".
            Dim Cins As String = Kod
            If Sonuctext.Read() Then
                Cins = Sonuctext("STKCINSI").ToString()
                Sonuctext.Close()
            Else
                Sonuctext.Close()
            End If
            ' Writes go to the focused row, which is not necessarily the row that raised the
            ' change event.
            View.SetFocusedRowCellValue(FStkKod, Kod)
            View.SetFocusedRowCellValue(FStkCins, Cins)
        Catch ex As Exception

        Finally
            baglan.Close()
        End Try
    End Sub
End Class
End Namespace
