' Saves delivery notes and reads back their summary rows, writing through one shared SqlCommand
' into tables prefixed with the database name held in Islemler.SirketName. CreateIrsaliye drives
' each note through the same steps: it resolves the note type, assigns a reference number or
' deletes the rows under an existing one, and inserts the lines through CreateHareket. It then
' builds the summary rows, inserts the header, has CreateToplam write the summary rows, optionally
' creates a stock voucher and finally stores that voucher's number on the header. Every insert
' binds its values through Prm, which adds parameters to the shared command, and each insert
' clears the collection right after it runs. SelectIrsFisToplam reads the summary rows of one
' reference number back into an IrsFisTopResult.
Imports ElleVel.Obredex.Data.Eta.Models
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Enums.Eta
Imports ElleVel.Obredex.Enums

Namespace Data.Eta.Manage
    Public Class ManageIrsaliye : Inherits ModelIrsaliyeGrup
        ''' <summary>
        ''' The single command shared by every statement in the class and handed to the helper
        ''' objects, so they run on the same connection and under whatever transaction the caller
        ''' attached to it.
        ''' </summary>
        Private Command As SqlCommand
        ''' <summary>
        ''' Passed on unchanged to ManageIslemler, ManageFisTip and ManageStok; KulKod is also
        ''' written to the company log for each saved note.
        ''' </summary>
        Private MasterName, KulKod As String
        ''' <summary>
        ''' Stamped on every header as IRSFISSEVNO, overriding whatever value the caller put there.
        ''' </summary>
        Dim SevNo As Integer
        Public Shared SiparisTName As String = "IRSFIS"
        Public Shared SipHarTName As String = "IRSHAR"
        Public Shared SipTopTName As String = "IRSFISTOPLAM"
        Dim Msg As New Obredex.Editors.Messages
        ''' <summary>
        ''' Formats dates and decimals into the strings bound as parameters, and turns enum members
        ''' into the titles of summary rows.
        ''' </summary>
        Dim Con As New Obredex.Convert
        ''' <summary>
        ''' Supplies and records reference and document numbers, and writes the company log entry.
        ''' </summary>
        Dim General As Genel
        Dim Mizan As Mizan
        Dim Sirket As String

        ''' <summary>
        ''' Leaves Islemler.SirketName as it already is, so the database the statements target
        ''' depends on earlier code.
        ''' </summary>
        Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String, ByVal _SevNo As Integer)
            Hazirla(_Command, _MasterName, _KulKod, _SevNo)
        End Sub

        ''' <summary>
        ''' Also sets Islemler.SirketName, the database name that every statement in this class puts
        ''' in front of its table names.
        ''' </summary>
        Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String, ByVal _SevNo As Integer, _SirketName As String)
            Hazirla(_Command, _MasterName, _KulKod, _SevNo)
            Islemler.SirketName = _SirketName
        End Sub
        ''' <summary>
        ''' Shared setup for both constructors; Genel and Mizan are built on the same command, so
        ''' their statements share its connection.
        ''' </summary>
        Private Sub Hazirla(_Command As SqlCommand, _MasterName As String, _KulKod As String, _SevNo As Integer)
            Command = _Command
            MasterName = _MasterName
            KulKod = _KulKod
            General = New Genel(Command)
            Me.Mizan = New Mizan(Command)
            SevNo = _SevNo
        End Sub

        Private Function Prm(ByVal Value As String) As String
            Dim Name = "@irsprm" & Command.Parameters.Count
            Command.Parameters.AddWithValue(Name, If(Value, ""))
            Return Name
        End Function

        ''' <summary>
        ''' Saves each note in order and returns one Result per note. A note that already carries a
        ''' reference number is rewritten under that number rather than added again.
        ''' </summary>
        Public Function CreateIrsaliye(sirketname As String, _Irsaliye As List(Of IRSFIS)) As List(Of Result)
            Try
                Dim Sonuclar = New List(Of Result)
                Dim Toplam = New List(Of IRSFISTOPLAM)
                Dim ManageIslemler As New ManageIslemler(Command, MasterName, KulKod)
                For Each Fis As IRSFIS In _Irsaliye
                    ' A type of 0 stops the whole batch; notes saved earlier in the loop stay
                    ' written, because the catch below only rethrows.
                    If Fis.IRSFISTIPI = 0 Then Throw New Exception("İrsaliye Fiş Tipi Belirtiniz ...")
                    Dim CreatedDate = If(Fis.IRSFISTAR.Year = 1, Now.ToString("yyyyMMdd"), Fis.IRSFISTAR.ToString("yyyyMMdd"))

                    ' Source 0 is treated as missing and replaced by 6, and the note is updated so
                    ' its lines and summary rows carry the same value.
                    Dim Kaynak = If(Fis.IRSFISKAYNAK = 0, 6, Fis.IRSFISKAYNAK)
                    Fis.IRSFISKAYNAK = Kaynak
                    Dim FisTipIslem As New ManageFisTip(Command, Fis.IRSFISTIPI, Moduller.Irsaliye, MasterName)
                    ' Both settings objects come from the note type: IrsaliyeGenel gives the
                    ' direction, posting, return and stock flags, and Irsaliye gives the line
                    ' type, document numbering and stock voucher type.
                    Dim Tip = FisTipIslem.ParamFisTip().IrsaliyeGenel
                    Dim ParamTip = FisTipIslem.ParamFisTip().Irsaliye


                    Dim GcTipi = CType(Tip.IRSGENFTTIP, Gcflag)
                    Dim CariKod = Fis.IRSFISCARKOD
                    Dim RefNo = Fis.IRSFISREFNO
                    Dim EvrakNo1 = Fis.IRSFISEVRAKNO1
                    ' Posting, return and direction flags always come from the note type,
                    ' overriding any values the caller sent.
                    Fis.IRSFISKAYONC = Tip.IRSGENFTKAYONC
                    Fis.IRSFISIADEFLAG = Tip.IRSGENFTIADE
                    Fis.IRSFISDEPOFLAG = Fis.IRSFISDEPOFLAG
                    Fis.IRSFISSEVNO = SevNo
                    Fis.IRSFISGCFLAG = GcTipi

                    ' From here on Toplam is the list the note itself carries, so every summary
                    ' row added below is appended to the caller's list and written together with
                    ' the rows it already held.
                    Toplam = Fis.IRSTOPLAM
                    Dim StkRefNo = Fis.IRSFISSTKREFNO
                    Dim StokIslem As Boolean = False
                    ' A stock voucher is wanted only when the type's stock flag is 1 and the type
                    ' names a stock voucher type; for example, flag 1 with IRSFTSTKFTNO 0 leaves
                    ' StokIslem False.
                    If Tip.IRSGENFTSTK = 1 Then
                        StokIslem = True
                        If ParamTip.IRSFTSTKFTNO = 0 Then
                            StokIslem = False
                        Else
                            StokIslem = True
                        End If
                    End If
                    ' New note: a fresh reference number is drawn, a document number too when none
                    ' was given, and the reference counter is stored back. An existing note
                    ' instead has its header, lines and summary rows deleted so that the inserts
                    ' below replace them.
                    If RefNo = 0 Then
                        RefNo = General.GetEtaRefNo(Moduller.Irsaliye)
                        Fis.IRSFISREFNO = RefNo
                        If EvrakNo1 = "" Then
                            EvrakNo1 = General.GetEtaEvrakNo(Moduller.Irsaliye, ParamTip.IRSFTEVRAKNO)
                            Fis.IRSFISEVRAKNO1 = EvrakNo1
                        End If
                        General.SetEtaRefNo(Moduller.Irsaliye, Fis.IRSFISREFNO)
                    Else
                        DeleteIrsaliye(RefNo)
                    End If
                    Dim SiraNo As Integer = 1
                    Dim StokCount As Integer = 0
                    ' Lines are numbered 1, 2, 3… in list order and take reference, source,
                    ' posting flag, account, date, direction and return flag from the header. They
                    ' are inserted before the header row itself.
                    For Each Hareket As IRSHAR In Fis.IRSHAREKET
                        Hareket.IRSHARSIRANO = SiraNo
                        Hareket.IRSHARREFNO = Fis.IRSFISREFNO
                        Hareket.IRSHARKAYNAK = Fis.IRSFISKAYNAK
                        Hareket.IRSHARKAYONC = Fis.IRSFISKAYONC
                        Hareket.IRSHARCARKOD = Fis.IRSFISCARKOD

                        ' A line with an empty warehouse code falls back to the header's main
                        ' warehouse; a line's own code is kept.
                        Hareket.IRSHARDEPOKOD = If(Hareket.IRSHARDEPOKOD = "", Fis.IRSFISANADEPO, Hareket.IRSHARDEPOKOD)
                        Hareket.IRSHARTAR = Fis.IRSFISTAR
                        Hareket.IRSHARTIPI = ParamTip.IRSFTNO
                        Hareket.IRSHARGCFLAG = GcTipi
                        Hareket.IRSHARIADE = Fis.IRSFISIADEFLAG
                        CreateHareket(Hareket)
                        SiraNo += 1
                        ' Counts lines whose IRSHARKODTIP is 1; when the count stays 0, the stock
                        ' voucher is skipped further down.
                        If Hareket.IRSHARKODTIP = 1 Then
                            StokCount += 1
                        End If
                    Next

                    ' One summary row per line-discount slot 1–5, added only when that slot's
                    ' total over all lines is positive. Its subject is the slot number, and amount
                    ' and base are both set to that total.
                    If Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT1) > 0 Then
                        Dim liTop As New IRSFISTOPLAM
                        liTop.IFTKONU = 1
                        liTop.IFTBASLIK = "Kal.İnd.1 (%)"
                        liTop.IFTTUTAR = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT1)
                        liTop.IFTMATRAH = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT1)
                        Toplam.Add(liTop)
                    End If
                    If Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT2) > 0 Then
                        Dim liTop As New IRSFISTOPLAM
                        liTop.IFTKONU = 2
                        liTop.IFTBASLIK = "Kal.İnd.2 (%)"
                        liTop.IFTTUTAR = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT2)
                        liTop.IFTMATRAH = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT2)
                        Toplam.Add(liTop)
                    End If
                    If Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT3) > 0 Then
                        Dim liTop As New IRSFISTOPLAM
                        liTop.IFTKONU = 3
                        liTop.IFTBASLIK = "Kal.İnd.3 (%)"
                        liTop.IFTTUTAR = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT3)
                        liTop.IFTMATRAH = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT3)
                        Toplam.Add(liTop)
                    End If
                    If Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT4) > 0 Then
                        Dim liTop As New IRSFISTOPLAM
                        liTop.IFTKONU = 4
                        liTop.IFTBASLIK = "Kal.İnd.4 (%)"
                        liTop.IFTTUTAR = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT4)
                        liTop.IFTMATRAH = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT4)
                        Toplam.Add(liTop)
                    End If
                    If Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT5) > 0 Then
                        Dim liTop As New IRSFISTOPLAM
                        liTop.IFTKONU = 5
                        liTop.IFTBASLIK = "Kal.İnd.5 (%)"
                        liTop.IFTTUTAR = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT5)
                        liTop.IFTMATRAH = Fis.IRSHAREKET.Sum(Function(x) x.IRSHARISKYTUT5)
                        Toplam.Add(liTop)
                    End If

                    'KDV
                    Dim KdvGroup = Fis.IRSHAREKET.GroupBy(Function(x) x.IRSHARKDVYUZ)
                    Dim Sira = 1
                    For Each Kdv In KdvGroup
                        ' Gathers the lines that carry this group's rate; these are the same lines
                        ' the group itself holds.
                        Dim Kdvs = Fis.IRSHAREKET.Where(Function(k) k.IRSHARKDVYUZ = Kdv.Key).ToList
                        Toplam.Add(New IRSFISTOPLAM() With {
                            .IFTKONU = "10" & Sira,
                            .IFTBASLIK = "KDV(%" & System.Convert.ToInt32(Kdv.Key) & ")",
                            .IFTTUTAR = Kdvs.Sum(Function(x) x.IRSHARKDVTUTAR),
                            .IFTMATRAH = Kdvs.Sum(Function(x) x.IRSHARKDVMATRAH),
                            .IFTKDVORAN = Kdv.Key
                            })
                        Sira += 1
                    Next

                    ' One currency summary row per non-empty currency code, with subject "20"
                    ' followed by the group's position.
                    Dim DovGroup = Fis.IRSHAREKET.GroupBy(Function(x) x.IRSHARDOVKOD)
                    Dim Sira2 = 1
                    Dim DovTutar As Decimal
                    For Each Kdv In DovGroup.Where(Function(x) x.Key <> "")
                        Dim Kdvs = Fis.IRSHAREKET.Where(Function(k) k.IRSHARDOVKOD = Kdv.Key).ToList
                        Dim ToplamTutar As Decimal = 0
                        ' Each line's currency amount is reduced by its discount rates one after
                        ' another, each applied to what is left. For example, 100 with 10% then 5%
                        ' gives 90 and then 85.5. Lines with a zero currency amount add nothing.
                        For Each Har In Kdvs
                            DovTutar = Har.IRSHARDOVTUTAR
                            If DovTutar = 0 Then Continue For
                            If Har.IRSHARISKYUZ1 > 0 Then DovTutar -= ((DovTutar * Har.IRSHARISKYUZ1) / 100)
                            If Har.IRSHARISKYUZ2 > 0 Then DovTutar -= ((DovTutar * Har.IRSHARISKYUZ2) / 100)
                            If Har.IRSHARISKYUZ3 > 0 Then DovTutar -= ((DovTutar * Har.IRSHARISKYUZ3) / 100)
                            If Har.IRSHARISKYUZ4 > 0 Then DovTutar -= ((DovTutar * Har.IRSHARISKYUZ4) / 100)
                            If Har.IRSHARISKYUZ5 > 0 Then DovTutar -= ((DovTutar * Har.IRSHARISKYUZ5) / 100)
                            ToplamTutar += DovTutar
                        Next
                        ' A currency whose reduced total is not positive gets no row, but its
                        ' position is still counted, so subject numbers can skip, as in 201
                        ' followed by 203.
                        If ToplamTutar > 0 Then
                            Toplam.Add(New IRSFISTOPLAM() With {
                            .IFTKONU = "20" & Sira2,
                            .IFTBASLIK = "DÖVİZ(" & Kdv.Key & ")",
                            .IFTTUTAR = ToplamTutar,
                            .IFTDOVKOD = Kdv.Key
                            })
                        End If
                        Sira2 += 1
                    Next
                    ' The stock voucher is created only when the note type asks for one and at
                    ' least one line has IRSHARKODTIP = 1. For example, two stock lines and one
                    ' service line give StokCount 2, and the type's setting decides.
                    If StokCount = 0 Then
                        StokIslem = False
                    End If

                    ' The previous stock voucher is removed before anything is written, and its
                    ' number with it. A new one is created further down only when StokIslem is True.
                    If Fis.IRSFISSTKREFNO <> 0 Then
                        ' Removing the stock voucher resets StkRefNo, so the update near the end
                        ' writes 0 unless a new voucher is created.
                        Dim ManageStok = New ManageStok(Command, MasterName, KulKod)
                        ManageStok.DeleteStokFis(Fis.IRSFISSTKREFNO, sirketname)
                        StkRefNo = 0
                    End If

                    ' Header insert with every column bound through Prm. Dates and decimals go
                    ' through Con first. IRSFISSTKREFNO still holds the value the note came with;
                    ' the update at the end of the loop sets the final one.
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..IRSFIS(IRSFISTAR,IRSFISREFNO,IRSFISTIPI,IRSFISGCFLAG,IRSFISKAYONC," &
                    "IRSFISIPTALFLAG,IRSFISKAYNAK,IRSFISSTKREFNO,IRSFISFATREFNO,IRSFISFATTAR,IRSFISFATKONT,IRSFISFATFLAG,IRSFISKAPFLAG," &
                    "IRSFISBASFLAG,IRSFISOZELFIS,IRSFISDEPOFLAG,IRSFISIADEFLAG,IRSFISKDVDAHILFLAG,IRSFISTEVKIFATFLAG,IRSFISANADEPO," &
                    "IRSFISPARTIKOD,IRSFISODEMEKOD,IRSFISSATKOD,IRSFISMASMER,IRSFISCARKOD,IRSFISCARUNVAN,IRSFISADRESNO,IRSFISADRES1," &
                    "IRSFISADRES2,IRSFISADRES3,IRSFISPOSTAKOD,IRSFISULKE,IRSFISIL,IRSFISILCE,IRSFISVERDAIRE,IRSFISVERHESNO,IRSFISSAAT," &
                    "IRSFISVADETAR,IRSFISKDVVADETAR,IRSFISFATURATAR,IRSFISFATURANO,IRSFISEVRAKNO1,IRSFISEVRAKNO2,IRSFISEVRAKNO3," &
                    "IRSFISOZKOD1,IRSFISOZKOD2,IRSFISOZKOD3,IRSFISACIKLAMA1,IRSFISACIKLAMA2,IRSFISACIKLAMA3,IRSFISHAZKOD,IRSFISHAZTAR," &
                    "IRSFISHAZNOT,IRSFISKONTKOD,IRSFISKONTTAR,IRSFISKONTNOT,IRSFISONAYKOD,IRSFISONAYTAR,IRSFISONAYNOT,IRSFISKDVORANI," &
                    "IRSFISMALTOP,IRSFISKALINDYTOP,IRSFISKALINDTTOP,IRSFISSATINDTOP,IRSFISGENINDTOP,IRSFISSATMASTOP,IRSFISGENMASTOP," &
                    "IRSFISBRUTTOPLAM,IRSFISKDVMATRAHI,IRSFISKDVTUTARI,IRSFISARATOPLAM,IRSFISKDVALTIINDTOP,IRSFISKDVALTIEKTOP," &
                    "IRSFISGENTOPLAM,IRSFISTEVTUTAR,IRSFISDOVTAR,IRSFISDOVKOD,IRSFISDOVTUR,IRSFISDOVKUR,IRSFISGENDOVTOP,IRSFISTEVNO," &
                    "IRSFISTEVORAN,IRSFISSEVNO,IRSFISISYKOD,IRSFISOTVFLAG,IRSFISOTVKDVBLOKAJ,IRSFISTOPOTV,IRSFISTOPOTUT,IRSFISTCKIMLIKNO," &
                    "IRSFISTRNTAR,IRSFISTRNREFNO,IRSFISTRNTIPI,IRSFISEFATFLAG,IRSFISEKVERGIINDTOP,IRSFISEKVERGIILVTOP,IRSFISEKVERGITOP,IRSFISDISTIP," &
                    "IRSFISDISKOD) VALUES(" & Prm(Con.DateToSting(Fis.IRSFISTAR)) & "," & Prm(Fis.IRSFISREFNO) & "," & Prm(Fis.IRSFISTIPI) & "," &
                    Prm(Fis.IRSFISGCFLAG) & "," & Prm(Fis.IRSFISKAYONC) & "," & Prm(Fis.IRSFISIPTALFLAG) & "," & Prm(Fis.IRSFISKAYNAK) & "," & Prm(Fis.IRSFISSTKREFNO) & "," &
                    Prm(Fis.IRSFISFATREFNO) & "," & Prm(Con.DateToSting(Fis.IRSFISFATTAR)) & "," & Prm(Fis.IRSFISFATKONT) & "," & Prm(Fis.IRSFISFATFLAG) & "," &
                    Prm(Fis.IRSFISKAPFLAG) & "," & Prm(Fis.IRSFISBASFLAG) & "," & Prm(Fis.IRSFISOZELFIS) & "," & Prm(Fis.IRSFISDEPOFLAG) & "," & Prm(Fis.IRSFISIADEFLAG) & "," &
                    Prm(Fis.IRSFISKDVDAHILFLAG) & "," & Prm(Fis.IRSFISTEVKIFATFLAG) & "," & Prm(Fis.IRSFISANADEPO) & "," & Prm(Fis.IRSFISPARTIKOD) & "," &
                    Prm(Fis.IRSFISODEMEKOD) & "," & Prm(Fis.IRSFISSATKOD) & "," & Prm(Fis.IRSFISMASMER) & "," & Prm(Fis.IRSFISCARKOD) & "," & Prm(Fis.IRSFISCARUNVAN) & "," &
                    Prm(Fis.IRSFISADRESNO) & "," & Prm(Fis.IRSFISADRES1) & "," & Prm(Fis.IRSFISADRES2) & "," & Prm(Fis.IRSFISADRES3) & "," & Prm(Fis.IRSFISPOSTAKOD) & "," &
                    Prm(Fis.IRSFISULKE) & "," & Prm(Fis.IRSFISIL) & "," & Prm(Fis.IRSFISILCE) & "," & Prm(Fis.IRSFISVERDAIRE) & "," &
                    Prm(Fis.IRSFISVERHESNO) & "," & Prm(Fis.IRSFISSAAT) & "," & Prm(Con.DateToSting(Fis.IRSFISVADETAR)) & "," &
                    Prm(Con.DateToSting(Fis.IRSFISKDVVADETAR)) & "," & Prm(Con.DateToSting(Fis.IRSFISFATURATAR)) & "," & Prm(Fis.IRSFISFATURANO) & "," &
                    Prm(Fis.IRSFISEVRAKNO1) & "," & Prm(Fis.IRSFISEVRAKNO2) & "," & Prm(Fis.IRSFISEVRAKNO3) & "," & Prm(Fis.IRSFISOZKOD1) & "," &
                    Prm(Fis.IRSFISOZKOD2) & "," & Prm(Fis.IRSFISOZKOD3) & "," & Prm(Fis.IRSFISACIKLAMA1) & "," & Prm(Fis.IRSFISACIKLAMA2) & "," &
                    Prm(Fis.IRSFISACIKLAMA3) & "," & Prm(Fis.IRSFISHAZKOD) & "," & Prm(Con.DateToSting(Fis.IRSFISHAZTAR)) & "," & Prm(Fis.IRSFISHAZNOT) & "," &
                    Prm(Fis.IRSFISKONTKOD) & "," & Prm(Con.DateToSting(Fis.IRSFISKONTTAR)) & "," & Prm(Fis.IRSFISKONTNOT) & "," & Prm(Fis.IRSFISONAYKOD) & "," &
                    Prm(Con.DateToSting(Fis.IRSFISONAYTAR)) & "," & Prm(Fis.IRSFISONAYNOT) & "," & Prm(Con.DecimalToSting(Fis.IRSFISKDVORANI)) & "," &
                    Prm(Con.DecimalToSting(Fis.IRSFISMALTOP)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISKALINDYTOP)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISKALINDTTOP)) & "," &
                    Prm(Con.DecimalToSting(Fis.IRSFISSATINDTOP)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISGENINDTOP)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISSATMASTOP)) & "," &
                    Prm(Con.DecimalToSting(Fis.IRSFISGENMASTOP)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISBRUTTOPLAM)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISKDVMATRAHI)) & "," &
                    Prm(Con.DecimalToSting(Fis.IRSFISKDVTUTARI)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISARATOPLAM)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISKDVALTIINDTOP)) & "," &
                    Prm(Con.DecimalToSting(Fis.IRSFISKDVALTIEKTOP)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISGENTOPLAM)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISTEVTUTAR)) & "," &
                    Prm(Con.DateToSting(Fis.IRSFISDOVTAR)) & "," & Prm(Fis.IRSFISDOVKOD) & "," & Prm(Fis.IRSFISDOVTUR) & "," & Prm(Con.DecimalToSting(Fis.IRSFISDOVKUR)) & "," &
                    Prm(Con.DecimalToSting(Fis.IRSFISGENDOVTOP)) & "," & Prm(Fis.IRSFISTEVNO) & "," & Prm(Con.DecimalToSting(Fis.IRSFISTEVORAN)) & "," & Prm(Fis.IRSFISSEVNO) & "," &
                    Prm(Fis.IRSFISISYKOD) & "," & Prm(Fis.IRSFISOTVFLAG) & "," & Prm(Fis.IRSFISOTVKDVBLOKAJ) & "," & Prm(Con.DecimalToSting(Fis.IRSFISTOPOTV)) & "," &
                    Prm(Con.DecimalToSting(Fis.IRSFISTOPOTUT)) & "," & Prm(Fis.IRSFISTCKIMLIKNO) & "," & Prm(Con.DateToSting(Fis.IRSFISTRNTAR)) & "," & Prm(Fis.IRSFISTRNREFNO) & "," &
                    Prm(Fis.IRSFISTRNTIPI) & "," & Prm(Fis.IRSFISEFATFLAG) & "," & Prm(Con.DecimalToSting(Fis.IRSFISEKVERGIINDTOP)) & "," & Prm(Con.DecimalToSting(Fis.IRSFISEKVERGIILVTOP)) & "," &
                    Prm(Con.DecimalToSting(Fis.IRSFISEKVERGITOP)) & "," & Prm(Fis.IRSFISDISTIP) & "," & Prm(Fis.IRSFISDISKOD) & ")"

                    Command.ExecuteNonQuery()
                    ' Clearing after the execute makes the next statement's parameters start again
                    ' at @irsprm0 and keeps this insert's values from being sent with later
                    ' statements.
                    Command.Parameters.Clear()


                    ' General discount row, subject 31. Its base is the goods total minus the
                    ' line-discount total, and its rate is the discount as a percentage of that
                    ' base, rounded to two places. For example, 50 off 1000 goods with no line
                    ' discount gives base 1000 and rate 5.00. A zero base leaves the rate unset
                    ' rather than dividing by zero.
                    If Fis.IRSFISGENINDTOP > 0 Then
                        Dim liTop As New IRSFISTOPLAM
                        liTop.IFTKONU = "31"
                        liTop.IFTBASLIK = "Genel İndirim 1"
                        liTop.IFTTUTAR = CType(Fis.IRSFISGENINDTOP.ToString("n2"), Decimal)
                        liTop.IFTMATRAH = Fis.IRSFISMALTOP - Fis.IRSFISKALINDYTOP
                        If liTop.IFTMATRAH <> 0 Then
                            liTop.IFTORAN = CType(((Fis.IRSFISGENINDTOP / liTop.IFTMATRAH) * 100).ToString("n2"), Decimal)
                        End If
                        Toplam.Add(liTop)
                    End If

                    ' Invoice address, shipping contact, carrier, driver and e-document fields
                    ' each become a summary row keyed by an IrsFisTopKonu member, titled with that
                    ' member's description. They are added only when the field is not Nothing, so
                    ' an empty string still produces a row.
                    If Fis.IRSFISFATADR1 IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatAdres1, .IFTACIKLAMA1 = Fis.IRSFISFATADR1, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatAdres1)})
                    End If
                    If Fis.IRSFISFATADR2 IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatAdres2, .IFTACIKLAMA1 = Fis.IRSFISFATADR2, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatAdres2)})
                    End If
                    If Fis.IRSFISFATADR3 IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatAdres3, .IFTACIKLAMA1 = Fis.IRSFISFATADR3, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatAdres3)})
                    End If
                    If Fis.IRSFISFATADRIL IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatIl, .IFTACIKLAMA1 = Fis.IRSFISFATADRIL, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatIl)})
                    End If
                    If Fis.IRSFISFATADRILCE IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatIlce, .IFTACIKLAMA1 = Fis.IRSFISFATADRILCE, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatIlce)})
                    End If
                    If Fis.IRSFISFATADRULKE IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatUlke, .IFTACIKLAMA1 = Fis.IRSFISFATADRULKE, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatUlke)})
                    End If
                    If Fis.IRSFISFATADRPOSTA IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatPosta, .IFTACIKLAMA1 = Fis.IRSFISFATADRPOSTA, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatPosta)})
                    End If
                    If Fis.IRSFISFATADRTELEFON IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatTelefon, .IFTACIKLAMA1 = Fis.IRSFISFATADRTELEFON, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatTelefon)})
                    End If
                    If Fis.IRSFISFATADRYETKILI IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrFatYetkili, .IFTACIKLAMA1 = Fis.IRSFISFATADRYETKILI, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrFatYetkili)})
                    End If

                    If Fis.IRSFISADRSEVKTELEFON IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrTelefon, .IFTACIKLAMA1 = Fis.IRSFISADRSEVKTELEFON, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrTelefon)})
                    End If
                    If Fis.IRSFISADRSEVKYETKILI IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrYetkili, .IFTACIKLAMA1 = Fis.IRSFISADRSEVKYETKILI, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrYetkili)})
                    End If
                    ' The export flag and the identity type are always added, even when zero,
                    ' because they are integers stored in IFTTAMSAYI1 rather than optional text.
                    Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.IhracKayit, .IFTTAMSAYI1 = Fis.IRSFISIHRAC, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.IhracKayit)})
                    If Fis.IRSFISTASKOD IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.TasKod, .IFTACIKLAMA1 = Fis.IRSFISTASKOD, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.TasKod)})
                    End If
                    If Fis.IRSFISTASUNVAN IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.TasUnvan, .IFTACIKLAMA1 = Fis.IRSFISTASUNVAN, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.TasUnvan)})
                    End If
                    Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.KimlikTip, .IFTTAMSAYI1 = Fis.IRSFISVERKIMTIP, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.KimlikTip)})
                    If Fis.IRSFISVERKIMNO IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.TcKimlikNoTasiyici, .IFTACIKLAMA1 = Fis.IRSFISVERKIMNO, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.TcKimlikNoTasiyici)})
                    End If
                    If Fis.IRSFISTESLIMEDEN IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.TeslimEden, .IFTACIKLAMA1 = Fis.IRSFISTESLIMEDEN, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.TeslimEden)})
                    End If
                    If Fis.IRSFISSURUCUKODU IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.SurucuKodu, .IFTACIKLAMA1 = Fis.IRSFISSURUCUKODU, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.SurucuKodu)})
                    End If
                    If Fis.IRSFISSURUCUADI IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.SurucuAdi, .IFTACIKLAMA1 = Fis.IRSFISSURUCUADI, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.SurucuAdi)})
                    End If

                    If Fis.IRSFISSURUCUSOYADI IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.SurucuSoyadi, .IFTACIKLAMA1 = Fis.IRSFISSURUCUSOYADI, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.SurucuSoyadi)})
                    End If
                    If Fis.IRSFISSURUCUTCNO IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.TCKimlikNo, .IFTACIKLAMA1 = Fis.IRSFISSURUCUTCNO, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.TCKimlikNo)})
                    End If
                    If Fis.IRSFISARACPLAKA IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AracPlaka, .IFTACIKLAMA1 = Fis.IRSFISARACPLAKA, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AracPlaka)})
                    End If
                    ' The address number row is skipped only when the property holds DBNull.
                    If Not IsDBNull(Fis.IRSFISFATADRNO) Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrTipNo, .IFTTAMSAYI1 = Fis.IRSFISFATADRNO, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrTipNo)})
                    End If


                    If Fis.IRSFISADRTASKOD IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrTasKod, .IFTACIKLAMA1 = Fis.IRSFISADRTASKOD, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrTasKod)})
                    End If
                    If Fis.IRSFISADRTASYETKILI IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrTasYetkili, .IFTACIKLAMA1 = Fis.IRSFISADRTASYETKILI, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrTasYetkili)})
                    End If
                    If Fis.IRSFISADRVERHESNO IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrVerHesNo, .IFTACIKLAMA1 = Fis.IRSFISADRVERHESNO, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrVerHesNo)})
                    End If

                    ' A shipping date of 01.01.1900 means none was given; it is the same default
                    ' IrsFisTopResult uses when no date row is found.
                    If Fis.IRSFISADRTARIH <> CDate("01.01.1900") Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrTarih, .IFTVADETAR = Fis.IRSFISADRTARIH, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrTarih)})
                    End If
                    If Fis.IRSFISADRTAKIPNO IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.AdrTakipno, .IFTACIKLAMA1 = Fis.IRSFISADRTAKIPNO, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.AdrTakipno)})
                    End If
                    If Fis.IRSFISEPOSTA IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.Eposta, .IFTACIKLAMA1 = Fis.IRSFISEPOSTA, .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.Eposta)})
                    End If
                    ' A sending method that is not numeric is stored as 0 in IFTTAMSAYI1.
                    If Fis.IRSFISGONDERIMSEKLI IsNot Nothing Then
                        Toplam.Add(New IRSFISTOPLAM With {.IFTKONU = IrsFisTopKonu.EGonderimSekli, .IFTTAMSAYI1 = If(IsNumeric(Fis.IRSFISGONDERIMSEKLI), Fis.IRSFISGONDERIMSEKLI, 0), .IFTBASLIK = Con.EnumToDescriptionStr(IrsFisTopKonu.EGonderimSekli)})
                    End If
                    ' All summary rows are written in one pass, including those the caller sent in
                    ' the note's own list.
                    CreateToplam(Toplam, Fis)

                    If Fis.IRSACIKLAMALAR IsNot Nothing Then
                        ' RefNo equals Fis.IRSFISREFNO on both branches above, so the notes are
                        ' stored under the saved note's number.
                        ManageIslemler.InsertAciklama(Fis.IRSACIKLAMALAR, RefNo)
                    End If
                    If StokIslem Then
                        ' Runs only after the header and lines have been inserted, and receives
                        ' just the note's reference number, the company name and the stock voucher
                        ' type from the note-type settings. StokFis returns the new voucher's
                        ' reference, which is then written to the header.
                        Dim GrupConvert = New Convert.Irsaliye(Command, Islemler.SirketName, Fis.IRSFISREFNO, Islemler.SirketName, 0, ParamTip.IRSFTSTKFTNO, Moduller.Irsaliye)
                        StkRefNo = GrupConvert.StokFis()
                        GrupConvert.StokHareket()
                    End If
                    ' Stores the final stock voucher number on the header: the new voucher's
                    ' number, 0 when an old voucher was deleted and none was created, or otherwise
                    ' the number the note came with.
                    Command.CommandText = "update " & Islemler.SirketName & "..IRSFIS SET IRSFISSTKREFNO='" & StkRefNo & "' " &
                                                  " WHERE IRSFISREFNO='" & Fis.IRSFISREFNO & "'"
                    Command.ExecuteNonQuery()
                    General.SetSirketLog(Moduller.Irsaliye, KulKod, Fis.IRSFISREFNO, "", SirlogKytTipi.Fis, SirlogKonu.Fis)
                    ' Callers get the reference, stock voucher and document numbers actually used,
                    ' including any that were generated here.
                    Sonuclar.Add(New Result With {.RefNo = RefNo, .StkRefNo = StkRefNo, .EvrakNo1 = EvrakNo1})
                Next
                Return Sonuclar
            Catch ex As Exception
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' Inserts one line row, then writes its packaging details as line summary rows.
        ''' CreateIrsaliye has already filled the header-derived fields by this point.
        ''' </summary>
        Public Sub CreateHareket(ByVal Hareket As IRSHAR)
            Try
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..IRSHAR(IRSHARTAR,IRSHARREFNO,IRSHARTIPI,IRSHARGCFLAG," &
                    "IRSHARKAYONC,IRSHARIPTALFLAG,IRSHARKAYNAK,IRSHARIADE,IRSHARCARKOD,IRSHARSIRANO,IRSHARKODTIP,IRSHARSTKKOD," &
                    "IRSHARSTKCINS,IRSHARSTKBRM,IRSHARDEPOKOD,IRSHARBARKOD,IRSHAROZDESKOD,IRSHARBENZERKOD,IRSHARMIKTAR,IRSHARMIKTAR2," &
                    "IRSHARMIKTAR3,IRSHARMIKTAR4,IRSHARMIKTAR5,IRSHARFIYTIP,IRSHARFIYAT,IRSHARTUTAR,IRSHARDOVKOD,IRSHARDOVTUR,IRSHARDOVTUTAR," &
                    "IRSHAROZKOD,IRSHARACIKLAMA,IRSHARKDVYUZ,IRSHARISKYUZ1,IRSHARISKYUZ2,IRSHARISKYUZ3,IRSHARISKYUZ4,IRSHARISKYUZ5," &
                    "IRSHARISKYTUT1,IRSHARISKYTUT2,IRSHARISKYTUT3,IRSHARISKYTUT4,IRSHARISKYTUT5,IRSHARISKGTUT1,IRSHARISKGTUT2,IRSHARISKGTUT3," &
                    "IRSHARISKGTUT4,IRSHARISKGTUT5,IRSHARDIGERIND,IRSHARTOPLAMIND,IRSHARKDVMATRAH,IRSHARKDVTUTAR,IRSHARTOPLAMTUT,IRSHARVADETAR," &
                    "IRSHARACIKLAMA1,IRSHARACIKLAMA2,IRSHARACIKLAMA3,IRSHARPARTINO,IRSHARMASMER,IRSHARSERINO1,IRSHARSERINO2,IRSHARRB1,IRSHARRB2," &
                    "IRSHARRB3,IRSHARRB4,IRSHARRB5,IRSHARSATKOD,IRSHARODEMEKOD,IRSHARTOPLAMMAS,IRSHARNETTUTAR,IRSHARNETFIYAT,IRSHARMALIYET,IRSHAROTVMATRAH," &
                    "IRSHAROTVORAN,IRSHAROTVFIYAT,IRSHARTOPOTV,IRSHAROTVTUTAR,IRSHARMUHKOD,IRSHARMUHYANIND,IRSHARMUHYANMAS,IRSHARDOVFIYAT,IRSHAREBTEN," &
                    "IRSHAREBTBOY,IRSHAREBTYUK,IRSHAREBTHCM,IRSHAREBTAGR,IRSHAREKCHAR1,IRSHAREKCHAR2,IRSHAREKINT1,IRSHAREKINT2,IRSHAREKDATE1,IRSHAREKDATE2," &
                    "IRSHAREKTUT1,IRSHAREKTUT2,IRSHAREKMIK1,IRSHAREKMIK2,IRSHAREKDOVTUT1,IRSHAREKDOVTUT2,IRSHAREKORAN1,IRSHAREKORAN2,IRSHARDOVKUR,IRSHAREFATFLAG," &
                    "IRSHAROTVVERKOD,IRSHAREKVERGI,IRSHARDISTIP,IRSHARDISKOD) VALUES(" & Prm(Con.DateToSting(Hareket.IRSHARTAR)) & "," & Prm(Hareket.IRSHARREFNO) & "," &
                    Prm(Hareket.IRSHARTIPI) & "," & Prm(Hareket.IRSHARGCFLAG) & "," & Prm(Hareket.IRSHARKAYONC) & "," & Prm(Hareket.IRSHARIPTALFLAG) & "," &
                    Prm(Hareket.IRSHARKAYNAK) & "," & Prm(Hareket.IRSHARIADE) & "," & Prm(Hareket.IRSHARCARKOD) & "," & Prm(Hareket.IRSHARSIRANO) & "," &
                    Prm(Hareket.IRSHARKODTIP) & "," & Prm(Hareket.IRSHARSTKKOD) & "," & Prm(Hareket.IRSHARSTKCINS) & "," & Prm(Hareket.IRSHARSTKBRM) & "," &
                    Prm(Hareket.IRSHARDEPOKOD) & "," & Prm(Hareket.IRSHARBARKOD) & "," & Prm(Hareket.IRSHAROZDESKOD) & "," & Prm(Hareket.IRSHARBENZERKOD) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARMIKTAR)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARMIKTAR2)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARMIKTAR3)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARMIKTAR4)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARMIKTAR5)) & "," & Prm(Hareket.IRSHARFIYTIP) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARFIYAT)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARTUTAR)) & "," & Prm(Hareket.IRSHARDOVKOD) & "," & Prm(Hareket.IRSHARDOVTUR) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARDOVTUTAR)) & "," & Prm(Hareket.IRSHAROZKOD) & "," & Prm(Hareket.IRSHARACIKLAMA) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARKDVYUZ)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARISKYUZ1)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARISKYUZ2)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARISKYUZ3)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARISKYUZ4)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARISKYUZ5)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARISKYTUT1)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARISKYTUT2)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARISKYTUT3)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARISKYTUT4)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARISKYTUT5)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARISKGTUT1)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARISKGTUT2)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARISKGTUT3)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARISKGTUT4)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARISKGTUT5)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARDIGERIND)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARTOPLAMIND)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARKDVMATRAH)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARKDVTUTAR)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARTOPLAMTUT)) & "," & Prm(Con.DateToSting(Hareket.IRSHARVADETAR)) & "," &
                    Prm(Hareket.IRSHARACIKLAMA1) & "," & Prm(Hareket.IRSHARACIKLAMA2) & "," & Prm(Hareket.IRSHARACIKLAMA3) & "," &
                    Prm(Hareket.IRSHARPARTINO) & "," & Prm(Hareket.IRSHARMASMER) & "," & Prm(Hareket.IRSHARSERINO1) & "," & Prm(Hareket.IRSHARSERINO2) & "," &
                    Prm(Hareket.IRSHARRB1) & "," & Prm(Hareket.IRSHARRB2) & "," & Prm(Hareket.IRSHARRB3) & "," & Prm(Hareket.IRSHARRB4) & "," & Prm(Hareket.IRSHARRB5) & "," &
                    Prm(Hareket.IRSHARSATKOD) & "," & Prm(Hareket.IRSHARODEMEKOD) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARTOPLAMMAS)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARNETTUTAR)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARNETFIYAT)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARMALIYET)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAROTVMATRAH)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHAROTVORAN)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAROTVFIYAT)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARTOPOTV)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAROTVTUTAR)) & "," &
                    Prm(Hareket.IRSHARMUHKOD) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARMUHYANIND)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARMUHYANMAS)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARDOVFIYAT)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAREBTEN)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHAREBTBOY)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAREBTYUK)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHAREBTHCM)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAREBTAGR)) & "," &
                    Prm(Hareket.IRSHAREKCHAR1) & "," & Prm(Hareket.IRSHAREKCHAR2) & "," & Prm(Hareket.IRSHAREKINT1) & "," & Prm(Hareket.IRSHAREKINT2) & "," &
                    Prm(Con.DateToSting(Hareket.IRSHAREKDATE1)) & "," & Prm(Con.DateToSting(Hareket.IRSHAREKDATE2)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAREKTUT1)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHAREKTUT2)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAREKMIK1)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAREKMIK2)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHAREKDOVTUT1)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAREKDOVTUT2)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHAREKORAN1)) & "," & Prm(Con.DecimalToSting(Hareket.IRSHAREKORAN2)) & "," &
                    Prm(Con.DecimalToSting(Hareket.IRSHARDOVKUR)) & "," & Prm(Hareket.IRSHAREFATFLAG) & "," & Prm(Hareket.IRSHAROTVVERKOD) & "," &
                    Prm(Hareket.IRSHAREKVERGI) & "," & Prm(Hareket.IRSHARDISTIP) & "," & Prm(Hareket.IRSHARDISKOD) & ")"
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
                Dim HarToplam As New List(Of TIRSHARTOPLAM)
                ' Packaging quantity becomes subject 2 and packaging type becomes subject 1. The
                ' rows are written only when the type is non-empty or the quantity is non-zero. In
                ' VB a Nothing string equals "", so with no type and quantity 0 nothing is
                ' written, even when an empty-string type was added to the list.
                If Hareket.IRSHARAMBALAJMIK <> 0 Then HarToplam.Add(New TIRSHARTOPLAM With {.IHTKONU = 2, .IHTSAYI1 = Hareket.IRSHARAMBALAJMIK, .IHTBASLIK = Con.EnumToDescriptionStr(IrsHarTopKonu.AmbalajAdedi)})
                If Hareket.IRSHARAMBALAJ IsNot Nothing Then HarToplam.Add(New TIRSHARTOPLAM With {.IHTKONU = 1, .IHTACIKLAMA1 = Hareket.IRSHARAMBALAJ, .IHTBASLIK = Con.EnumToDescriptionStr(IrsHarTopKonu.AmbalajTuru)})
                If Hareket.IRSHARAMBALAJ <> "" Or Hareket.IRSHARAMBALAJMIK <> 0 Then CreateHarToplam(HarToplam, Hareket)
            Catch ex As Exception
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Writes one summary row per list entry, ordered by subject, with date, reference, type,
        ''' flags, account and document numbers copied from the header so each row matches it.
        ''' </summary>
        Public Sub CreateToplam(ByVal _Toplam As List(Of IRSFISTOPLAM), ByVal Fis As IRSFIS)
            Try
                For Each liTop As IRSFISTOPLAM In _Toplam.OrderBy(Function(x) x.IFTKONU)
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..IRSFISTOPLAM(
                IFTTAR,IFTREFNO,IFTTIPI,
                IFTGCFLAG,IFTKAYONC,IFTIPTALFLAG,
                IFTKAYNAK,IFTIADEFLAG,IFTKDVDAHILFLAG,
                IFTCARKOD,IFTEVRAKNO1,IFTEVRAKNO2,
                IFTEVRAKNO3,IFTKONU,IFTBASLIK,
                IFTTUTAR,IFTONCELIK,IFTFORMUL,
                IFTMATRAH,IFTORAN,IFTKDVORAN,
                IFTDOVKOD,IFTDOVTUR,IFTDOVTUTAR,
                IFTVADETAR,IFTTAMSAYI1,IFTTAMSAYI2,
                IFTTAMSAYI3,IFTKOSUL,IFTACIKLAMA1,
                IFTSAYI1,IFTVADESAYI,IFTKARTKOD,IFTEFATFLAG) 
                VALUES(
                " & Prm(Con.DateToSting(Fis.IRSFISTAR)) & "," & Prm(Fis.IRSFISREFNO) & "," & Prm(Fis.IRSFISTIPI) & ",
                " & Prm(Fis.IRSFISGCFLAG) & "," & Prm(Fis.IRSFISKAYONC) & "," & Prm(Fis.IRSFISIPTALFLAG) & ",
                " & Prm(Fis.IRSFISKAYNAK) & "," & Prm(Fis.IRSFISIADEFLAG) & "," & Prm(Fis.IRSFISKDVDAHILFLAG) & ",
                " & Prm(Fis.IRSFISCARKOD) & "," & Prm(Fis.IRSFISEVRAKNO1) & "," & Prm(Fis.IRSFISEVRAKNO2) & ",
                " & Prm(Fis.IRSFISEVRAKNO3) & "," & Prm(liTop.IFTKONU) & "," & Prm(liTop.IFTBASLIK) & ",
                " & Prm(Con.DecimalToSting(liTop.IFTTUTAR)) & "," & Prm(liTop.IFTONCELIK) & "," & Prm(liTop.IFTFORMUL) & ",
                " & Prm(Con.DecimalToSting(liTop.IFTMATRAH)) & "," & Prm(Con.DecimalToSting(liTop.IFTORAN)) & "," & Prm(Con.DecimalToSting(liTop.IFTKDVORAN)) & ",
                " & Prm(liTop.IFTDOVKOD) & "," & Prm(liTop.IFTDOVTUR) & "," & Prm(Con.DecimalToSting(liTop.IFTDOVTUTAR)) & ",
                " & Prm(Con.DateToSting(liTop.IFTVADETAR)) & "," & Prm(liTop.IFTTAMSAYI1) & "," & Prm(liTop.IFTTAMSAYI2) & ",
                " & Prm(liTop.IFTTAMSAYI3) & "," & Prm(liTop.IFTKOSUL) & "," & Prm(liTop.IFTACIKLAMA1) & ",
                " & Prm(Con.DecimalToSting(liTop.IFTSAYI1)) & "," & Prm(liTop.IFTVADESAYI) & "," & Prm(liTop.IFTKARTKOD) & ",
                " & Prm(liTop.IFTEFATFLAG) & ")"

                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                Next
            Catch ex As Exception
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Removes a note's header, lines, summary rows and line summary rows by reference number,
        ''' in that order. It leaves the stock voucher and stored notes alone; CreateIrsaliye
        ''' deletes the voucher separately.
        ''' </summary>
        Public Sub DeleteIrsaliye(ByVal RefNo As Integer)
            Try
                ' The reference number is an Integer, so the quoted literal built here holds only
                ' digits.
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..IRSFIS WHERE IRSFISREFNO='" & RefNo & "'"
                Command.ExecuteNonQuery()
                DeleteHareket(RefNo)
                DeleteToplam(RefNo)
                DeleteHarToplam(RefNo)
            Catch ex As Exception
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Sub
        Public Sub DeleteHareket(ByVal RefNo As Integer)
            Try
                Command.CommandText = "delete from " & Islemler.SirketName & "..IRSHAR WHERE IRSHARREFNO='" & RefNo & "'"
                Command.ExecuteNonQuery()

            Catch ex As Exception
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Sub
        Public Sub DeleteToplam(ByVal RefNo As Integer)
            Try
                Command.CommandText = "delete from " & Islemler.SirketName & "..IRSFISTOPLAM WHERE IFTREFNO='" & RefNo & "'"
                Command.ExecuteNonQuery()

            Catch ex As Exception
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Sub
        Public Sub DeleteHarToplam(ByVal RefNo As Integer)
            Try
                ' Line summary rows are matched by IHTREFNO, the note's reference, so every line's
                ' packaging rows go at once.
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TIRSHARTOPLAM WHERE IHTREFNO='" & RefNo & "'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Writes packaging rows for one line. IHTTIPI takes the line's sequence number and
        ''' IHTKARTKOD its stock code, which tie each row to its line within the note. Currency and
        ''' due-date fields also come from the line.
        ''' </summary>
        Public Sub CreateHarToplam(ByVal Toplam As List(Of TIRSHARTOPLAM), ByVal Hareket As IRSHAR)
            Try
                For Each liTop As TIRSHARTOPLAM In Toplam
                    Command.CommandText = "
                INSERT INTO " & Islemler.SirketName & "..TIRSHARTOPLAM(IHTTAR,IHTREFNO,IHTTIPI,IHTGCFLAG,IHTKAYONC,
IHTAKFLAG,IHTKAYNAK,IHTIADEFLAG,IHTKDVDAHILFLAG,IHTCARKOD,IHTEVRAKNO1,IHTEVRAKNO2,
IHTEVRAKNO3,IHTKONU,IHTBASLIK,IHTTUTAR,IHTONCELIK,IHTFORMUL,IHTMATRAH,IHTORAN,
IHTKDVORAN,IHTDOVKOD,IHTDOVTUR,IHTDOVTUTAR,IHTVADETAR,IHTTAMSAYI1,IHTTAMSAYI2,IHTTAMSAYI3,
IHTKOSUL,IHTACIKLAMA1,IHTSAYI1,IHTVADESAYI,IHTKARTKOD,IHTEFATFLAG) VALUES(" & Prm(Con.DateToSting(Hareket.IRSHARTAR)) & "," & Prm(Hareket.IRSHARREFNO) & "," &
Prm(Hareket.IRSHARSIRANO) & "," & Prm(Hareket.IRSHARGCFLAG) & "," & Prm(Hareket.IRSHARKAYONC) & "," & Prm(liTop.IHTAKFLAG) & "," & Prm(Hareket.IRSHARKAYNAK) & "," &
Prm(Hareket.IRSHARIADE) & "," & Prm(liTop.IHTKDVDAHILFLAG) & "," & Prm(Hareket.IRSHARCARKOD) & "," & Prm(liTop.IHTEVRAKNO1) & "," &
Prm(liTop.IHTEVRAKNO2) & "," & Prm(liTop.IHTEVRAKNO3) & "," & Prm(liTop.IHTKONU) & "," & Prm(liTop.IHTBASLIK) & "," &
Prm(Con.DecimalToSting(liTop.IHTTUTAR)) & "," & Prm(liTop.IHTONCELIK) & "," & Prm(liTop.IHTFORMUL) & "," &
Prm(Con.DecimalToSting(liTop.IHTMATRAH)) & "," & Prm(Con.DecimalToSting(liTop.IHTORAN)) & "," &
Prm(Con.DecimalToSting(liTop.IHTKDVORAN)) & "," & Prm(Hareket.IRSHARDOVKOD) & "," &
Prm(Hareket.IRSHARDOVTUR) & "," & Prm(Con.DecimalToSting(Hareket.IRSHARDOVTUTAR)) & "," &
Prm(Con.DateToSting(Hareket.IRSHARVADETAR)) & "," & Prm(liTop.IHTTAMSAYI1) & "," &
Prm(liTop.IHTTAMSAYI2) & "," & Prm(liTop.IHTTAMSAYI3) & "," & Prm(liTop.IHTKOSUL) & "," &
Prm(liTop.IHTACIKLAMA1) & "," & Prm(Con.DecimalToSting(liTop.IHTSAYI1)) & "," &
Prm(liTop.IHTVADESAYI) & "," & Prm(Hareket.IRSHARSTKKOD) & "," & Prm(Hareket.IRSHAREFATFLAG) & ")"

                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                Next
            Catch ex As Exception
                Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try

        End Sub

        ''' <summary>
        ''' Flat view of a note's summary rows, filled by SelectIrsFisToplam. Any field with no
        ''' matching row keeps its default: empty text, 0, or 01.01.1900 for the date.
        ''' </summary>
        Public Class IrsFisTopResult
            Public AdrTipNo As Integer = 0
            Public AdrYetkili As String = ""
            Public AdrTelefon As String = ""
            Public AdrFatYetkili As String = ""
            Public AdrFatTelefon As String = ""
            Public AdrFatAdres1 As String = ""
            Public AdrFatAdres2 As String = ""
            Public AdrFatAdres3 As String = ""
            Public AdrFatUlke As String = ""
            Public AdrFatIl As String = ""
            Public AdrFatIlce As String = ""
            Public AdrFatPosta As String = ""
            Public AdrTasKod As String = ""
            Public AdrTasYetkili As String = ""
            Public AdrVerHesNo As String = ""
            Public AdrTarih As Date = CDate("01.01.1900")
            Public AdrTakipno As String = ""
            Public TasUnvan As String = ""
            Public KimlikTip As String = ""
            Public TcKimlikNoTasiyici As String = ""
            Public SurucuAdi As String = ""
            Public SurucuSoyadi As String = ""
            Public TCKimlikNo As String = ""
            Public AracPlaka As String = ""
            Public TeslimEden As String = ""
            Public TasKod As String = ""
            Public SurucuKodu As String = ""
            Public EGonderimSekli As String = ""
            Public Eposta As String = ""
        End Class

        ''' <summary>
        ''' Per-note outcome of CreateIrsaliye; StkRefNo is 0 when no stock voucher is linked.
        ''' </summary>
        Public Class Result
            Public Property RefNo As Integer
            Public Property StkRefNo As Integer
            Public Property EvrakNo1 As String
        End Class
        ''' <summary>
        ''' Reads every summary row of one note and copies each one into the result field its
        ''' subject selects. Text fields come from IFTACIKLAMA1, the address number, identity type
        ''' and sending method from IFTTAMSAYI1, and the date from IFTVADETAR. A subject that
        ''' matches no case is skipped, and when several rows share a subject, the last row read
        ''' wins.
        ''' </summary>
        Public Function SelectIrsFisToplam(ByVal RefNo As Integer) As IrsFisTopResult
            Try
                Dim Result As New IrsFisTopResult
                ' Reads without taking shared locks, so rows another open transaction has not yet
                ' committed can be returned.
                Command.CommandText = "SELECT * FROM " & Islemler.SirketName & "..IRSFISTOPLAM WITH(NOLOCK) WHERE IFTREFNO ='" & RefNo & "'"
                Dim SqlDataAdapter = New SqlDataAdapter(Command)
                Dim DataTable As New DataTable
                SqlDataAdapter.Fill(DataTable)
                For i As Integer = 0 To DataTable.Rows.Count - 1
                    ' A subject that is empty or not numeric makes CInt throw, which ends the
                    ' whole read.
                    Dim itm = CInt(DataTable(i)("IFTKONU").ToString())
                    Dim value = DataTable(i)("IFTACIKLAMA1").ToString()
                    Dim tamsayi1 = DataTable(i)("IFTTAMSAYI1").ToString()
                    Dim tutar = If(DataTable(i)("IFTTUTAR").ToString() = "", 0, CDec(DataTable(i)("IFTTUTAR").ToString()))
                    Dim oran = If(DataTable(i)("IFTORAN").ToString() = "", 0, CDec(DataTable(i)("IFTORAN").ToString()))
                    Select Case itm
                        Case IrsFisTopKonu.AdrTipNo
                            Result.AdrTipNo = CInt(tamsayi1.ToString())
                        Case IrsFisTopKonu.AdrFatYetkili
                            Result.AdrFatYetkili = value.ToString()
                        Case IrsFisTopKonu.AdrFatTelefon
                            Result.AdrFatTelefon = value.ToString()
                        Case IrsFisTopKonu.AdrFatAdres1
                            Result.AdrFatAdres1 = value.ToString()
                        Case IrsFisTopKonu.AdrFatAdres2
                            Result.AdrFatAdres2 = value.ToString()
                        Case IrsFisTopKonu.AdrFatAdres3
                            Result.AdrFatAdres3 = value.ToString()
                        Case IrsFisTopKonu.AdrFatUlke
                            Result.AdrFatUlke = value.ToString()
                        Case IrsFisTopKonu.AdrFatIl
                            Result.AdrFatIl = value.ToString()
                        Case IrsFisTopKonu.AdrFatIlce
                            Result.AdrFatIlce = value.ToString()
                        Case IrsFisTopKonu.AdrFatPosta
                            Result.AdrFatPosta = value.ToString()
                        Case IrsFisTopKonu.AdrTelefon
                            Result.AdrTelefon = value.ToString()
                        Case IrsFisTopKonu.AdrYetkili
                            Result.AdrYetkili = value.ToString()
                        Case IrsFisTopKonu.AdrTasKod
                            Result.AdrTasKod = value.ToString()
                        Case IrsFisTopKonu.AdrTasYetkili
                            Result.AdrTasYetkili = value.ToString()
                        Case IrsFisTopKonu.AdrVerHesNo
                            Result.AdrVerHesNo = value.ToString()
                        Case IrsFisTopKonu.AdrTarih
                            Result.AdrTarih = CType(DataTable(i)("IFTVADETAR"), Date)
                        Case IrsFisTopKonu.AdrTakipno
                            Result.AdrTakipno = value.ToString()
                        Case IrsFisTopKonu.EGonderimSekli
                            Result.EGonderimSekli = tamsayi1.ToString()
                        Case IrsFisTopKonu.Eposta
                            Result.Eposta = value.ToString()
                        Case IrsFisTopKonu.TasUnvan
                            Result.TasUnvan = value.ToString()
                        Case IrsFisTopKonu.KimlikTip
                            Result.KimlikTip = tamsayi1.ToString()
                        Case IrsFisTopKonu.TcKimlikNoTasiyici
                            Result.TcKimlikNoTasiyici = value.ToString()
                        Case IrsFisTopKonu.SurucuAdi
                            Result.SurucuAdi = value.ToString()
                        Case IrsFisTopKonu.SurucuSoyadi
                            Result.SurucuSoyadi = value.ToString()
                        Case IrsFisTopKonu.TCKimlikNo
                            Result.TCKimlikNo = value.ToString()
                        Case IrsFisTopKonu.AracPlaka
                            Result.AracPlaka = value.ToString()
                        Case IrsFisTopKonu.TeslimEden
                            Result.TeslimEden = value.ToString()
                        Case IrsFisTopKonu.TasKod
                            Result.TasKod = value.ToString()
                        Case IrsFisTopKonu.SurucuKodu
                            Result.SurucuKodu = value.ToString()
                        Case Else
                    End Select
                Next
                Return Result
            Catch ex As Exception
                ' Unlike the other methods, this rethrows the caught exception object itself
                ' instead of wrapping its message and stack trace in a new one.
                Throw ex
            End Try
        End Function

    End Class
End Namespace
