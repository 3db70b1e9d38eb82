' Purchasing helpers. GetAktiviteKayit builds SQL text that inserts or updates an activity row in
' SATAKT. Other methods supply id/name DataTables that feed lookup editors. GetFiyatCaption reads
' price captions from BASLIKTANIM and uses them to show, hide, rename and tag the ten
' SATTEKHARFIYAT price columns of a grid view. Instance methods use the user code and name
' captured by the constructor, which are either passed in or copied from Islemler. The three
' lookup classes at the end each create an ISatinAlma with the parameterless constructor and bind
' its table through the ID and NAME members.
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports System.Data
Imports ElleVel.Obredex.Enums
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Namespace Satinalma
Public Class ISatinAlma
    ''' <summary>
    ''' User code written into SATAKTKULKOD by GetAktiviteKayit, with single quotes doubled there.
    ''' </summary>
    Private KulKod As String
    ''' <summary>
    ''' User name placed at the start of the generated description for the created and approved
    ''' activity types.
    ''' </summary>
    Private KulAdi As String
    Sub New(ByVal _KulKod As String, ByVal _KulAdi As String)
        KulKod = _KulKod
        KulAdi = _KulAdi
    End Sub
    ''' <summary>
    ''' Copies the user values from Islemler at construction, so later changes there are not seen by
    ''' this instance.
    ''' </summary>
    Sub New()
        KulKod = Islemler.KulKod
        KulAdi = Islemler.KulAdi
    End Sub
    ''' <summary>
    ''' Returns SQL text only and executes nothing. A KytId of 0 yields an INSERT, and any other
    ''' value yields an UPDATE of the row whose SATAKTID equals KytId. String values are quoted by
    ''' doubling single quotes. The catalog name is placed as a database prefix, so catalog X gives
    ''' X..SATAKT.
    ''' </summary>
    Public Function GetAktiviteKayit(ByVal _catolog As String, ByVal KytId As Integer,
        ByVal SatTekId As Integer, ByVal TalepRefNo As Integer, ByVal TalepCarKod As String,
        ByVal Aciklama As String, ByVal IptalNeden As String, ByVal KytTipi As SatinAlmaTalepleri) As String
        Try
            ' For these two types the caller's Aciklama is replaced by generated text. Every other
            ' type keeps the caller's text as given.
            Select Case KytTipi
                Case Enums.SatinAlmaTalepleri.TalepOlusturuldu
                    Aciklama = KulAdi + " Tarafından Oluşturuldu ..."
                Case Enums.SatinAlmaTalepleri.TalepOnaylandi
                    Aciklama = KulAdi + " Tarafından Onaylı Talep Oluşturuldu ..."
            End Select

            If KytId = 0 Then
                ' SATAKTTIPI receives the enum's underlying number, because VB's & operator turns
                ' an enum into its numeric value. SATAKTDURUM receives the member name through
                ' ToString. The timestamp is local time in yyyyMMdd HH:mm:ss form.
                Return "INSERT INTO " & _catolog & "..SATAKT(SATAKTTAR,SATAKTTIPI,SATAKTREFNO,SATAKTKOD,SATAKTDURUM," & vbLf &
                    "SATAKTKULKOD,SATAKTACIKLAMA,SATAKTNEDEN,SATAKTTEKID) " & vbLf &
                    "VALUES('" & Now.ToString("yyyyMMdd HH:mm:ss") & "','" & KytTipi & "','" & TalepRefNo & "','" & Replace(TalepCarKod, "'", "''") & "','" & KytTipi.ToString() & "'," & vbLf &
                        "'" & Replace(KulKod, "'", "''") & "','" & Replace(Aciklama, "'", "''") & "','" & Replace(IptalNeden, "'", "''") & "','" & SatTekId & "')"
            Else
                Return "UPDATE " & _catolog & "..SATAKT" & vbLf &
                    "SET SATAKTTAR='" & Now.ToString("yyyyMMdd HH:mm:ss") & "'," & vbLf &
                    "SATAKTTIPI='" & KytTipi & "'," & vbLf &
                    "SATAKTREFNO='" & TalepRefNo & "',SATAKTKOD='" & Replace(TalepCarKod, "'", "''") & "'," & vbLf &
                    "SATAKTDURUM='" & KytTipi.ToString() & "',SATAKTKULKOD='" & Replace(KulKod, "'", "''") & "'," & vbLf &
                    "SATAKTACIKLAMA='" & Replace(Aciklama, "'", "''") & "'," & vbLf &
                    "SATAKTNEDEN='" & Replace(IptalNeden, "'", "''") & "',SATAKTTEKID='" & SatTekId & "' WHERE SATAKTID='" & KytId & "'"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Overload that uses Islemler.SirketName as the catalog and otherwise passes every argument
    ''' through unchanged.
    ''' </summary>
    Public Function GetAktiviteKayit(ByVal KytId As Integer,
        ByVal SatTekId As Integer, ByVal TalepRefNo As Integer, ByVal TalepCarKod As String,
        ByVal Aciklama As String, ByVal IptalNeden As String, ByVal KytTipi As SatinAlmaTalepleri) As String
        Try
            Return GetAktiviteKayit(Islemler.SirketName, KytId, SatTekId, TalepRefNo, TalepCarKod,
            Aciklama, IptalNeden, KytTipi)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Fixed id/name table of request statuses, built by hand rather than from the
    ''' SatinAlmaTalepleri enum. Ids 0 to 10 and 12 are present; 11 is not.
    ''' </summary>
    Shared Function SatinAlmaTalepleri() As DataTable
        Dim Sonuc As New DataTable
        Sonuc.Columns.Add("id", GetType(Integer))
        Sonuc.Columns.Add("name", GetType(String))
        Sonuc.Rows.Add(0, "Talep Oluşturuldu")
        Sonuc.Rows.Add(1, "Talep Onaylandı")
        Sonuc.Rows.Add(2, "Talep Red Edildi")
        Sonuc.Rows.Add(3, "Teklif Hazırlandı")
        Sonuc.Rows.Add(4, "Teklif Fiyatı Alındı")
        Sonuc.Rows.Add(5, "Teklif Onay Bekliyor")
        Sonuc.Rows.Add(6, "Teklif Onaylandı")
        Sonuc.Rows.Add(7, "Teklif Red Edildi")
        Sonuc.Rows.Add(8, "Sipariş Oluşturuldu")
        Sonuc.Rows.Add(9, "Teslim Alındı")
        Sonuc.Rows.Add(10, "Talep İptal Edildi")
        Sonuc.Rows.Add(12, "Talep Güncellendi")
        Return Sonuc
    End Function

    ''' <summary>
    ''' Status list built from the SatinAlmaDurum enum by EnumToDatatable on a new Convert instance.
    ''' </summary>
    Shared Function GetSatinAlmaDurum() As DataTable
        Dim Sonu As DataTable = New Convert().EnumToDatatable(GetType(SatinAlmaDurum))
        Return Sonu
    End Function

    ''' <summary>
    ''' Binds the lookup to the price-caption table. As a side effect, the call also sets the
    ''' visibility and captions of the view's price columns. When FiyTip is Nothing, both steps are
    ''' skipped and the grid is left untouched.
    ''' </summary>
    Shared Sub GetFiyatCaption(ByVal View As Object, ByVal FiyTip As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit, ByVal _command As SqlClient.SqlCommand)
        Try
            If Not FiyTip Is Nothing Then
                FiyTip.DataSource = GetFiyatCaption(View, _command)
                FiyTip.ValueMember = "id"
                FiyTip.DisplayMember = "name"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Output choices accepted by SatTeklifYazdir as its PrintType argument.
    ''' </summary>
    Public Enum SatPrintType
        Yazdir
        Goruntule
        Excel
        Word
        Pdf
    End Enum
    ''' <summary>
    ''' Opens its own connection with the connection string of _command's connection, so _command
    ''' itself is only read for that string. It reads the BASLIKTANIM rows with module 106, subject
    ''' 1 and an empty user code, ordered by item number, then maps them onto the grid columns.
    ''' </summary>
    Shared Function GetFiyatCaption(ByVal View As Object, ByVal _command As SqlClient.SqlCommand) As DataTable
        Try
            Dim Tablo As New DataTable
            Using _Baglanti As New SqlConnection
                Dim sb = New SqlConnectionStringBuilder(_command.Connection.ConnectionString)
                _Baglanti.ConnectionString = sb.ConnectionString
                If _Baglanti.State = ConnectionState.Open Then _Baglanti.Close()
                _Baglanti.Open()

                Dim sqlcom As New SqlCommand
                sqlcom.Connection = _Baglanti

                sqlcom.CommandText = "SELECT * from BASLIKTANIM WITH(NOLOCK)" & vbLf &
                                    "WHERE BASTANMODUL='" & 106 & "'" & vbLf &
                                    "AND BASTANKONU=1 AND BASTANKULKOD=''" & vbLf &
                                    "order by BASTANITEMNO"

                Dim adp As New SqlDataAdapter(sqlcom)
                adp.Fill(Tablo)
            End Using

            ' Both branches assign View as it is, so View must be a GridView holding every
            ' SATTEKHARFIYAT column; any other type fails at the implicit cast.
            Dim Grd As GridView
            If View.GetType Is GetType(GridView) Then
                Grd = View
            Else
                Grd = View
            End If

            Dim FiyDeger As String = ""
            Dim FiyDeger2 As String = ""
            Dim FiyDeger3 As String = ""
            Dim FiyDeger4 As String = ""
            Dim FiyDeger5 As String = ""
            Dim FiyDeger6 As String = ""
            Dim FiyDeger7 As String = ""
            Dim FiyDeger8 As String = ""
            Dim FiyDeger9 As String = ""
            Dim FiyDeger10 As String = ""
            Dim FiyNo1 As Integer = 0
            Dim FiyNo2 As Integer = 0
            Dim FiyNo3 As Integer = 0
            Dim FiyNo4 As Integer = 0
            Dim FiyNo5 As Integer = 0
            Dim FiyNo6 As Integer = 0
            Dim FiyNo7 As Integer = 0
            Dim FiyNo8 As Integer = 0
            Dim FiyNo9 As Integer = 0
            Dim FiyNo10 As Integer = 0
            ' Each row's BASTANITEMNO picks which of the ten slots gets its caption (BASTANSTR)
            ' and number (BASTANINT). Item numbers outside 1 to 10 are ignored, and a later row
            ' with the same item number overwrites an earlier one. An empty or non-numeric item
            ' number or BASTANINT throws on conversion to Integer.
            For I = 0 To Tablo.Rows.Count - 1
                Dim Satir As Integer = Tablo(I).Item("BASTANITEMNO").ToString
                Dim Deger As String = Tablo(I).Item("BASTANSTR").ToString
                Dim DegerInt As String = Tablo(I).Item("BASTANINT").ToString

                ' A caption starting with "Fiyat" leaves its slot empty, so that column is hidden
                ' below. For example, item 2 captioned "Fiyat 2" hides SATTEKHARFIYAT2 and adds no
                ' row with id 2.
                If Deger.StartsWith("Fiyat") Then Continue For

                Select Case Satir
                    Case 1
                        FiyDeger = Deger
                        FiyNo1 = DegerInt
                    Case 2
                        FiyDeger2 = Deger
                        FiyNo2 = DegerInt
                    Case 3
                        FiyDeger3 = Deger
                        FiyNo3 = DegerInt
                    Case 4
                        FiyDeger4 = Deger
                        FiyNo4 = DegerInt
                    Case 5
                        FiyDeger5 = Deger
                        FiyNo5 = DegerInt
                    Case 6
                        FiyDeger6 = Deger
                        FiyNo6 = DegerInt
                    Case 7
                        FiyDeger7 = Deger
                        FiyNo7 = DegerInt
                    Case 8
                        FiyDeger8 = Deger
                        FiyNo8 = DegerInt
                    Case 9
                        FiyDeger9 = Deger
                        FiyNo9 = DegerInt
                    Case 10
                        FiyDeger10 = Deger
                        FiyNo10 = DegerInt
                End Select
            Next
            ' The result always starts with a row (0, empty name), followed by one row for each
            ' shown column, whose id is the slot number. For example, captions only in items 1 and
            ' 3 give ids 0, 1 and 3.
            Dim Fiy As New DataTable
            Fiy.Columns.Add("id", GetType(Integer))
            Fiy.Columns.Add("name", GetType(String))
            Fiy.Rows.Add(0, "")
            If FiyDeger = "" Then
                ' Each block looks its column up by name. If the view has no column of that name,
                ' the property access fails and the exception is rethrown.
                Grd.Columns("SATTEKHARFIYAT").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT").Visible = True
                Grd.Columns("SATTEKHARFIYAT").Caption = FiyDeger
                ' The column's Tag keeps the BASTANINT number from the matching BASTANLITEM row;
                ' the same pattern follows for slots 2 to 10.
                Grd.Columns("SATTEKHARFIYAT").Tag = FiyNo1
                Fiy.Rows.Add(1, FiyDeger)
            End If

            If FiyDeger2 = "" Then
                Grd.Columns("SATTEKHARFIYAT2").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT2").Visible = True
                Grd.Columns("SATTEKHARFIYAT2").Caption = FiyDeger2
                Grd.Columns("SATTEKHARFIYAT2").Tag = FiyNo2
                Fiy.Rows.Add(2, FiyDeger2)
            End If

            If FiyDeger3 = "" Then
                Grd.Columns("SATTEKHARFIYAT3").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT3").Visible = True
                Grd.Columns("SATTEKHARFIYAT3").Caption = FiyDeger3
                Fiy.Rows.Add(3, FiyDeger3)
                Grd.Columns("SATTEKHARFIYAT3").Tag = FiyNo3
            End If

            If FiyDeger4 = "" Then
                Grd.Columns("SATTEKHARFIYAT4").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT4").Visible = True
                Grd.Columns("SATTEKHARFIYAT4").Caption = FiyDeger4
                Grd.Columns("SATTEKHARFIYAT4").Tag = FiyNo4
                Fiy.Rows.Add(4, FiyDeger4)
            End If

            If FiyDeger5 = "" Then
                Grd.Columns("SATTEKHARFIYAT5").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT5").Visible = True
                Grd.Columns("SATTEKHARFIYAT5").Caption = FiyDeger5
                Grd.Columns("SATTEKHARFIYAT5").Tag = FiyNo5
                Fiy.Rows.Add(5, FiyDeger5)
            End If

            If FiyDeger6 = "" Then
                Grd.Columns("SATTEKHARFIYAT6").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT6").Visible = True
                Grd.Columns("SATTEKHARFIYAT6").Caption = FiyDeger6
                Grd.Columns("SATTEKHARFIYAT6").Tag = FiyNo6
                Fiy.Rows.Add(6, FiyDeger6)
            End If

            If FiyDeger7 = "" Then
                Grd.Columns("SATTEKHARFIYAT7").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT7").Visible = True
                Grd.Columns("SATTEKHARFIYAT7").Caption = FiyDeger7
                Grd.Columns("SATTEKHARFIYAT7").Tag = FiyNo7
                Fiy.Rows.Add(7, FiyDeger7)
            End If

            If FiyDeger8 = "" Then
                Grd.Columns("SATTEKHARFIYAT8").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT8").Visible = True
                Grd.Columns("SATTEKHARFIYAT8").Caption = FiyDeger8
                Grd.Columns("SATTEKHARFIYAT8").Tag = FiyNo8
                Fiy.Rows.Add(8, FiyDeger8)
            End If

            If FiyDeger9 = "" Then
                Grd.Columns("SATTEKHARFIYAT9").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT9").Visible = True
                Grd.Columns("SATTEKHARFIYAT9").Caption = FiyDeger9
                Grd.Columns("SATTEKHARFIYAT9").Tag = FiyNo9
                Fiy.Rows.Add(9, FiyDeger9)
            End If

            If FiyDeger10 = "" Then
                Grd.Columns("SATTEKHARFIYAT10").Visible = False
            Else
                Grd.Columns("SATTEKHARFIYAT10").Visible = True
                Grd.Columns("SATTEKHARFIYAT10").Caption = FiyDeger10
                Grd.Columns("SATTEKHARFIYAT10").Tag = FiyNo10
                Fiy.Rows.Add(10, FiyDeger10)
            End If
            Return Fiy
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Closes the given connection if it is already open, then opens it again and leaves it open.
    ''' It reads the offer header, offer lines and request rows for the offer whose SATTEKFISID
    ''' equals RefNo, numbered in stock-code order.
    ''' </summary>
    Shared Sub SatTeklifYazdir(ByVal Baglanti As SqlClient.SqlConnection, ByVal RefNo As Integer, ByVal PrintType As ISatinAlma.SatPrintType, ByVal FileName As String)
        Try
            If Baglanti.State = ConnectionState.Open Then Baglanti.Close()
            Baglanti.Open()
            Dim strSQL As String = "SELECT ROW_NUMBER() over(order by TALSTKKOD) AS SIRANO," & vbLf &
                "ISNULL((SELECT STKBIRIM2 FROM STKKART WHERE STKKOD=TALSTKKOD COLLATE Turkish_CI_AS),'') AS STKBRM2," & vbLf &
                "* FROM SATTEKFIS,SATTEKHAR,SATTALEP WHERE TALID=SATTEKHARTALID AND SATTEKHARFISID=SATTEKFISID " & vbLf &
                "AND SATTEKFISID='" & RefNo & "'"

            Dim sqlcom As New SqlClient.SqlCommand
            sqlcom.Connection = Baglanti
            sqlcom.CommandText = strSQL

            Dim dataadapter As New SqlClient.SqlDataAdapter(sqlcom)
            Dim dTablo1 As New DataTable
            dataadapter.Fill(dTablo1)

            ' An offer with no matching lines raises an exception carrying a user-facing message
            ' instead of returning silently.
            If dTablo1.Rows.Count = 0 Then
                Throw New Exception("Görüntülenecek Kayıt Bulunamadı ...")
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Case-insensitive check of a file extension, dot included, against the JPEG and PNG
    ''' extensions. An extension without the leading dot returns False, and a Nothing extension
    ''' throws from ToLower.
    ''' </summary>
    Shared Function ResimFormatKontrol(ByVal Extension As String) As Boolean
        Try
            Select Case Extension.ToLower
                Case ".jpg"
                    Return True
                Case ".jpeg"
                    Return True
                Case ".jpe"
                    Return True
                Case ".jfif"
                    Return True
                Case ".png"
                    Return True
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' ID values come from the SatinalmaKodTipi enum members, while the display texts are fixed
    ''' numbered labels.
    ''' </summary>
    Function GetSatinalmaKodTipi() As DataTable
        Try
            Dim _Ret As New DataTable
            _Ret.Columns.Add("ID", GetType(Integer))
            _Ret.Columns.Add("NAME", GetType(String))
            _Ret.Rows.Add(SatinalmaKodTipi.Hammadde, "1-Hammadde")
            _Ret.Rows.Add(SatinalmaKodTipi.Hizmet, "2-Hizmet")
            _Ret.Rows.Add(SatinalmaKodTipi.SarfMalzeme, "3-Sarf Malzeme")
            Return _Ret
        Catch ex As Exception
            Throw
        End Try
    End Function
    Function GetSatinalmaTalepKalan() As DataTable
        Try

            ' Remaining-request choices built from the SatinAlmaTalepKalan enum by
            ' EnumToDatatable.
            Dim Sonu As DataTable = New Convert().EnumToDatatable(GetType(SatinAlmaTalepKalan))
            Return Sonu
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
''' <summary>
''' Stand-alone lookup editor. The ID column is hidden, so the dropdown shows only NAME while the
''' edit value is the ID.
''' </summary>
Public Class SatinAlmaKodTip
    Inherits LookUpEdit
    Sub New()
        MyBase.New()
        Properties.DataSource = New ISatinAlma().GetSatinalmaKodTipi
        Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo With {.Visible = False, .FieldName = "ID"})
        Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo With {.Visible = True, .FieldName = "NAME"})
        Properties.ValueMember = "ID"
        Properties.DisplayMember = "NAME"
    End Sub
End Class
''' <summary>
''' Same binding as SatinAlmaKodTip, but as a repository item for grid columns. Each instance builds
''' its own table.
''' </summary>
Public Class SatinAlmaKodTipGrid
    Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Sub New()
        MyBase.New()
        Me.DataSource = New ISatinAlma().GetSatinalmaKodTipi
        Me.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo With {.Visible = False, .FieldName = "ID"})
        Me.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo With {.Visible = True, .FieldName = "NAME"})
        Me.ValueMember = "ID"
        Me.DisplayMember = "NAME"
    End Sub
End Class
''' <summary>
''' Repository item bound to the SatinAlmaTalepKalan table. It uses the same hidden ID and visible
''' NAME layout as the other lookups.
''' </summary>
Public Class SatinAlmaKodTalepKalan
    Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Sub New()
        MyBase.New()
        Me.DataSource = New ISatinAlma().GetSatinalmaTalepKalan
        Me.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo With {.Visible = False, .FieldName = "ID"})
        Me.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo With {.Visible = True, .FieldName = "NAME"})
        Me.ValueMember = "ID"
        Me.DisplayMember = "NAME"
    End Sub
End Class
End Namespace
