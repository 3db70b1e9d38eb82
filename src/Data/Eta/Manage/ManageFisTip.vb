Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Enums

Namespace Data.Eta.Manage
Public Class ManageFisTip

    Private Command As SqlCommand
    Private MasterName As String
    Private SirketName As String
    Private _ParamFisTip As New MdlFisTip.Parametreler

    ''' <summary>
    ''' Reads the settings of voucher type fisTipi for one module as soon as it is built: the
    ''' company row (XXXFISTIP, XXXFTNO = fisTipi) and the master row it points to (XXXGENFISTIP,
    ''' XXXGENFTNO = the company row's XXXFTNO). A missing row leaves its object at its defaults.
    ''' The command's text and parameters are overwritten, and its transaction is used. Without a
    ''' company name, Islemler.SirketName is read; a given one is used here only.
    ''' </summary>
    Public Sub New(_Command As SqlCommand, _FisTipi As Integer, _Modul As Moduller, _MasterName As String, Optional _SirketName As String = Nothing)
        Try
            Command = _Command
            If Command.Connection.ConnectionString = "" Then Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            If Command.Connection.State <> ConnectionState.Open Then Command.Connection.Open()
            MasterName = _MasterName
            SirketName = If(String.IsNullOrEmpty(_SirketName), Islemler.SirketName, _SirketName)

            With _ParamFisTip
                Select Case _Modul
                    Case Moduller.Banka
                        TipOku("BANFISTIP", "BANFTNO", "BANGENFISTIP", "BANGENFTNO", _FisTipi, .Banka, .BankaGenel)
                    Case Moduller.Fatura
                        TipOku("FATFISTIP", "FATFTNO", "FATGENFISTIP", "FATGENFTNO", _FisTipi, .Fatura, .FaturaGenel)
                    Case Moduller.Muhasebe
                        TipOku("MUHFISTIP", "MUHFTNO", "MUHGENFISTIP", "MUHGENFTNO", _FisTipi, .Muhasebe, .MuhasebeGenel)
                    Case Moduller.Kasa
                        TipOku("KASFISTIP", "KASFTNO", "KASGENFISTIP", "KASGENFTNO", _FisTipi, .Kasa, .KasaGenel)
                        ' ManageKasa takes the ledger type of a cash voucher from this same object,
                        ' so the type KASFTMUHFTNO points to is read as well.
                        If .Kasa.KASFTMUHFTNO <> 0 Then
                            TipOku("MUHFISTIP", "MUHFTNO", "MUHGENFISTIP", "MUHGENFTNO", .Kasa.KASFTMUHFTNO, .Muhasebe, .MuhasebeGenel)
                        End If
                    Case Moduller.Siparis
                        TipOku("SIPFISTIP", "SIPFTNO", "SIPGENFISTIP", "SIPGENFTNO", _FisTipi, .Siparis, .SiparisGenel)
                    Case Moduller.Stok
                        TipOku("STKFISTIP", "STKFTNO", "STKGENFISTIP", "STKGENFTNO", _FisTipi, .Stok, .StokGenel)
                    Case Moduller.Irsaliye
                        TipOku("IRSFISTIP", "IRSFTNO", "IRSGENFISTIP", "IRSGENFTNO", _FisTipi, .Irsaliye, .IrsaliyeGenel)
                    Case Moduller.Uretim
                        TipOku("TURTFISTIP", "URTFTNO", "TURTGENFISTIP", "URTGENFTNO", _FisTipi, .Uretim, .UretimGenel)
                    Case Moduller.Cari
                        TipOku("CARFISTIP", "CARFTNO", "CARGENFISTIP", "CARGENFTNO", _FisTipi, .Cari, .CariGenel)
                    Case Else
                        Throw New Exception(_Modul.ToString & " Modülü İçin Fiş Tipi Okunamaz ...")
                End Select
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The settings read by the constructor; modules that were not read keep empty objects.
    ''' </summary>
    Public ReadOnly Property ParamFisTip As MdlFisTip.Parametreler
        Get
            Return _ParamFisTip
        End Get
    End Property

    ''' <summary>
    ''' Fills Fis from the company row with this number and Genel from the master row whose
    ''' general number equals the company row's number; without a company row, Genel is looked up
    ''' with 0.
    ''' </summary>
    Private Sub TipOku(Of TFis As New, TGenel As New)(Tablo As String, NoKolon As String, GenelTablo As String, GenelNoKolon As String, No As Integer, ByRef Fis As TFis, ByRef Genel As TGenel)
        Try
            Dim Dt As DataTable = SatirGetir("SELECT TOP 1 * FROM " & SirketName & ".." & Tablo & " WITH(NOLOCK) WHERE " & NoKolon & "=@NO", No)
            Fis = HelperList.DataTableToClass(Of TFis)(Dt)
            Dim GenelNo As Integer = 0
            If Dt.Rows.Count > 0 AndAlso Not IsDBNull(Dt.Rows(0)(NoKolon)) Then GenelNo = CInt(Dt.Rows(0)(NoKolon))
            Genel = HelperList.DataTableToClass(Of TGenel)(SatirGetir("SELECT TOP 1 * FROM " & MasterName & ".." & GenelTablo & " WITH(NOLOCK) WHERE " & GenelNoKolon & "=@NO", GenelNo))
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Function SatirGetir(Sorgu As String, No As Integer) As DataTable
        Try
            Dim Dt As New DataTable
            Command.CommandText = Sorgu
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@NO", No)
            Dim Da As New SqlDataAdapter(Command)
            Da.Fill(Dt)
            Command.Parameters.Clear()
            Return Dt
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
