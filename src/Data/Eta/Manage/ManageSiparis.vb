' Writes order documents into a company database and deletes them again by reference number, all
' through one shared SqlCommand. The document parts are a header (SIPFIS), its lines (SIPHAR),
' header summary rows (SIPFISTOPLAM), per-line summary rows (TSIPHARTOPLAM) and stock property
' rows. CreateSiparis drives the write path for each order: it resolves the document type through
' ManageFisTip and takes or allocates the reference and document numbers. It deletes any existing
' document under that reference, inserts each line through CreateHareket, builds the summary rows,
' then inserts the header, the summary rows, a log entry and optional extras. Every statement gets
' its values from Prm, which appends numbered parameters to the shared command, so parameters are
' cleared before a statement is built and RunCommand clears them after it runs.
' Islemler.SirketName is placed before every table name.
Imports ElleVel.Obredex.Data.Eta.Models

Namespace Data.Eta.Manage
Public Class ManageSiparis
    Inherits ModelSiparisGrup

#Region "Değişkenler"
    ''' <summary>
    ''' Shared by every method and by the General and Mizan helpers built in Hazirla. Its Parameters
    ''' collection carries state from the Prm calls to execution, so statements must not be built in
    ''' an interleaved way.
    ''' </summary>
    Dim Command As SqlClient.SqlCommand
    ''' <summary>
    ''' MasterName prefixes the SIPGENFISTIP table in GetFisTipList and is passed to ManageFisTip.
    ''' KulKod is written to the company log by CreateSiparis.
    ''' </summary>
    Dim MasterName, KulKod As String
    Dim Msg As Editors.Messages = New Editors.Messages
    ''' <summary>
    ''' Turns dates and decimals into text before they become parameters, and turns enum members
    ''' into the heading text of summary rows.
    ''' </summary>
    Dim Con As New Obredex.Convert
    ''' <summary>
    ''' Both helpers are created in Hazirla on the same command, so their queries run on the
    ''' connection this class has opened.
    ''' </summary>
    Dim General As Genel
    Dim Mizan As Mizan

#End Region

#Region "Tablo Adları"
    ''' <summary>
    ''' Names the tables for outside code; the statements in this class write these table names
    ''' directly in their SQL text.
    ''' </summary>
    Public Shared SiparisTName As String = "SIPFIS"
    Public Shared SipHarTName As String = "SIPHAR"
    Public Shared SipTopTName As String = "SIPFISTOPLAM"
#End Region

#Region "New"
    ''' <summary>
    ''' Leaves Islemler.SirketName as it is, so every statement uses the company prefix that was
    ''' current before construction.
    ''' </summary>
    Public Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String)
        Hazirla(_Command, _MasterName, _KulKod)
    End Sub
    ''' <summary>
    ''' Hazirla runs before the company name is assigned, so General and Mizan are created while the
    ''' previous prefix is still in place. Statements built after construction use the new one.
    ''' </summary>
    Public Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String, _SirketName As String)
        Hazirla(_Command, _MasterName, _KulKod)
        Islemler.SirketName = _SirketName
    End Sub
    ''' <summary>
    ''' Checks the connection string, then opens the connection unless it is already open. A
    ''' connection string of Nothing also equals "" in Visual Basic, so it is rejected the same way
    ''' as an empty one.
    ''' </summary>
    Private Sub Hazirla(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String)
        Command = _Command
        If Command.Connection.ConnectionString = "" Then
            Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
        End If
        ' Only the Open state is left as it is; Closed and every other state lead to Open().
        If Command.Connection.State = ConnectionState.Open Then

        Else
            Command.Connection.Open()
        End If

        MasterName = _MasterName
        KulKod = _KulKod
        General = New Genel(Command)
        Mizan = New Mizan(Command)
    End Sub
#End Region

    ''' <summary>
    ''' Returns one Result per input order, in input order, holding the reference number and
    ''' document number used. This method starts no transaction of its own. An exception in a later
    ''' order leaves the earlier orders, and any rows already written for the failing one, in the
    ''' database.
    ''' </summary>
    Public Function CreateSiparis(siparis As List(Of SIPFIS)) As List(Of Result)
        Try
            Dim Sonuc As New List(Of Result)
            For Each sip As SIPFIS In siparis
                Dim SipFisToplam As New List(Of SIPFISTOPLAM)
                ' Comparing with Nothing matches the default value of the property's type, so an
                ' unset document type stops this order before anything is written for it.
                If sip.SIPFISTIPI = Nothing Then
                    Throw New Exception("Sipariş Fiş Tipi Belirtiniz ...")
                End If
                Dim Tarih As String = If(sip.SIPFISTAR.Year = 1, Now.ToString("yyyyMMdd"), sip.SIPFISTAR.ToString("yyyyMMdd"))
                ' Year 1 is the default DateTime, so an unset order date becomes today's date. The
                ' lines take their date from this value, so the default is applied before the line
                ' loop.
                If sip.SIPFISTAR.Year = 1 Then sip.SIPFISTAR = Now.Date
                ' A zero source is replaced by 17 and written back to the order, so the lines and
                ' the summary rows, which copy it from the header, carry the same value.
                Dim Kaynak As Integer = If(sip.SIPFISKAYNAK = 0, 17, sip.SIPFISKAYNAK)
                sip.SIPFISKAYNAK = Kaynak
                ' The type parameters come in two parts. SiparisGenel supplies the direction flag,
                ' open/close flag and KAYONC value. Siparis supplies the type number and the
                ' document number series.
                Dim FisTip As ManageFisTip = New ManageFisTip(Command, sip.SIPFISTIPI, Enums.Moduller.Siparis, MasterName)
                Dim FisTipApp As Models.MdlFisTip.SiparisGenel = FisTip.ParamFisTip.SiparisGenel
                Dim FisTipGen As Models.MdlFisTip.Siparis = FisTip.ParamFisTip.Siparis

                Dim GcFlag As Enums.Eta.Gcflag = FisTipApp.SIPGENFTTIP
                Dim AcKapa As Enums.Eta.AkFlag = FisTipApp.SIPGENFTACKAPA
                Dim CariKod As String = sip.SIPFISCARKOD
                Dim FisRefNo = sip.SIPFISREFNO
                Dim FisEvrakNo = sip.SIPFISEVRAKNO1
                ' The caller's KAYONC value is always overwritten by the document type's value.
                sip.SIPFISKAYONC = FisTipApp.SIPGENFTKAYONC
                Dim RefnoYeni As Boolean = False
                ' Zero means a new document: a fresh reference number is drawn now, but the
                ' counter is stored back with SetEtaRefNo only after every insert for this order
                ' has succeeded. A nonzero number replaces the stored document: it is deleted
                ' first, with Mizan recalculation and without the quotation rollback, and then
                ' inserted again under the same number.
                If FisRefNo = 0 Then
                    RefnoYeni = True
                    sip.SIPFISREFNO = General.GetEtaRefNo(Enums.Moduller.Siparis, Command, Islemler.SirketName)
                    FisRefNo = sip.SIPFISREFNO
                Else
                    DeleteSipFis(FisRefNo, True, False)
                End If
                ' An empty or Nothing document number is taken from the type's number series and
                ' written back, so the header and every line carry the same number.
                If FisEvrakNo = "" Then
                    FisEvrakNo = General.GetEtaEvrakNo(Enums.Moduller.Siparis, FisTipGen.SIPFTEVRAKNO, Command)
                    sip.SIPFISEVRAKNO1 = FisEvrakNo
                End If

                ' Line numbers restart at 1 for each order and are written to SIPHARSIRANO in list
                ' order.
                Dim SatirNo As Integer = 1
                Dim HareketToplamTutar As Decimal = 0, HareketKdvTutar As Decimal = 0, HareketNetMatrah As Decimal = 0, HareketToplamInd As Decimal = 0
                ' Each line is stamped with the header's date, reference, flags, type number,
                ' source, account and document number before it is inserted. A line with an empty
                ' depot code takes the header's main depot.
                For Each hareket As SIPHAR In sip.SIPHAREKET
                    hareket.SIPHARDEPOKOD = If(hareket.SIPHARDEPOKOD = "", sip.SIPFISANADEPO, hareket.SIPHARDEPOKOD)
                    hareket.SIPHARTAR = sip.SIPFISTAR
                    hareket.SIPHARREFNO = FisRefNo
                    hareket.SIPHARSIRANO = SatirNo
                    hareket.SIPHARAKFLAG = AcKapa
                    hareket.SIPHARGCFLAG = GcFlag
                    hareket.SIPHARTIPI = FisTipGen.SIPFTNO
                    hareket.SIPHARKAYNAK = sip.SIPFISKAYNAK
                    hareket.SIPHARKAYONC = sip.SIPFISKAYONC
                    hareket.SIPHARCARKOD = sip.SIPFISCARKOD
                    hareket.SIPHARKARSILAFLAG = sip.SIPFISKARSILAFLAG
                    hareket.SIPHAREVRAKNO = FisEvrakNo
                    ' A missing due date, or one in year 1 or year 1900, is replaced by the
                    ' header's due date.
                    If IsNothing(hareket.SIPHARTERMINTAR) = True Then
                        hareket.SIPHARTERMINTAR = sip.SIPFISTERMINTAR
                    Else
                        If (Year(hareket.SIPHARTERMINTAR) = 1 Or Year(hareket.SIPHARTERMINTAR) = 1900) Then
                            hareket.SIPHARTERMINTAR = sip.SIPFISTERMINTAR
                        End If
                    End If

                    HareketToplamTutar += hareket.SIPHARTUTAR
                    HareketKdvTutar += hareket.SIPHARKDVTUTAR
                    HareketToplamInd += hareket.SIPHARTOPLAMIND
                    HareketNetMatrah += If(hareket.SIPHARKDVMATRAH = 0, HareketToplamTutar - HareketToplamInd, hareket.SIPHARKDVMATRAH)
                    ' Each line is inserted as soon as it is stamped, before the header row
                    ' exists. CreateHareket also fills in the line's tracking number.
                    CreateHareket(hareket)

                    SatirNo += 1
                Next
                ' Each of the five discount slots produces a summary row only when the slot's
                ' amounts summed over all lines are positive, with topic 1 to 5 and amount and
                ' base both set to that sum. For example, slot-1 amounts of 12 and 8 give a
                ' topic-1 row of 20, while an all-zero slot adds nothing.
                If sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT1) > 0 Then
                    Dim Istt As New SIPFISTOPLAM
                    Istt.SPTKONU = 1
                    Istt.SPTBASLIK = "Kal.İnd.1 (%)"
                    Istt.SPTTUTAR = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT1)
                    Istt.SPTMATRAH = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT1)
                    SipFisToplam.Add(Istt)
                End If

                If sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT2) > 0 Then
                    Dim Istt As New SIPFISTOPLAM
                    Istt.SPTKONU = 2
                    Istt.SPTBASLIK = "Kal.İnd.2 (%)"
                    Istt.SPTTUTAR = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT2)
                    Istt.SPTMATRAH = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT2)
                    SipFisToplam.Add(Istt)
                End If

                If sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT3) > 0 Then
                    Dim Istt As New SIPFISTOPLAM
                    Istt.SPTKONU = 3
                    Istt.SPTBASLIK = "Kal.İnd.3 (%)"
                    Istt.SPTTUTAR = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT3)
                    Istt.SPTMATRAH = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT3)
                    SipFisToplam.Add(Istt)
                End If

                If sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT4) > 0 Then
                    Dim Istt As New SIPFISTOPLAM
                    Istt.SPTKONU = 4
                    Istt.SPTBASLIK = "Kal.İnd.4 (%)"
                    Istt.SPTTUTAR = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT4)
                    Istt.SPTMATRAH = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT4)
                    SipFisToplam.Add(Istt)
                End If

                If sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT5) > 0 Then
                    Dim Istt As New SIPFISTOPLAM
                    Istt.SPTKONU = 5
                    Istt.SPTBASLIK = "Kal.İnd.5 (%)"
                    Istt.SPTTUTAR = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT5)
                    Istt.SPTMATRAH = sip.SIPHAREKET.Sum(Function(x) x.SIPHARISKYTUT5)
                    SipFisToplam.Add(Istt)
                End If

                ' Gives one VAT row per distinct rate, in order of first appearance. The topic is
                ' the text "10" joined to a counter, so the first rates get 101, 102 and so on,
                ' and a tenth rate would get 1010. The amount and base are the sums of VAT amount
                ' and VAT base over that rate's lines.
                Dim OranGruplar = sip.SIPHAREKET.GroupBy(Function(x) x.SIPHARKDVYUZ)

                Dim i As Integer = 1
                For Each Grup In OranGruplar
                    Dim Harekets As List(Of SIPHAR) = sip.SIPHAREKET.Where(Function(x) x.SIPHARKDVYUZ = Grup.Key).ToList
                    SipFisToplam.Add(New SIPFISTOPLAM With {.SPTKONU = "10" & i, .SPTBASLIK = "KDV(%" & CInt(Grup.Key) & ")", .SPTTUTAR = Harekets.Sum(Function(x) x.SIPHARKDVTUTAR), .SPTMATRAH = Harekets.Sum(Function(x) x.SIPHARKDVMATRAH), .SPTKDVORAN = Grup.Key})
                    i += 1
                Next

                ' Lines with an empty or Nothing currency code are left out. For each other
                ' currency, each line's foreign amount is reduced by each positive discount
                ' percentage in turn, applied to the remainder. For example, 100 with 10% and 5%
                ' gives 90, then 85.5. The lines' results are added together.
                Dim DovizGruplar = sip.SIPHAREKET.GroupBy(Function(x) x.SIPHARDOVKOD)

                Dim y As Integer = 1
                Dim DovizToplam As Decimal = 0
                For Each Grup In DovizGruplar
                    If Grup.Key <> "" Then
                        Dim GrupToplam As Decimal = 0
                        For Each Hareket As SIPHAR In sip.SIPHAREKET.Where(Function(x) x.SIPHARDOVKOD = Grup.Key).ToList
                            DovizToplam = Hareket.SIPHARDOVTUTAR

                            ' A line with no foreign amount adds nothing to its currency's total.
                            If DovizToplam = 0 Then
                                Continue For
                            End If
                            If Hareket.SIPHARISKYUZ1 > 0 Then
                                DovizToplam = DovizToplam - DovizToplam * Hareket.SIPHARISKYUZ1 / 100
                            End If
                            If Hareket.SIPHARISKYUZ2 > 0 Then
                                DovizToplam = DovizToplam - DovizToplam * Hareket.SIPHARISKYUZ2 / 100
                            End If
                            If Hareket.SIPHARISKYUZ3 > 0 Then
                                DovizToplam = DovizToplam - DovizToplam * Hareket.SIPHARISKYUZ3 / 100
                            End If
                            If Hareket.SIPHARISKYUZ4 > 0 Then
                                DovizToplam = DovizToplam - DovizToplam * Hareket.SIPHARISKYUZ4 / 100
                            End If
                            If Hareket.SIPHARISKYUZ5 > 0 Then
                                DovizToplam = DovizToplam - DovizToplam * Hareket.SIPHARISKYUZ5 / 100
                            End If
                            GrupToplam += DovizToplam
                        Next
                        ' A row with topic "20" and the counter is added only for a positive
                        ' total. The counter still advances for a currency without a row, so topic
                        ' numbers can skip.
                        If GrupToplam > 0 Then
                            SipFisToplam.Add(New SIPFISTOPLAM With {.SPTKONU = "20" & y, .SPTBASLIK = "DÖVİZ(" & Grup.Key & ")", .SPTTUTAR = GrupToplam, .SPTDOVKOD = Grup.Key})
                        End If

                        y += 1
                    End If
                Next
                ' The header's flags are taken from the document type, overriding the input.
                ' CreateFisToplam later copies these fields into every summary row, so they must
                ' be set before it runs.
                sip.SIPFISGCFLAG = FisTipApp.SIPGENFTTIP
                sip.SIPFISKAYONC = FisTipApp.SIPGENFTKAYONC
                sip.SIPFISAKFLAG = FisTipApp.SIPGENFTACKAPA
                ' Clearing here makes Prm number the header parameters from @p0 upward. The order
                ' of the Prm calls below must follow the column list exactly.
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..SIPFIS(SIPFISTAR,SIPFISREFNO,SIPFISTIPI,SIPFISGCFLAG,SIPFISAKFLAG,SIPFISKAYONC,
SIPFISKAYNAK,SIPFISIRSREFNO,SIPFISIRSTAR,SIPFISIRSFLAG,SIPFISFATREFNO,SIPFISFATTAR,
SIPFISFATFLAG,SIPFISREZERVFLAG,SIPFISKARSILAFLAG,SIPFISKESINFLAG,SIPFISBASFLAG,SIPFISKDVDAHILFLAG,
SIPFISTERMINTAR,SIPFISTERMINSAAT,SIPFISGECERTAR,SIPFISGECERSAAT,SIPFISKESINTAR,SIPFISKESINSAAT,
SIPFISTESLIMTAR,SIPFISTESLIMFLAG,SIPFISVADETAR,SIPFISANADEPO,SIPFISPARTIKOD,SIPFISODEMEKOD,
SIPFISSATKOD,SIPFISMASMER,SIPFISCARKOD,SIPFISCARUNVAN,SIPFISEVRAKNO1,SIPFISEVRAKNO2,SIPFISEVRAKNO3,
SIPFISOZKOD1,SIPFISOZKOD2,SIPFISOZKOD3,SIPFISACIKLAMA1,SIPFISACIKLAMA2,SIPFISACIKLAMA3,SIPFISHAZKOD,
SIPFISHAZTAR,SIPFISHAZNOT,SIPFISKONTKOD,SIPFISKONTTAR,SIPFISKONTNOT,SIPFISONAYKOD,SIPFISONAYTAR,
SIPFISONAYNOT,SIPFISKDVORANI,SIPFISKDVVADETAR,SIPFISMALTOP,SIPFISKALINDYTOP,SIPFISKALINDTTOP,SIPFISSATINDTOP,
SIPFISGENINDTOP,SIPFISSATMASTOP,SIPFISGENMASTOP,SIPFISBRUTTOPLAM,SIPFISKDVMATRAHI,SIPFISKDVTUTARI,
SIPFISARATOPLAM,SIPFISKDVALTIINDTOP,SIPFISKDVALTIEKTOP,SIPFISGENTOPLAM,SIPFISDOVTAR,SIPFISDOVKOD,
SIPFISDOVTUR,SIPFISDOVKUR,SIPFISGENDOVTOP,SIPFISSEVNO,SIPFISISYKOD,SIPFISOTVFLAG,SIPFISOTVKDVBLOKAJ,
SIPFISTOPOTV,SIPFISTOPOTUT,SIPFISADRESNO,SIPFISADRES1,SIPFISADRES2,SIPFISADRES3,SIPFISPOSTAKOD,
SIPFISULKE,SIPFISIL,SIPFISILCE,SIPFISVERDAIRE,SIPFISVERHESNO,SIPFISKAPALIFLAG,SIPFISTCKIMLIKNO,
SIPFISTRNTAR,SIPFISTRNREFNO,SIPFISTRNTIPI,SIPFISEFATFLAG,SIPFISEKVERGIINDTOP,SIPFISEKVERGIILVTOP,
SIPFISEKVERGITOP,SIPFISDISTIP,SIPFISDISKOD) VALUES(" & Prm(Con.DateToSting(sip.SIPFISTAR)) & ",
" & Prm(FisRefNo) & "," & Prm(sip.SIPFISTIPI) & "," &
Prm(FisTipApp.SIPGENFTTIP) & "," &
Prm(FisTipApp.SIPGENFTACKAPA) & ",
" & Prm(FisTipApp.SIPGENFTKAYONC) & "," & Prm(sip.SIPFISKAYNAK) & "," & Prm(sip.SIPFISIRSREFNO) & ",
" & Prm(Con.DateToSting(sip.SIPFISIRSTAR)) & "," & Prm(sip.SIPFISIRSFLAG) & "," & Prm(sip.SIPFISFATREFNO) & ",
" & Prm(Con.DateToSting(sip.SIPFISFATTAR)) & "," & Prm(sip.SIPFISFATFLAG) & "," & Prm(sip.SIPFISREZERVFLAG) & ",
" & Prm(sip.SIPFISKARSILAFLAG) & "," & Prm(sip.SIPFISKESINFLAG) & "," & Prm(sip.SIPFISBASFLAG) & ",
" & Prm(sip.SIPFISKDVDAHILFLAG) & "," & Prm(Con.DateToSting(sip.SIPFISTERMINTAR)) & ",
" & Prm(sip.SIPFISTERMINSAAT) & "," & Prm(Con.DateToSting(sip.SIPFISGECERTAR)) & "," & Prm(sip.SIPFISGECERSAAT) & ",
" & Prm(Con.DateToSting(sip.SIPFISKESINTAR)) & "," & Prm(sip.SIPFISKESINSAAT) & ",
" & Prm(Con.DateToSting(sip.SIPFISTESLIMTAR)) & "," & Prm(sip.SIPFISTESLIMFLAG) & ",
" & Prm(Con.DateToSting(sip.SIPFISVADETAR)) & "," & Prm(sip.SIPFISANADEPO) & "," & Prm(sip.SIPFISPARTIKOD) & ",
" & Prm(sip.SIPFISODEMEKOD) & "," & Prm(sip.SIPFISSATKOD) & "," & Prm(sip.SIPFISMASMER) & "," & Prm(sip.SIPFISCARKOD) & ",
" & Prm(sip.SIPFISCARUNVAN) & "," & Prm(sip.SIPFISEVRAKNO1) & "," & Prm(sip.SIPFISEVRAKNO2) & ",
" & Prm(sip.SIPFISEVRAKNO3) & "," & Prm(sip.SIPFISOZKOD1) & "," & Prm(sip.SIPFISOZKOD2) & "," & Prm(sip.SIPFISOZKOD3) & ",
" & Prm(sip.SIPFISACIKLAMA1) & "," & Prm(sip.SIPFISACIKLAMA2) & "," & Prm(sip.SIPFISACIKLAMA3) & ",
" & Prm(sip.SIPFISHAZKOD) & "," & Prm(Con.DateToSting(sip.SIPFISHAZTAR)) & "," & Prm(sip.SIPFISHAZNOT) & ",
" & Prm(sip.SIPFISKONTKOD) & "," & Prm(Con.DateToSting(sip.SIPFISKONTTAR)) & "," & Prm(sip.SIPFISKONTNOT) & ",
" & Prm(sip.SIPFISONAYKOD) & "," & Prm(Con.DateToSting(sip.SIPFISONAYTAR)) & "," & Prm(sip.SIPFISONAYNOT) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISKDVORANI)) & "," & Prm(Con.DateToSting(sip.SIPFISKDVVADETAR)) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISMALTOP)) & "," & Prm(Con.DecimalToSting(sip.SIPFISKALINDYTOP)) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISKALINDTTOP)) & "," & Prm(Con.DecimalToSting(sip.SIPFISSATINDTOP)) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISGENINDTOP)) & "," & Prm(Con.DecimalToSting(sip.SIPFISSATMASTOP)) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISGENMASTOP)) & "," & Prm(Con.DecimalToSting(sip.SIPFISBRUTTOPLAM)) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISKDVMATRAHI)) & "," & Prm(Con.DecimalToSting(sip.SIPFISKDVTUTARI)) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISARATOPLAM)) & "," & Prm(Con.DecimalToSting(sip.SIPFISKDVALTIINDTOP)) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISKDVALTIEKTOP)) & "," & Prm(Con.DecimalToSting(sip.SIPFISGENTOPLAM)) & ",
" & Prm(Con.DateToSting(sip.SIPFISDOVTAR)) & "," & Prm(sip.SIPFISDOVKOD) & "," & Prm(sip.SIPFISDOVTUR) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISDOVKUR)) & "," & Prm(Con.DecimalToSting(sip.SIPFISGENDOVTOP)) & ",
" & Prm(sip.SIPFISSEVNO) & "," & Prm(sip.SIPFISISYKOD) & "," & Prm(sip.SIPFISOTVFLAG) & "," & Prm(sip.SIPFISOTVKDVBLOKAJ) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISTOPOTV)) & "," & Prm(Con.DecimalToSting(sip.SIPFISTOPOTUT)) & ",
" & Prm(sip.SIPFISADRESNO) & "," & Prm(sip.SIPFISADRES1) & "," & Prm(sip.SIPFISADRES2) & "," & Prm(sip.SIPFISADRES3) & ",
" & Prm(sip.SIPFISPOSTAKOD) & "," & Prm(sip.SIPFISULKE) & "," & Prm(sip.SIPFISIL) & "," & Prm(sip.SIPFISILCE) & ",
" & Prm(sip.SIPFISVERDAIRE) & "," & Prm(sip.SIPFISVERHESNO) & "," & Prm(sip.SIPFISKAPALIFLAG) & ",
" & Prm(sip.SIPFISTCKIMLIKNO) & "," & Prm(Con.DateToSting(sip.SIPFISTRNTAR)) & "," & Prm(sip.SIPFISTRNREFNO) & ",
" & Prm(sip.SIPFISTRNTIPI) & "," & Prm(sip.SIPFISEFATFLAG) & "," & Prm(Con.DecimalToSting(sip.SIPFISEKVERGIINDTOP)) & ",
" & Prm(Con.DecimalToSting(sip.SIPFISEKVERGIILVTOP)) & "," & Prm(Con.DecimalToSting(sip.SIPFISEKVERGITOP)) & ",
" & Prm(sip.SIPFISDISTIP) & "," & Prm(sip.SIPFISDISKOD) & ")"

                ' Executes the header insert and clears the parameters, even when execution fails.
                RunCommand()


                ' A positive general discount adds a row with topic 31. Its base is the goods
                ' total minus the line-discount total, and its rate is discount divided by base
                ' times 100. For example, 1000, 100 and 45 give a base of 900 and a rate of 5.00.
                ' A zero base leaves the rate unset. The amount passes through text formatted with
                ' two decimals in the current culture.
                If sip.SIPFISGENINDTOP > 0 Then
                    Dim Ist As New SIPFISTOPLAM
                    Ist.SPTKONU = "31"
                    Ist.SPTBASLIK = "Genel İndirim 1"
                    Ist.SPTTUTAR = sip.SIPFISGENINDTOP.ToString("n2")
                    Ist.SPTMATRAH = sip.SIPFISMALTOP - sip.SIPFISKALINDYTOP
                    If Ist.SPTMATRAH <> 0 Then
                        Ist.SPTORAN = ((sip.SIPFISGENINDTOP / Ist.SPTMATRAH) * 100).ToString("n2")
                    End If
                    SipFisToplam.Add(Ist)
                End If


                ' Builds a second list for address, carrier and driver details, each under its own
                ' fixed topic number. Text fields are added only when they are not Nothing, so an
                ' empty string still produces a row.
                Dim SipFisTop As New List(Of SIPFISTOPLAM)
                If sip.SIPFISFATADR1 IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 85, .SPTACIKLAMA1 = sip.SIPFISFATADR1, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatAdres1)})
                End If
                If sip.SIPFISFATADR2 IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 86, .SPTACIKLAMA1 = sip.SIPFISFATADR2, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatAdres2)})
                End If
                If sip.SIPFISFATADR3 IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 87, .SPTACIKLAMA1 = sip.SIPFISFATADR3, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatAdres3)})
                End If
                If sip.SIPFISFATADRIL IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 89, .SPTACIKLAMA1 = sip.SIPFISFATADRIL, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatIl)})
                End If
                If sip.SIPFISFATADRILCE IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 90, .SPTACIKLAMA1 = sip.SIPFISFATADRILCE, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatIlce)})
                End If
                If sip.SIPFISFATADRULKE IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 88, .SPTACIKLAMA1 = sip.SIPFISFATADRULKE, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatUlke)})
                End If
                If sip.SIPFISFATADRPOSTA IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 91, .SPTACIKLAMA1 = sip.SIPFISFATADRPOSTA, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatPosta)})
                End If
                If sip.SIPFISFATADRTELEFON IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 84, .SPTACIKLAMA1 = sip.SIPFISFATADRTELEFON, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatTelefon)})
                End If
                If sip.SIPFISFATADRYETKILI IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 83, .SPTACIKLAMA1 = sip.SIPFISFATADRYETKILI, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrFatYetkili)})
                End If
                If sip.SIPFISADRSEVKTELEFON IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 82, .SPTACIKLAMA1 = sip.SIPFISADRSEVKTELEFON, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrTelefon)})
                End If
                If sip.SIPFISADRSEVKYETKILI IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 81, .SPTACIKLAMA1 = sip.SIPFISADRSEVKYETKILI, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrYetkili)})
                End If
                ' The export row is always added, whatever the value of SIPFISIHRAC.
                SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 63, .SPTTAMSAYI1 = sip.SIPFISIHRAC, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.IhracKayit)})
                If sip.SIPFISTASKOD IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6757, .SPTACIKLAMA1 = sip.SIPFISTASKOD, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.TasKod)})
                End If
                If sip.SIPFISTASUNVAN IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6417, .SPTACIKLAMA1 = sip.SIPFISTASUNVAN, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.TasUnvan)})
                End If
                ' The identity-type row is always added, like the export and deposit rows.
                SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6418, .SPTTAMSAYI1 = sip.SIPFISVERKIMTIP, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.KimlikTip)})
                If sip.SIPFISVERKIMNO IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6419, .SPTACIKLAMA1 = sip.SIPFISVERKIMNO, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.TcKimlikNoTasiyici)})
                End If

                If sip.SIPFISTESLIMEDEN IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6753, .SPTACIKLAMA1 = sip.SIPFISTESLIMEDEN, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.TeslimEden)})
                End If

                If sip.SIPFISSURUCUKODU IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6758, .SPTACIKLAMA1 = sip.SIPFISSURUCUKODU, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.SurucuKodu)})
                End If
                If sip.SIPFISSURUCUADI IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6421, .SPTACIKLAMA1 = sip.SIPFISSURUCUADI, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.SurucuAdi)})
                End If
                If sip.SIPFISSURUCUSOYADI IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6422, .SPTACIKLAMA1 = sip.SIPFISSURUCUSOYADI, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.SurucuSoyadi)})
                End If
                If sip.SIPFISSURUCUTCNO IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6423, .SPTACIKLAMA1 = sip.SIPFISSURUCUTCNO, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.TCKimlikNo)})
                End If
                ' The deposit row is always added, carrying the amount and its currency code.
                SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6759, .SPTTUTAR = sip.SIPFISKAPORA, .SPTACIKLAMA1 = sip.SIPFISKAPORADOVKOD, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.Kapora)})
                If sip.SIPFISARACPLAKA IsNot Nothing Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 6424, .SPTACIKLAMA1 = sip.SIPFISARACPLAKA, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AracPlaka)})
                End If
                ' IsDBNull is true only for DBNull.Value, so any other value, zero included, adds
                ' the address-number row.
                If IsDBNull(sip.SIPFISFATADRNO) = False Then
                    SipFisTop.Add(New SIPFISTOPLAM With {.SPTKONU = 80, .SPTTAMSAYI1 = sip.SIPFISFATADRNO, .SPTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipFisTopKonu.AdrTipNo)})
                End If
                ' The detail list is written before the computed totals. Each row takes its date,
                ' reference, flags, account and document numbers from the header.
                CreateFisToplam(SipFisTop, sip)
                CreateFisToplam(SipFisToplam, sip)

                ' Logs the document under the current user code and the reference number.
                General.SetSirketLog(Enums.Moduller.Siparis, KulKod, FisRefNo, "", Enums.Eta.SirlogKytTipi.Fis, Enums.Eta.SirlogKonu.Fis)

                ' The reference counter advances only here, after the header, lines and summary
                ' rows are written. If an earlier step throws, the drawn number is not stored
                ' back.
                If RefnoYeni = True Then
                    General.SetEtaRefNo(Enums.Moduller.Siparis, FisRefNo)
                End If

                ' A non-empty SIPFISYETKILI replaces the description row of type 1 for this
                ' reference: the old row is deleted, then the new one is inserted. Nothing
                ' compares equal to "" in Visual Basic, so Nothing skips this step.
                If sip.SIPFISYETKILI <> "" Then
                    Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..ACIKLAMALAR WHERE ACIKREFNO='" & FisRefNo & "' AND ACIKTIP=1"
                    Command.ExecuteNonQuery()
                    ' Clears any parameters left on the command, so the description insert starts
                    ' numbering at @p0.
                    Command.Parameters.Clear()
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..ACIKLAMALAR VALUES(" & Prm(Enums.Moduller.Siparis) & ",1,1,''," & Prm(FisRefNo) & ",1," & Prm(sip.SIPFISYETKILI) & ")"
                    RunCommand()
                End If

                ' Stock properties are written for this order alone, by wrapping it in a one-item
                ' list.
                If Not sip.SIPHAROZELLIK Is Nothing Then
                    CreateStokOzellik(New List(Of SIPFIS) From {sip})
                End If

                Sonuc.Add(New Result With {.RefNo = FisRefNo, .EvrakNo = FisEvrakNo})
            Next

            Return Sonuc
        Catch ex As Exception
            ' Wraps the failure in a plain Exception that carries the message and stack trace as
            ' text. The original exception type and inner exception are not kept.
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Inserts one SIPFISTOPLAM row per item; an empty list writes nothing. Date, reference, type,
    ''' flags, source, VAT-included flag, account, document numbers, due date and e-invoice flag
    ''' come from the header. SPTIADEFLAG is always 0, and topic, heading, amounts, rates, currency
    ''' and extra values come from the row.
    ''' </summary>
    Public Sub CreateFisToplam(Toplam As List(Of SIPFISTOPLAM), Fis As SIPFIS)
        Try
            For Each Top As SIPFISTOPLAM In Toplam
                ' Clearing per row keeps each insert's names at @p0 through @p33, matching its 34
                ' columns.
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..SIPFISTOPLAM(
/*1*/SPTTAR,SPTREFNO,SPTTIPI,
/*2*/SPTGCFLAG,SPTKAYONC,SPTAKFLAG,
/*3*/SPTKAYNAK,SPTIADEFLAG,SPTKDVDAHILFLAG,
/*4*/SPTCARKOD,SPTEVRAKNO1,SPTEVRAKNO2,
/*5*/SPTEVRAKNO3,SPTKONU,SPTBASLIK,
/*6*/SPTTUTAR,SPTONCELIK,SPTFORMUL,
/*7*/SPTMATRAH,SPTORAN,SPTKDVORAN,
/*8*/SPTDOVKOD,SPTDOVTUR,SPTDOVTUTAR,
/*9*/SPTVADETAR,SPTTAMSAYI1,SPTTAMSAYI2,
/*10*/SPTTAMSAYI3,SPTKOSUL,SPTACIKLAMA1,
/*11*/SPTSAYI1,SPTVADESAYI,SPTKARTKOD,
/*12*/SPTEFATFLAG) 
VALUES(
/*1*/" & Prm(Con.DateToSting(Fis.SIPFISTAR)) & "," & Prm(Fis.SIPFISREFNO) & "," & Prm(Fis.SIPFISTIPI) & ",
/*2*/" & Prm(Fis.SIPFISGCFLAG) & "," & Prm(Fis.SIPFISKAYONC) & "," & Prm(Fis.SIPFISAKFLAG) & ",
/*3*/" & Prm(Fis.SIPFISKAYNAK) & "," & Prm(0) & "," & Prm(Fis.SIPFISKDVDAHILFLAG) & ",
/*4*/" & Prm(Fis.SIPFISCARKOD) & "," & Prm(Fis.SIPFISEVRAKNO1) & "," & Prm(Fis.SIPFISEVRAKNO2) & ",
/*5*/" & Prm(Fis.SIPFISEVRAKNO3) & "," & Prm(Top.SPTKONU) & "," & Prm(Top.SPTBASLIK) & ",
/*6*/" & Prm(Con.DecimalToSting(Top.SPTTUTAR)) & "," & Prm(Top.SPTONCELIK) & "," & Prm(Top.SPTFORMUL) & ",
/*7*/" & Prm(Con.DecimalToSting(Top.SPTMATRAH)) & "," & Prm(Con.DecimalToSting(Top.SPTORAN)) & "," & Prm(Con.DecimalToSting(Top.SPTKDVORAN)) & ",
/*8*/" & Prm(Top.SPTDOVKOD) & "," & Prm(Top.SPTDOVTUR) & "," & Prm(Con.DecimalToSting(Top.SPTDOVTUTAR)) & ",
/*9*/" & Prm(Con.DateToSting(Fis.SIPFISVADETAR)) & "," & Prm(Top.SPTTAMSAYI1) & "," & Prm(Top.SPTTAMSAYI2) & ",
/*10*/" & Prm(Top.SPTTAMSAYI3) & "," & Prm(Top.SPTKOSUL) & "," & Prm(Top.SPTACIKLAMA1) & ",
/*11*/" & Prm(Con.DecimalToSting(Top.SPTSAYI1)) & "," & Prm(Top.SPTVADESAYI) & "," & Prm(Top.SPTKARTKOD) & ",
/*12*/" & Prm(Fis.SIPFISEFATFLAG) & ")"

                RunCommand()
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Gives the number-series value used for tracking numbers. Direction 1 reads the setting with
    ''' subject 8 and direction 2 reads subject 9, each from SABITLER first and from TSABITLER when
    ''' SABITLER has no row. Any other direction, or no row in either table, returns 0.
    ''' </summary>
    Function Takip(command As SqlClient.SqlCommand, GcFlag As Integer) As Integer
        Try
            Dim Sonuc As Integer = 0
            Dim reader As SqlClient.SqlDataReader = Nothing
            ' Only a Closed connection is opened here; any other state is used as it is.
            If command.Connection.State = ConnectionState.Closed Then
                command.Connection.Open()
            End If
            If GcFlag = 1 Then
                command.CommandText = "select TOP 1 SABITINT from " & Islemler.SirketName & "..SABITLER WITH(NOLOCK) 
WHERE SABITMODUL='" & Enums.Moduller.Siparis & "' AND SABITKONU=8"
                reader = command.ExecuteReader()
                If reader.Read Then
                    ' The value goes through text and is converted implicitly to Integer. A NULL
                    ' value gives empty text, which does not convert.
                    Sonuc = reader.Item("SABITINT").ToString
                Else
                    ' The first reader is closed before the same command runs the second query,
                    ' since the command cannot start another reader while one is open on its
                    ' connection.
                    reader.Close()
                    command.CommandText = "select TOP 1 SABITINT from " & Islemler.SirketName & "..TSABITLER WITH(NOLOCK) 
WHERE SABITMODUL='" & Enums.Moduller.Siparis & "' AND SABITKONU=8"
                    reader = command.ExecuteReader()
                    If reader.Read Then
                        Sonuc = reader.Item("SABITINT").ToString
                    End If
                End If
                reader.Close()
            ElseIf GcFlag = 2 Then
                command.CommandText = "select TOP 1 SABITINT from " & Islemler.SirketName & "..SABITLER WITH(NOLOCK) 
WHERE SABITMODUL='" & Enums.Moduller.Siparis & "' AND SABITKONU=9"
                reader = command.ExecuteReader()
                If reader.Read Then
                    Sonuc = reader.Item("SABITINT").ToString
                Else
                    reader.Close()
                    command.CommandText = "select TOP 1 SABITINT from " & Islemler.SirketName & "..TSABITLER WITH(NOLOCK) 
WHERE SABITMODUL='" & Enums.Moduller.Siparis & "' AND SABITKONU=9"
                    reader = command.ExecuteReader()
                    If reader.Read Then
                        Sonuc = reader.Item("SABITINT").ToString
                    Else

                    End If
                End If
                reader.Close()
            End If
            Return Sonuc
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Tracking numbers come from the document number series that Takip picks by the line's
    ''' direction flag. A line that already has a tracking number, or whose code type is 3, keeps
    ''' its own value. The value is written back to the line, so the insert, the Mizan call and
    ''' CreateHarToplam all see the same number.
    ''' </summary>
    Public Sub CreateHareket(hareket As SIPHAR)
        Try
            Dim DepoKod As String = hareket.SIPHARDEPOKOD
            Dim TakipNo As String = hareket.SIPHARTAKIPNO
            If TakipNo = "" And hareket.SIPHARKODTIP <> 3 Then
                TakipNo = General.GetEtaEvrakNo(Enums.Moduller.Siparis, Takip(Command, hareket.SIPHARGCFLAG), Command)
            End If
            hareket.SIPHARTAKIPNO = TakipNo
            Command.Parameters.Clear()
            ' The values follow the column list in order, and the depot and tracking number come
            ' from the local copies taken above.
            Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..SIPHAR(SIPHARTAR,SIPHARREFNO,SIPHARTIPI,SIPHARGCFLAG,SIPHARAKFLAG,
SIPHARKAYONC,SIPHARKAYNAK,SIPHARCARKOD,SIPHAREVRAKNO,SIPHARSIRANO,SIPHARKODTIP,SIPHARSTKKOD,SIPHARSTKCINS,
SIPHARSTKBRM,SIPHARDEPOKOD,SIPHARBARKOD,SIPHAROZDESKOD,SIPHARBENZERKOD,SIPHARMIKTAR,SIPHARMIKTAR2,SIPHARMIKTAR3,
SIPHARMIKTAR4,SIPHARMIKTAR5,SIPHARFIYTIP,SIPHARFIYAT,SIPHARTUTAR,SIPHARDOVKOD,SIPHARDOVTUR,SIPHARDOVTUTAR,SIPHAROZKOD,
SIPHARACIKLAMA,SIPHARKDVYUZ,SIPHARISKYUZ1,SIPHARISKYUZ2,SIPHARISKYUZ3,SIPHARISKYUZ4,SIPHARISKYUZ5,
SIPHARISKYTUT1,SIPHARISKYTUT2,SIPHARISKYTUT3,SIPHARISKYTUT4,SIPHARISKYTUT5,SIPHARISKGTUT1,SIPHARISKGTUT2,SIPHARISKGTUT3,SIPHARISKGTUT4,SIPHARISKGTUT5,
SIPHARDIGERIND,SIPHARTOPLAMIND,SIPHARKDVMATRAH,SIPHARKDVTUTAR,SIPHARTOPLAMTUT,SIPHARVADETAR,
SIPHARACIKLAMA1,SIPHARACIKLAMA2,SIPHARACIKLAMA3,SIPHARPARTINO,SIPHARMASMER,SIPHARSERINO1,SIPHARSERINO2,
SIPHARRB1,SIPHARRB2,SIPHARRB3,SIPHARRB4,SIPHARRB5,SIPHARSATKOD,SIPHARODEMEKOD,SIPHARTOPLAMMAS,SIPHARNETTUTAR,
SIPHARNETFIYAT,SIPHARTERMINTAR,SIPHARREZERVFLAG,SIPHARKARSILAFLAG,SIPHARTAKIPNO,SIPHARTESFLAG,SIPHARTESSONTAR,
SIPHARTESMIKTAR,SIPHARTESMIKTAR2,SIPHARTESMIKTAR3,SIPHARTESMIKTAR4,SIPHARTESMIKTAR5,
SIPHARKALMIKTAR,SIPHARKALMIKTAR2,SIPHARKALMIKTAR3,SIPHARKALMIKTAR4,SIPHARKALMIKTAR5,SIPHAROTVMATRAH,
SIPHAROTVORAN,SIPHAROTVFIYAT,SIPHARTOPOTV,SIPHAROTVTUTAR,SIPHARDOVFIYAT,SIPHAREBTEN,SIPHAREBTBOY,SIPHAREBTYUK,
SIPHAREBTHCM,SIPHAREBTAGR,SIPHAREKCHAR1,SIPHAREKCHAR2,SIPHAREKINT1,SIPHAREKINT2,SIPHAREKDATE1,SIPHAREKDATE2,
SIPHAREKTUT1,SIPHAREKTUT2,SIPHAREKMIK1,SIPHAREKMIK2,SIPHAREKDOVTUT1,SIPHAREKDOVTUT2,SIPHAREKORAN1,SIPHAREKORAN2,
SIPHARDOVKUR,SIPHAREFATFLAG,SIPHAROTVVERKOD,SIPHAREKVERGI,SIPHARDISTIP,SIPHARDISKOD) 
VALUES(" & Prm(Con.DateToSting(hareket.SIPHARTAR)) & "," & Prm(hareket.SIPHARREFNO) & ",
" & Prm(hareket.SIPHARTIPI) & ",
" & Prm(hareket.SIPHARGCFLAG) & "," & Prm(hareket.SIPHARAKFLAG) & "," & Prm(hareket.SIPHARKAYONC) & "," & Prm(hareket.SIPHARKAYNAK) & ",
" & Prm(hareket.SIPHARCARKOD) & "," & Prm(hareket.SIPHAREVRAKNO) & "," & Prm(hareket.SIPHARSIRANO) & "," & Prm(hareket.SIPHARKODTIP) & ",
" & Prm(hareket.SIPHARSTKKOD) & "," & Prm(hareket.SIPHARSTKCINS) & "," & Prm(hareket.SIPHARSTKBRM) & "," & Prm(DepoKod) & ",
" & Prm(hareket.SIPHARBARKOD) & "," & Prm(hareket.SIPHAROZDESKOD) & "," & Prm(hareket.SIPHARBENZERKOD) & "," & Prm(Con.DecimalToSting(hareket.SIPHARMIKTAR)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARMIKTAR2)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARMIKTAR3)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARMIKTAR4)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARMIKTAR5)) & ",
" & Prm(hareket.SIPHARFIYTIP) & "," & Prm(Con.DecimalToSting(hareket.SIPHARFIYAT)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARTUTAR)) & ",
" & Prm(hareket.SIPHARDOVKOD) & "," & Prm(hareket.SIPHARDOVTUR) & "," & Prm(Con.DecimalToSting(hareket.SIPHARDOVTUTAR)) & "," & Prm(hareket.SIPHAROZKOD) & ",
" & Prm(hareket.SIPHARACIKLAMA) & "," & Prm(Con.DecimalToSting(hareket.SIPHARKDVYUZ)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKYUZ1)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARISKYUZ2)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKYUZ3)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKYUZ4)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARISKYUZ5)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKYTUT1)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKYTUT2)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARISKYTUT3)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKYTUT4)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKYTUT5)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARISKGTUT1)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKGTUT2)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKGTUT3)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARISKGTUT4)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARISKGTUT5)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARDIGERIND)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARTOPLAMIND)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARKDVMATRAH)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARKDVTUTAR)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARTOPLAMTUT)) & "," & Prm(Con.DateToSting(hareket.SIPHARVADETAR)) & "," & Prm(hareket.SIPHARACIKLAMA1) & "," & Prm(hareket.SIPHARACIKLAMA2) & ",
" & Prm(hareket.SIPHARACIKLAMA3) & "," & Prm(hareket.SIPHARPARTINO) & "," & Prm(hareket.SIPHARMASMER) & "," & Prm(hareket.SIPHARSERINO1) & "," & Prm(hareket.SIPHARSERINO2) & ",
" & Prm(hareket.SIPHARRB1) & "," & Prm(hareket.SIPHARRB2) & "," & Prm(hareket.SIPHARRB3) & "," & Prm(hareket.SIPHARRB4) & "," & Prm(hareket.SIPHARRB5) & ",
" & Prm(hareket.SIPHARSATKOD) & "," & Prm(hareket.SIPHARODEMEKOD) & "," & Prm(Con.DecimalToSting(hareket.SIPHARTOPLAMMAS)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARNETTUTAR)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARNETFIYAT)) & ",
" & Prm(Con.DateToSting(hareket.SIPHARTERMINTAR)) & "," & Prm(hareket.SIPHARREZERVFLAG) & "," & Prm(hareket.SIPHARKARSILAFLAG) & ",
" & Prm(TakipNo) & "," & Prm(hareket.SIPHARTESFLAG) & "," & Prm(Con.DateToSting(hareket.SIPHARTESSONTAR)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARTESMIKTAR)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARTESMIKTAR2)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARTESMIKTAR3)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARTESMIKTAR4)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARTESMIKTAR5)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARKALMIKTAR)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARKALMIKTAR2)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARKALMIKTAR3)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARKALMIKTAR4)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARKALMIKTAR5)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHAROTVMATRAH)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAROTVORAN)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAROTVFIYAT)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHARTOPOTV)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAROTVTUTAR)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARDOVFIYAT)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHAREBTEN)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAREBTBOY)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAREBTYUK)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHAREBTHCM)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAREBTAGR)) & "," & Prm(hareket.SIPHAREKCHAR1) & "," & Prm(hareket.SIPHAREKCHAR2) & ",
" & Prm(hareket.SIPHAREKINT1) & "," & Prm(hareket.SIPHAREKINT2) & "," & Prm(Con.DateToSting(hareket.SIPHAREKDATE1)) & "," & Prm(Con.DateToSting(hareket.SIPHAREKDATE2)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHAREKTUT1)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAREKTUT2)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAREKMIK1)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHAREKMIK2)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAREKDOVTUT1)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAREKDOVTUT2)) & ",
" & Prm(Con.DecimalToSting(hareket.SIPHAREKORAN1)) & "," & Prm(Con.DecimalToSting(hareket.SIPHAREKORAN2)) & "," & Prm(Con.DecimalToSting(hareket.SIPHARDOVKUR)) & ",
" & Prm(hareket.SIPHAREFATFLAG) & "," & Prm(hareket.SIPHAROTVVERKOD) & "," & Prm(hareket.SIPHAREKVERGI) & "," & Prm(hareket.SIPHARDISTIP) & "," & Prm(hareket.SIPHARDISKOD) & ")"


            RunCommand()
            ' Called with the line's tracking number after the line row has been inserted.
            ' DeleteSipHar makes the same call after lines are deleted.
            Mizan.Siparis(hareket.SIPHARTAKIPNO, Islemler.SirketName)
            Dim Toplams As New List(Of TSIPHARTOPLAM)
            ' Per-line extra values each get a fixed topic: package count 2, first-sample approval
            ' 4, package type 1 and brand 5.
            If hareket.SIPHARAMBALAJMIK <> 0 Then
                Toplams.Add(New TSIPHARTOPLAM With {.SHTKONU = 2, .SHTSAYI1 = hareket.SIPHARAMBALAJMIK, .SHTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipHarTopKonu.AmbalajAdedi)})
            End If
            If hareket.SIPHARNUMUNEONAY <> 0 Then
                Toplams.Add(New TSIPHARTOPLAM With {.SHTKONU = 4, .SHTSAYI1 = hareket.SIPHARNUMUNEONAY, .SHTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipHarTopKonu.IlkNumuneOnay)})
            End If
            If hareket.SIPHARAMBALAJ IsNot Nothing Then
                Toplams.Add(New TSIPHARTOPLAM With {.SHTKONU = 1, .SHTACIKLAMA1 = hareket.SIPHARAMBALAJ, .SHTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipHarTopKonu.AmbalajTuru)})
            End If
            If hareket.SIPHARMARKA IsNot Nothing Then
                Toplams.Add(New TSIPHARTOPLAM With {.SHTKONU = 5, .SHTACIKLAMA1 = hareket.SIPHARMARKA, .SHTBASLIK = Con.EnumToDescriptionStr(Enums.Eta.SipHarTopKonu.Marka)})
            End If
            ' The list is written only when at least one value is non-empty or non-zero. For
            ' example, a package type of "" with all other values unset adds a row to the list
            ' (since "" is not Nothing), but nothing is written.
            If hareket.SIPHARAMBALAJ <> "" Or hareket.SIPHARMARKA <> "" Or hareket.SIPHARAMBALAJMIK <> 0 Or hareket.SIPHARNUMUNEONAY <> 0 Then
                CreateHarToplam(Toplams, hareket)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the stock property rows stored under this reference for the order module.
    ''' </summary>
    Public Sub DeleteStokOzellik(refno As Integer)
        Try
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TSTKHAROZELLIK WHERE STKFISID='" & refno & "' AND STKMODUL='" & Enums.Moduller.Siparis & "' "
            Command.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Each property is inserted once for every line whose stock code matches it. A code on two
    ''' lines is written twice, and a code on no line is not written. The outer loop stops at the
    ''' first order whose property list is Nothing, so later orders in the list are not processed.
    ''' </summary>
    Public Sub CreateStokOzellik(SipFis As List(Of SIPFIS))
        Try

            For Each Fis In SipFis
                If Not Fis.SIPHAROZELLIK Is Nothing Then
                    For j = 0 To Fis.SIPHAROZELLIK.Count - 1
                        Dim StokKod As String = Fis.SIPHAROZELLIK(j).STKHAROZSTKKOD
                        For i As Integer = 0 To Fis.SIPHAREKET.Count - 1
                            If Fis.SIPHAREKET(i).SIPHARSTKKOD = StokKod Then
                                Command.Parameters.Clear()
                                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TSTKHAROZELLIK(STKFISID,STKHAROZSTKKOD,STKHAROZELLIK,STKHARDEGER,STKHARDEGER2,STKHARDEGER3,STKHARDEGER4,STKHARDEGER5,STKMODUL)
                    VALUES(" & Prm(Fis.SIPFISREFNO) & "," & Prm(Fis.SIPHAROZELLIK(j).STKHAROZSTKKOD) & ",
                    " & Prm(Fis.SIPHAROZELLIK(j).STKHAROZELLIK) & "," & Prm(Fis.SIPHAROZELLIK(j).STKHARDEGER) & "," & Prm(Fis.SIPHAROZELLIK(j).STKHARDEGER2) & ",
                    " & Prm(Fis.SIPHAROZELLIK(j).STKHARDEGER3) & "," & Prm(Fis.SIPHAROZELLIK(j).STKHARDEGER4) & "," & Prm(Fis.SIPHAROZELLIK(j).STKHARDEGER5) & ",
                    " & Prm(Enums.Moduller.Siparis) & ")"
                                RunCommand()
                            End If
                        Next
                    Next
                Else
                    Exit For
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the header, then the lines (recalculating through Mizan when requested), header
    ''' summary rows, stock properties, per-line summary rows, optionally the linked quotation
    ''' state, and finally the log entry. CreateSiparis calls this with Mizan recalculation and
    ''' without quotation rollback before it rewrites a reference.
    ''' </summary>
    Public Sub DeleteSipFis(RefNo As Integer, MizanKontrol As Boolean, TeklifGeriAl As Boolean)
        Try
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..SIPFIS WHERE SIPFISREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()
            DeleteSipHar(RefNo, MizanKontrol)
            DeleteSipFisToplam(RefNo)
            DeleteStokOzellik(RefNo)
            DeleteHarToplam(RefNo)
            If TeklifGeriAl = True Then
                ' Quotation rollback also needs one of the two module flags in the first
                ' configuration entry.
                If Islemler.Config(0).MdlTeklif = True Or Islemler.Config(0).MdlSatisSonrasiDestekTeklif = True Then
                    DeleteAktTeklif(RefNo)
                End If
            End If
            General.DeleteSirketLog(Enums.Moduller.Siparis, RefNo, "", Enums.Eta.SirlogKytTipi.Fis, Enums.Eta.SirlogKonu.Fis)
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Joins the company's order types with the master's general types and keeps approved types
    ''' only. A flag of 0 disables its filter, because the CASE then compares the column with
    ''' itself. For example, _GcFlag 0 and _AkFlag 2 return types of every direction whose
    ''' open/close flag is 2. Enum values enter the SQL as their numbers.
    ''' </summary>
    Public Function GetFisTipList(_GcFlag As Enums.Eta.Gcflag, _AkFlag As Enums.Eta.AkFlag) As List(Of Models.MdlFisTip.SiparisWithGenel)
        Try

            Command.CommandText = "select * from " & Islemler.SirketName & "..SIPFISTIP INNER JOIN " & MasterName & "..SIPGENFISTIP ON SIPFTNO= SIPGENFISTIP.SIPGENFTNO
where SIPFTONAY=1 and SIPGENFTTIP=case when " & _GcFlag & "=0 then SIPGENFTTIP ELSE " & _GcFlag & " END
and SIPGENFTACKAPA=case when " & _AkFlag & "=0 then SIPGENFTACKAPA ELSE " & _AkFlag & " END"
            Dim dt As New DataTable
            Dim da As New SqlClient.SqlDataAdapter(Command)
            da.Fill(dt)
            Dim ListFisTip As New List(Of Models.MdlFisTip.SiparisWithGenel)
            ' Columns read with ToString turn NULL into empty text; the others are converted
            ' directly to the property types.
            For Each row As DataRow In dt.Rows
                Dim Siparis As New Models.MdlFisTip.Siparis With {
                .SIPFTMODUL = row("SIPFTMODUL"),
                .SIPFTNO = row("SIPFTNO"),
                .SIPFTKOD = row("SIPFTKOD").ToString,
                .SIPFTACIKLAMA = row("SIPFTACIKLAMA").ToString,
                .SIPFTONAY = row("SIPFTONAY"),
                .SIPFTEVRAKNO = row("SIPFTEVRAKNO"),
                .SIPFTDIZDOS = row("SIPFTDIZDOS").ToString,
                .SIPFTIRSFTNO = row("SIPFTIRSFTNO"),
                .SIPFTFATFTNO = row("SIPFTFATFTNO"),
                .SIPFTKDVDAHIL = row("SIPFTKDVDAHIL"),
                .SIPFTMAXSATIR = row("SIPFTMAXSATIR"),
                .SIPFTOTVFLAG = row("SIPFTOTVFLAG"),
                .SIPFTKDVOTVBLOKAJ = row("SIPFTKDVOTVBLOKAJ"),
                .SIPFTREZERVAYIR = row("SIPFTREZERVAYIR"),
                .SIPFTTESLIMKARSILA = row("SIPFTTESLIMKARSILA"),
                .SIPFTKESINSIP = row("SIPFTKESINSIP"),
                .SIPFTKAPALISIP = row("SIPFTKAPALISIP"),
                .SIPFTEEVRAKNO = row("SIPFTEEVRAKNO")
                    }
                Dim Genel As New Models.MdlFisTip.SiparisGenel With {
                        .SIPGENFTNO = row("SIPGENFTNO"),
                        .SIPGENFTKOD = row("SIPGENFTKOD").ToString,
                        .SIPGENFTACIKLAMA = row("SIPGENFTACIKLAMA").ToString,
                        .SIPGENFTKAYONC = row("SIPGENFTKAYONC"),
                        .SIPGENFTTIP = row("SIPGENFTTIP"),
                        .SIPGENFTACKAPA = row("SIPGENFTACKAPA")
                        }
                ListFisTip.Add(New Models.MdlFisTip.SiparisWithGenel With {.Siparis = Siparis, .SiparisGenel = Genel})
            Next

            Return ListFisTip
        Catch ex As Exception
            ' Rethrows the original exception with its stack intact, unlike the wrapping used
            ' elsewhere in this class.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Rolls back the quotation linked to this order. It deletes the quotation's approval rows,
    ''' sets its order reference back to '0', and deletes the activity row and activity info row
    ''' with the highest sequence number. With no linked quotation, ExecuteScalar gives Nothing,
    ''' which equals "", so nothing changes.
    ''' </summary>
    Public Sub DeleteAktTeklif(Refno As Integer)
        Try
            Dim TeklifRefno As String = ""
            Command.CommandText = "SELECT TOP 1 TEKFISID FROM " & Islemler.SirketName & "..TTEKFIS WHERE TEKFISSIPREFNO='" & Refno & "'"
            TeklifRefno = Command.ExecuteScalar
            If TeklifRefno <> "" Then
                ' Each RunCommand clears the parameters, so each following statement numbers its
                ' own parameters from @p0. The two subqueries bind the same value twice, as @p0
                ' and @p1.
                Command.Parameters.Clear()
                Command.CommandText = "DELETE FROM  " & Islemler.SirketName & "..TTEKFISONAY WHERE TEKFISONAYREFNO=" & Prm(TeklifRefno)
                RunCommand()
                Command.CommandText = "UPDATE " & Islemler.SirketName & "..TTEKFIS SET TEKFISSIPREFNO='0'  WHERE TEKFISID=" & Prm(TeklifRefno) & " "
                RunCommand()
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TEKAKT
                                            WHERE TEKAKTREFNO = " & Prm(TeklifRefno) & " AND TEKAKTSIRANO = (
                                            SELECT MAX(TEKAKTSIRANO)
                                            FROM " & Islemler.SirketName & "..TEKAKT
                                            WHERE TEKAKTREFNO = " & Prm(TeklifRefno) & ")"
                RunCommand()
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TEKAKTILG
                                            WHERE TEKAKTILGREFNO = " & Prm(TeklifRefno) & " AND TEKAKTILGSIRANO = (
                                            SELECT MAX(TEKAKTILGSIRANO)
                                            FROM " & Islemler.SirketName & "..TEKAKTILG
                                            WHERE TEKAKTILGREFNO = " & Prm(TeklifRefno) & ")"
                RunCommand()
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Tracking numbers are gathered before the delete, because the rows that hold them are gone
    ''' afterwards. After the delete, Mizan.Siparis runs once for each distinct tracking number.
    ''' Without MizanKontrol, only the delete runs.
    ''' </summary>
    Public Sub DeleteSipHar(RefNo As Integer, MizanKontrol As Boolean)
        Try
            Dim dt As DataTable
            If MizanKontrol = True Then
                Command.CommandText = "select SIPHARTAKIPNO from " & Islemler.SirketName & "..SIPHAR WHERE SIPHARREFNO='" & RefNo & "' GROUP BY SIPHARTAKIPNO"
                Dim da As New SqlClient.SqlDataAdapter(Command)
                dt = New DataTable
                da.Fill(dt)
            End If
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..SIPHAR WHERE SIPHARREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()
            If MizanKontrol = True Then
                If dt.Rows.Count <> 0 Then
                    For d As Integer = 0 To dt.Rows.Count - 1
                        Mizan.Siparis(dt(d)(0).ToString, Islemler.SirketName)
                    Next
                End If
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Removes every header summary row stored under this reference.
    ''' </summary>
    Public Sub DeleteSipFisToplam(RefNo As Integer)
        Try
            Command.CommandText = "delete from " & Islemler.SirketName & "..SIPFISTOPLAM WHERE SPTREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Removes every per-line summary row stored under this reference.
    ''' </summary>
    Public Sub DeleteHarToplam(RefNo As Integer)
        Try
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TSIPHARTOPLAM WHERE SHTREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts one TSIPHARTOPLAM row per item. SHTTIPI takes the line's row number, SHTEVRAKNO2 the
    ''' tracking number, SHTVADETAR the line's due date, SHTKARTKOD the stock code, and the currency
    ''' fields come from the line. The remaining fields come from the item.
    ''' </summary>
    Public Sub CreateHarToplam(Toplam As List(Of TSIPHARTOPLAM), Hareket As SIPHAR)
        Try
            For Each Top As TSIPHARTOPLAM In Toplam


                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TSIPHARTOPLAM(SHTTAR,SHTREFNO,SHTTIPI,SHTGCFLAG,SHTKAYONC,SHTAKFLAG,SHTKAYNAK,
SHTIADEFLAG,SHTKDVDAHILFLAG,SHTCARKOD,SHTEVRAKNO1,SHTEVRAKNO2,SHTEVRAKNO3,SHTKONU,SHTBASLIK,SHTTUTAR,SHTONCELIK,SHTFORMUL,
SHTMATRAH,SHTORAN,SHTKDVORAN,SHTDOVKOD,SHTDOVTUR,SHTDOVTUTAR,SHTVADETAR,SHTTAMSAYI1,SHTTAMSAYI2,SHTTAMSAYI3,SHTKOSUL,SHTACIKLAMA1,
SHTSAYI1,SHTVADESAYI,SHTKARTKOD,SHTEFATFLAG) VALUES(" & Prm(Con.DateToSting(Hareket.SIPHARTAR)) & "," & Prm(Hareket.SIPHARREFNO) & ",
" & Prm(Hareket.SIPHARSIRANO) & ",
" & Prm(Hareket.SIPHARGCFLAG) & ",
" & Prm(Hareket.SIPHARKAYONC) & "," & Prm(Hareket.SIPHARAKFLAG) & "," & Prm(Hareket.SIPHARKAYNAK) & "," & Prm(Top.SHTIADEFLAG) & ",
" & Prm(Top.SHTKDVDAHILFLAG) & "," & Prm(Hareket.SIPHARCARKOD) & "," & Prm(Hareket.SIPHAREVRAKNO) & "," & Prm(Hareket.SIPHARTAKIPNO) & ",
" & Prm(Top.SHTEVRAKNO3) & "," & Prm(Top.SHTKONU) & "," & Prm(Top.SHTBASLIK) & "," & Prm(Con.DecimalToSting(Top.SHTTUTAR)) & ",
" & Prm(Top.SHTONCELIK) & "," & Prm(Top.SHTFORMUL) & "," & Prm(Con.DecimalToSting(Top.SHTMATRAH)) & "," & Prm(Con.DecimalToSting(Top.SHTORAN)) & ",
" & Prm(Con.DecimalToSting(Top.SHTKDVORAN)) & "," & Prm(Hareket.SIPHARDOVKOD) & "," & Prm(Hareket.SIPHARDOVTUR) & ",
" & Prm(Con.DecimalToSting(Hareket.SIPHARDOVTUTAR)) & "," & Prm(Con.DateToSting(Hareket.SIPHARTERMINTAR)) & "," & Prm(Top.SHTTAMSAYI1) & "," & Prm(Top.SHTTAMSAYI2) & ",
" & Prm(Top.SHTTAMSAYI3) & "," & Prm(Top.SHTKOSUL) & "," & Prm(Top.SHTACIKLAMA1) & "," & Prm(Con.DecimalToSting(Top.SHTSAYI1)) & "," & Prm(Top.SHTVADESAYI) & ",
" & Prm(Hareket.SIPHARSTKKOD) & "," & Prm(Hareket.SIPHAREFATFLAG) & ")"
                RunCommand()
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
    Private Function Prm(value As Object) As String
        Dim Name As String = "@p" & Command.Parameters.Count
        Dim Text As String = If(value Is Nothing OrElse TypeOf value Is DBNull, "", CStr(value))
        Command.Parameters.AddWithValue(Name, If(Text, ""))
        Return Name
    End Function
    ''' <summary>
    ''' The Finally block clears the parameters even when execution throws, so a failed statement
    ''' leaves nothing behind for the next one.
    ''' </summary>
    Private Sub RunCommand()
        Try
            Command.ExecuteNonQuery()
        Finally
            Command.Parameters.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' One instance per order is returned by CreateSiparis, holding the reference and document
    ''' numbers used.
    ''' </summary>
    Public Class Result
        Public Property RefNo As Integer
        Public Property EvrakNo As String
    End Class
End Class
End Namespace
