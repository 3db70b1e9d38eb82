' Saves quality work orders into company-database tables, together with their lines, operation
' steps and photos, and mirrors each work order as a sales order. The constructors take one
' SqlCommand, open its connection and keep it. Every statement in SetIsEmri reuses that command
' and clears its parameters after each run. SetIsEmri handles the work orders one at a time: it
' assigns or reuses an ID, replaces the stored header, lines and operations, and re-uploads the
' line photos. It then builds a sales order from the same data through ManageSiparis and writes
' that order's RefNo back onto the header. Every table name is prefixed with Islemler.SirketName,
' so that value must be set before SetIsEmri runs.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Manage

Namespace Data.PrileZo.Manage
  Public Class ManageKaliteIsil : Inherits Models.ModelKaliteIsilGrup

    ''' <summary>
    ''' The one command that runs every SQL statement in this class, so parameters left on it from
    ''' one statement would collide with the next one's.
    ''' </summary>
    Private Command As SqlCommand
    Private MasterName As String
    Private KulKod As String
    Private Msg As New Editors.Messages
    Private Con As New Convert
    Private General As ElleVel.Obredex.Data.Eta.Genel

    ''' <summary>
    ''' Leaves Islemler.SirketName as it already is. Use the four-argument overload when the
    ''' database prefix still has to be set.
    ''' </summary>
    Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String)
      Hazirla(_Command, _MasterName, _KulKod)
    End Sub
    ''' <summary>
    ''' Also sets Islemler.SirketName, the database name written as "Name..Table" in every statement
    ''' that SetIsEmri builds.
    ''' </summary>
    Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String, ByVal _SirketName As String)
      Hazirla(_Command, _MasterName, _KulKod)
      Islemler.SirketName = _SirketName
    End Sub

    ''' <summary>
    ''' Both constructors run this. It rejects a command whose connection has an empty connection
    ''' string before any Open is tried, and opens the connection only when it is not already open,
    ''' so a connection the caller opened is reused as is.
    ''' </summary>
    Private Sub Hazirla(_Command As SqlCommand, _MasterName As String, _KulKod As String)
      Command = _Command
      If Command.Connection.ConnectionString = "" Then
        Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
      End If
      If Command.Connection.State <> ConnectionState.Open Then
        Command.Connection.Open()
      ElseIf Command.Connection.State = ConnectionState.Open Then

      End If
      MasterName = _MasterName
      KulKod = _KulKod
      General = New Eta.Genel(Command)
    End Sub

    ''' <summary>
    ''' A Nothing value is sent as an empty string, because AddWithValue is never given Nothing.
    ''' </summary>
    Private Sub AddParameter(ByVal Name As String, ByVal Value As Object)
      If Value Is Nothing Then Value = ""
      Command.Parameters.AddWithValue(Name, Value)
    End Sub

    ''' <summary>
    ''' Result of SetIsEmri; RefNo holds the saved work order's URTISID.
    ''' </summary>
    Public Class IResultKaliteIsil
      Public Property RefNo As Integer = 0
      Public Property EvrakNo As String = ""
    End Class

    ''' <summary>
    ''' Saves each work order in the list and returns the result of the first one only. The records
    ''' are changed in place: URTISID, URTISNO and each line's URTISHARSIPHARTAKIPNO are filled in
    ''' when they are empty or zero, so the caller's objects hold the assigned values afterwards.
    ''' </summary>
    Public Function SetIsEmri(IsEmri As List(Of TKALISFISISIL)) As IResultKaliteIsil
      Dim Sonuc As List(Of IResultKaliteIsil)
      Dim SiparisList As List(Of Eta.Models.ModelSiparisGrup.SIPFIS)
      Dim Mizan As Eta.Mizan
      Dim SiparisHareket As List(Of Eta.Models.ModelSiparisGrup.SIPHAR)
      Dim SiparisManage As Eta.Manage.ManageSiparis
      Dim IsEmriRefNo As Integer
      Dim SiparisRefNo As Integer
      Dim SiparisManageResult As List(Of Eta.Manage.ManageSiparis.Result)
      Dim takipManage As Eta.Manage.ManageSiparis

      Try
        Sonuc = New List(Of IResultKaliteIsil)
        '____Sipariş Oluşturuluyor
        If IsEmri.Count > 0 Then

          Mizan = New Eta.Mizan(Command)


          ' This one ManageSiparis serves all work orders in the list, both for creating the sales
          ' orders and for the tracking numbers.
          SiparisManage = New Eta.Manage.ManageSiparis(Command, MasterName, KulKod, Islemler.SirketName)

          IsEmriRefNo = 0
          SiparisRefNo = 0

          takipManage = New Eta.Manage.ManageSiparis(Command, MasterName, KulKod, Islemler.SirketName)


          For Each _IsEmri As TKALISFISISIL In IsEmri
            ' These two lists are made new for each work order, so each sales order gets only that
            ' work order's lines.
            SiparisList = New List(Of Eta.Models.ModelSiparisGrup.SIPFIS)
            SiparisHareket = New List(Of Eta.Models.ModelSiparisGrup.SIPHAR)

            ' The fis-type settings are loaded per work order from its URTISFISTIPI, because each
            ' record may carry a different type. They supply the order flags and the numbering
            ' source used below.
            Dim Manage As New Eta.Manage.ManageFisTip(Command, _IsEmri.URTISFISTIPI, Enums.Moduller.Siparis, MasterName, Islemler.SirketName)
            Dim siparisGenel As Eta.Models.MdlFisTip.SiparisGenel = Manage.ParamFisTip.SiparisGenel
            Dim Siparis As Eta.Models.MdlFisTip.Siparis = Manage.ParamFisTip.Siparis
            Dim IsEmriNo As String

            '______Iş Emri Olusturuluyor
            Dim newIsEmri As Integer = _IsEmri.URTISID

            Dim newEmir As Boolean = False
            ' An ID of 0 marks a new work order: it takes the next production RefNo, for example
            ' 500, and the counter is moved on to 501 only after the sales order has been created.
            If newIsEmri = 0 Then
              newEmir = True
              newIsEmri = Eta.Genel.GetEtaRefNo(Enums.Moduller.Uretim, Command, Islemler.SirketName)
              _IsEmri.URTISID = newIsEmri
            Else
              ' An existing work order is rewritten in full: the header is deleted here and
              ' inserted again below under the same URTISID.
              Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TKALISFISISIL WHERE URTISID=@URTISID"
              AddParameter("@URTISID", _IsEmri.URTISID)
              Command.ExecuteNonQuery()
              Command.Parameters.Clear()
              '______URTISHARID leri siliniyor
              Command.CommandText = "SELECT URTISHARID FROM " & Islemler.SirketName & "..TKALISHARISIL WHERE URTISHARFISID=@URTISHARFISID"
              AddParameter("@URTISHARFISID", _IsEmri.URTISID)
              Dim DT As New DataTable()
              Dim DA As New SqlDataAdapter(Command)
              DA.Fill(DT)
              Command.Parameters.Clear()

              ' Deletes the operation rows of each old line, one statement per line ID.
              For i As Integer = 0 To DT.Rows.Count - 1
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TKALISOPR WHERE URTISOPRHARID=@URTISOPRHARID"
                AddParameter("@URTISOPRHARID", DT(i)("URTISHARID"))
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
              Next

              '______TKALISHARISIL deki kayıtlar siliniyor
              Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TKALISHARISIL WHERE URTISHARFISID=@URTISHARFISID"
              AddParameter("@URTISHARFISID", _IsEmri.URTISID)
              Command.ExecuteNonQuery()
              Command.Parameters.Clear()
            End If

            IsEmriNo = _IsEmri.URTISNO
            ' An empty document number is taken from the sales-order numbering source named by the
            ' fis type's SIPFTEVRAKNO.
            If IsEmriNo = "" Then
              IsEmriNo = Eta.Genel.GetEtaEvrakNo(Enums.Moduller.Siparis, Siparis.SIPFTEVRAKNO, Command)
              _IsEmri.URTISNO = IsEmriNo
            End If

            Command.CommandText = "INSERT INTO  " & Islemler.SirketName & "..TKALISFISISIL(URTISID,URTISTAR,URTISSIPFISREFNO,URTISNO,URTISNO2,URTISCARKOD,URTISFISTIPI," & vbNewLine &
                                  "URTISCARUNVAN,URTISACIKLAMA,URTISOZKOD1,URTISOZKOD2,URTISOZKOD3,URTISDEPO,URTISILKKULKOD," & vbNewLine &
                                  "URTISSONKULKOD,URTISILKTAR,URTISSONTAR) VALUES(@URTISID,@URTISTAR," & vbNewLine &
                                  "@URTISSIPFISREFNO,@URTISNO,@URTISNO2,@URTISCARKOD,@URTISFISTIPI," & vbNewLine &
                                  "@URTISCARUNVAN,@URTISACIKLAMA,@URTISOZKOD1,@URTISOZKOD2," & vbNewLine &
                                  "@URTISOZKOD3,@URTISDEPO,@URTISILKKULKOD," & vbNewLine &
                                  "@URTISSONKULKOD,@URTISILKTAR,@URTISSONTAR)"
            AddParameter("@URTISID", _IsEmri.URTISID)
            ' Dates and decimals are sent as the strings made by Con, not as typed values.
            AddParameter("@URTISTAR", Con.DateToSting(_IsEmri.URTISTAR))
            AddParameter("@URTISSIPFISREFNO", _IsEmri.URTISSIPFISREFNO)
            AddParameter("@URTISNO", _IsEmri.URTISNO)
            AddParameter("@URTISNO2", _IsEmri.URTISNO2)
            AddParameter("@URTISCARKOD", _IsEmri.URTISCARKOD)
            AddParameter("@URTISFISTIPI", _IsEmri.URTISFISTIPI)
            AddParameter("@URTISCARUNVAN", _IsEmri.URTISCARUNVAN)
            AddParameter("@URTISACIKLAMA", _IsEmri.URTISACIKLAMA)
            AddParameter("@URTISOZKOD1", _IsEmri.URTISOZKOD1)
            AddParameter("@URTISOZKOD2", _IsEmri.URTISOZKOD2)
            AddParameter("@URTISOZKOD3", _IsEmri.URTISOZKOD3)
            AddParameter("@URTISDEPO", _IsEmri.URTISDEPO)
            AddParameter("@URTISILKKULKOD", _IsEmri.URTISILKKULKOD)
            AddParameter("@URTISSONKULKOD", _IsEmri.URTISSONKULKOD)
            AddParameter("@URTISILKTAR", Con.DateToSting(_IsEmri.URTISILKTAR))
            AddParameter("@URTISSONTAR", Con.DateToSting(_IsEmri.URTISSONTAR))
            Command.ExecuteNonQuery()
            Command.Parameters.Clear()


              ' IsEmriRefNo now equals the URTISID saved above, whether it was newly assigned or
              ' kept, and every line below is linked to it.
              Dim isEmriKayit As TKALISFISISIL = _IsEmri
              IsEmriRefNo = isEmriKayit.URTISID
              SiparisRefNo = isEmriKayit.URTISSIPFISREFNO
              For m As Integer = 0 To isEmriKayit.ISLHAREKET.Count - 1
                Dim ToplanmaId As Integer
                Dim siparisHar As TKALISHARISIL = isEmriKayit.ISLHAREKET(m)
                Dim siparisHarTakipNo = siparisHar.URTISHARSIPHARTAKIPNO

                ' A line with no tracking number gets one from the sales-order module through
                ' Takip(Command, 2). The number is written back onto the line, so a later save
                ' reuses it and the old photo folder.
                If siparisHarTakipNo = "" Then
                  siparisHarTakipNo = Eta.Genel.GetEtaEvrakNo(Enums.Moduller.Siparis, SiparisManage.Takip(Command, 2), Command, Islemler.SirketName)
                End If
                siparisHar.URTISHARSIPHARTAKIPNO = siparisHarTakipNo

                '_____Sipariş Hareketi SiparisHareket Listesine Ekleniyor
                SiparisHareket.Add(New Eta.Models.ModelSiparisGrup.SIPHAR With {.SIPHARTAR = siparisHar.URTISHARTAR, .SIPHARTIPI = isEmriKayit.URTISFISTIPI, .SIPHARGCFLAG = siparisGenel.SIPGENFTTIP, .SIPHARAKFLAG = siparisGenel.SIPGENFTACKAPA,
              .SIPHARKAYONC = siparisGenel.SIPGENFTKAYONC, .SIPHARKAYNAK = 17, .SIPHARCARKOD = isEmriKayit.URTISCARKOD, .SIPHARKODTIP = 1, .SIPHARSTKKOD = siparisHar.URTISHARSTKKOD, .SIPHARSTKCINS = siparisHar.URTISHARSTKCINS,
              .SIPHARSTKBRM = siparisHar.URTISHARSTKBRM1, .SIPHARDEPOKOD = isEmriKayit.URTISDEPO,
              .SIPHARMIKTAR = siparisHar.URTISHARMIKTAR1, .SIPHARMIKTAR2 = siparisHar.URTISHARMIKTAR2, .SIPHARMIKTAR3 = siparisHar.URTISHARMIKTAR3, .SIPHARACIKLAMA = siparisHar.URTISHARACIKLAMA, .SIPHARTAKIPNO = siparisHar.URTISHARSIPHARTAKIPNO})

                ' The trailing SELECT SCOPE_IDENTITY() returns the identity of the line row just
                ' inserted, in the same statement.
                Command.CommandText =
                                    "INSERT INTO  " & Islemler.SirketName & "..TKALISHARISIL(URTISHARFISID,URTISHARTAR,URTISHARSTKKOD,URTISHARSTKCINS,URTISHARSIPHARTAKIPNO," & vbNewLine &
                        "                        URTISHARSTKBRM1,URTISHARSTKBRM2,URTISHARSTKBRM3,URTISHARMIKTAR1,URTISHARMIKTAR2,URTISHARMIKTAR3,URTISHARACIKLAMA,URTISHARISTISLEM,URTISHARISTSERTLIK,URTISHARISTCEKSERTLIK," & vbNewLine &
                        "                        URTISHARKRIYOJENIKISL,URTISHARTELDOGRAMA,URTISHARBASTAR,URTISHARBITTAR,URTISHARSURE) VALUES(@URTISHARFISID," & vbNewLine &
                        "                        @URTISHARTAR,@URTISHARSTKKOD,@URTISHARSTKCINS,@URTISHARSIPHARTAKIPNO," & vbNewLine &
                        "                        @URTISHARSTKBRM1,@URTISHARSTKBRM2,@URTISHARSTKBRM3,@URTISHARMIKTAR1," & vbNewLine &
                        "                        @URTISHARMIKTAR2,@URTISHARMIKTAR3,@URTISHARACIKLAMA,@URTISHARISTISLEM," & vbNewLine &
                        "                        @URTISHARISTSERTLIK,@URTISHARISTCEKSERTLIK,@URTISHARKRIYOJENIKISL,@URTISHARTELDOGRAMA," & vbNewLine &
                        "                        @URTISHARBASTAR,@URTISHARBITTAR,@URTISHARSURE) SELECT SCOPE_IDENTITY()"
                AddParameter("@URTISHARFISID", IsEmriRefNo)
                AddParameter("@URTISHARTAR", Con.DateToSting(siparisHar.URTISHARTAR))
                AddParameter("@URTISHARSTKKOD", siparisHar.URTISHARSTKKOD)
                AddParameter("@URTISHARSTKCINS", siparisHar.URTISHARSTKCINS)
                AddParameter("@URTISHARSIPHARTAKIPNO", siparisHarTakipNo)
                AddParameter("@URTISHARSTKBRM1", siparisHar.URTISHARSTKBRM1)
                AddParameter("@URTISHARSTKBRM2", siparisHar.URTISHARSTKBRM2)
                AddParameter("@URTISHARSTKBRM3", siparisHar.URTISHARSTKBRM3)
                AddParameter("@URTISHARMIKTAR1", Con.DecimalToSting(siparisHar.URTISHARMIKTAR1))
                AddParameter("@URTISHARMIKTAR2", Con.DecimalToSting(siparisHar.URTISHARMIKTAR2))
                AddParameter("@URTISHARMIKTAR3", Con.DecimalToSting(siparisHar.URTISHARMIKTAR3))
                AddParameter("@URTISHARACIKLAMA", siparisHar.URTISHARACIKLAMA)
                AddParameter("@URTISHARISTISLEM", siparisHar.URTISHARISTISLEM)
                AddParameter("@URTISHARISTSERTLIK", siparisHar.URTISHARISTSERTLIK)
                AddParameter("@URTISHARISTCEKSERTLIK", siparisHar.URTISHARISTCEKSERTLIK)
                AddParameter("@URTISHARKRIYOJENIKISL", siparisHar.URTISHARKRIYOJENIKISL)
                AddParameter("@URTISHARTELDOGRAMA", siparisHar.URTISHARTELDOGRAMA)
                AddParameter("@URTISHARBASTAR", Con.DateToSting(siparisHar.URTISHARBASTAR))
                AddParameter("@URTISHARBITTAR", Con.DateToSting(siparisHar.URTISHARBITTAR))
                AddParameter("@URTISHARSURE", Con.DecimalToSting(siparisHar.URTISHARSUREKAL))
                ' The new line's identity becomes the URTISOPRHARID of its operation rows. VB
                ' converts the scalar to Integer on assignment.
                ToplanmaId = Command.ExecuteScalar
                Command.Parameters.Clear()

                ' Each TKALISOPR entry writes one row holding up to three steps, each with name,
                ' temperature, duration and staff.
                For j As Integer = 0 To siparisHar.HAREKETOPR.Count - 1
                  Dim siparisOpr As TKALISOPR = siparisHar.HAREKETOPR(j)

                  Command.CommandText =
                      "INSERT INTO  " & Islemler.SirketName & "..TKALISOPR(URTISOPRHARID,URTISOPRISLADI1,URTISOPRISLSICAKLIK1,URTISOPRISLSURE1,URTISOPRISLPERSONEL1,URTISOPRISLADI2,URTISOPRISLSICAKLIK2," & vbNewLine &
                      "                            URTISOPRISLSURE2,URTISOPRISLPERSONEL2,URTISOPRISLADI3,URTISOPRISLSICAKLIK3,URTISOPRISLSURE3,URTISOPRISLPERSONEL3) VALUES(@URTISOPRHARID," & vbNewLine &
                      "                            @URTISOPRISLADI1,@URTISOPRISLSICAKLIK1,@URTISOPRISLSURE1,@URTISOPRISLPERSONEL1,@URTISOPRISLADI2," & vbNewLine &
                      "                            @URTISOPRISLSICAKLIK2,@URTISOPRISLSURE2,@URTISOPRISLPERSONEL2,@URTISOPRISLADI3,@URTISOPRISLSICAKLIK3," & vbNewLine &
                      "                            @URTISOPRISLSURE3,@URTISOPRISLPERSONEL3)"
                  AddParameter("@URTISOPRHARID", ToplanmaId)
                  AddParameter("@URTISOPRISLADI1", siparisOpr.URTISOPRISLADI1)
                  AddParameter("@URTISOPRISLSICAKLIK1", siparisOpr.URTISOPRISLSICAKLIK1)
                  AddParameter("@URTISOPRISLSURE1", siparisOpr.URTISOPRISLSURE1)
                  AddParameter("@URTISOPRISLPERSONEL1", siparisOpr.URTISOPRISLPERSONEL1)
                  AddParameter("@URTISOPRISLADI2", siparisOpr.URTISOPRISLADI2)
                  AddParameter("@URTISOPRISLSICAKLIK2", siparisOpr.URTISOPRISLSICAKLIK2)
                  AddParameter("@URTISOPRISLSURE2", siparisOpr.URTISOPRISLSURE2)
                  AddParameter("@URTISOPRISLPERSONEL2", siparisOpr.URTISOPRISLPERSONEL2)
                  AddParameter("@URTISOPRISLADI3", siparisOpr.URTISOPRISLADI3)
                  AddParameter("@URTISOPRISLSICAKLIK3", siparisOpr.URTISOPRISLSICAKLIK3)
                  AddParameter("@URTISOPRISLSURE3", siparisOpr.URTISOPRISLSURE3)
                  AddParameter("@URTISOPRISLPERSONEL3", siparisOpr.URTISOPRISLPERSONEL3)
                  Command.ExecuteNonQuery()
                  Command.Parameters.Clear()
                Next

                '_____Resimler Siliniyor
                Dim Newfile As New IO.FileSystem
                ' Photos stored under this tracking number are cleared first, using the first
                ' photo entry's path, so the list below is written in full. A line with no photo
                ' entries names no folder and clears nothing.
                If siparisHar.HAREKETRESIM.Count > 0 Then Newfile.DeleteFile(siparisHar.HAREKETRESIM(0).URTISHARRESIMPATH, siparisHarTakipNo)

                ' A photo is skipped when its image data, its path or the line's stock code is
                ' blank. For example, tracking "T1", stock "S9" and the first photo give the
                ' upload name "T1-S9-1.jpg", and k+1 numbers the photos from 1 by list position.
                For k As Integer = 0 To siparisHar.HAREKETRESIM.Count - 1
                  Dim depot As TKALISHARRESIM = siparisHar.HAREKETRESIM(k)
                  If depot.URTISHARRESIM.ToString.Trim <> "" And depot.URTISHARRESIMPATH.ToString.Trim <> "" And siparisHar.URTISHARSTKKOD.ToString.Trim <> "" Then
                    '___________Resimler uploadServera kaydediliyor
                    Newfile.Upload(depot.URTISHARRESIM, depot.URTISHARRESIMPATH, siparisHarTakipNo & "-" & siparisHar.URTISHARSTKKOD & "-" & k + 1 & ".jpg", False)
                  End If
                Next
              Next


            ' The order date is the current time, not the work order's date. SIPFISREFNO carries
            ' the order RefNo stored on the header, which the UPDATE below sets after each save.
            SiparisList.Add(New Eta.Models.ModelSiparisGrup.SIPFIS With {.SIPFISCARUNVAN = _IsEmri.URTISCARUNVAN, .SIPFISCARKOD = _IsEmri.URTISCARKOD, .SIPFISEVRAKNO1 = _IsEmri.URTISNO, .SIPFISEVRAKNO2 = _IsEmri.URTISNO2, .SIPFISANADEPO = _IsEmri.URTISDEPO,
                            .SIPFISTAR = Con.StringToDate(Now), .SIPFISSEVNO = 1, .SIPFISKAYNAK = 17,
                            .SIPFISOZKOD1 = _IsEmri.URTISOZKOD1, .SIPFISOZKOD2 = _IsEmri.URTISOZKOD2, .SIPFISOZKOD3 = _IsEmri.URTISOZKOD3, .SIPFISACIKLAMA3 = _IsEmri.URTISACIKLAMA,
                            .SIPFISTIPI = _IsEmri.URTISFISTIPI, .SIPFISGCFLAG = siparisGenel.SIPGENFTTIP, .SIPFISAKFLAG = siparisGenel.SIPGENFTACKAPA, .SIPFISREFNO = _IsEmri.URTISSIPFISREFNO, .SIPFISKARSILAFLAG = 1,
                            .SIPFISKESINFLAG = 1, .SIPFISHAZKOD = KulKod, .SIPFISKAYONC = 1,
                            .SIPHAREKET = SiparisHareket})


            ' SiparisList holds only this work order's sales order, so the first result is its RefNo.
            SiparisManageResult = SiparisManage.CreateSiparis(SiparisList)

            ' The production counter is moved on only for new work orders, and only after the
            ' header, lines and sales order have been saved. If a step before this throws, the
            ' counter stays where it was.
            If newEmir = True Then
              '________Iş Emri RefNo ları başlatılıyor.
              Eta.Genel.SetEtaRefNo(Enums.Moduller.Uretim, Command, IsEmriRefNo + 1, Islemler.SirketName)
            End If

            '________ Oluşturulan Siparişin Sipariş Fiş RefNo sunu kaydediyor
            Command.CommandText = "UPDATE " & Islemler.SirketName & "..TKALISFISISIL SET URTISSIPFISREFNO=@URTISSIPFISREFNO WHERE URTISID=@URTISID"
            AddParameter("@URTISSIPFISREFNO", SiparisManageResult.Item(0).RefNo)
            AddParameter("@URTISID", IsEmriRefNo)
            Command.ExecuteNonQuery()
            Command.Parameters.Clear()

            Sonuc.Add(New IResultKaliteIsil With {.RefNo = IsEmriRefNo})

          Next
        End If
        ' Sonuc gains one entry per work order in input order, but only the first entry is
        ' returned.
        Return Sonuc(0)
      Catch ex As Exception
        Throw ex
      End Try
    End Function
  End Class

End Namespace
