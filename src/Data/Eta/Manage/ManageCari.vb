Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Models.ModelCariGrup
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Enums.Eta
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Editors

Namespace Data.Eta.Manage
    ''' <summary>
    ''' Account vouchers (CARFIS header, CARHAR lines). Every method shares one SqlCommand and
    ''' overwrites its text and parameters, so calls on one instance must not overlap. Table names
    ''' are prefixed with Islemler.SirketName as it stands at call time. Results are the Manage
    ''' namespace's IResult, which the callers read.
    ''' </summary>
    Public Class ManageCari
        Inherits ModelCariGrup
        Private Command As SqlCommand
        Private MasterName As String
        Private KulKod As String
        Dim Msg As New Messages
        Dim Con As New Obredex.Convert

        Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String)
            Hazirla(_Command, _MasterName, _KulKod)
        End Sub

        ''' <summary>
        ''' The connection string must be non-empty. An already open connection is reused, otherwise
        ''' it is opened here, and this class never closes it.
        ''' </summary>
        Private Sub Hazirla(_Command As SqlCommand, _MasterName As String, _KulKod As String)
            Me.Command = _Command
            If Command.Connection.ConnectionString = "" Then Throw New System.Exception("Sql Connection String Özelliği Başlatılmamış ...")
            If Command.Connection.State = ConnectionState.Open Then
            Else
                Command.Connection.Open()
            End If
            Me.MasterName = _MasterName
            Me.KulKod = _KulKod
        End Sub

        Private Sub SetValueParameters(ByVal ParamArray Values() As Object)
            Command.Parameters.Clear()
            For i As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("@P" & i, If(Values(i) Is Nothing, "", CStr(Values(i))))
            Next
        End Sub

        ''' <summary>
        ''' For each voucher, either reserves a new number or deletes the stored version before
        ''' writing it again under the same number. It then writes the header, with the totals taken
        ''' from the lines, and the lines, advances the counter for new vouchers and writes the
        ''' company log. The balances of every account touched, old and new, are refreshed once at
        ''' the end. Returns one IResult per voucher in input order; on an error the message is
        ''' shown and Nothing is returned.
        ''' </summary>
        Public Function InsertCariFis(ByVal _CariFis As List(Of CARFIS)) As List(Of IResult)
            ' The lock is taken before any number is read or reserved and is released after the
            ' balance refresh, or in the Catch when a step fails.
            Genel.GetLockTable(Moduller.Cari, Command)
            Try
                Dim GenelManage As New Genel(Command)
                Dim MizManage As New Mizan(Command)
                Dim dtCarTop As New DataTable
                Dim da As New SqlDataAdapter
                Dim CariList As New List(Of IResult)

                For Each fs As CARFIS In _CariFis
                    ' Settings are loaded per voucher from its own type, so vouchers in one list
                    ' may follow different rules.
                    Dim FasIstihzar As New ManageFisTip(Command, fs.CARFISTIPI, Moduller.Cari, MasterName)
                    Dim ParamCari As MdlFisTip.Cari = FasIstihzar.ParamFisTip.Cari,
                        ParamCariGen As MdlFisTip.CariGenel = FasIstihzar.ParamFisTip.CariGenel

                    ' Record order and the special-voucher flag come from the type, as in the
                    ' other modules; CARFIS keeps them private, so they are held here.
                    Dim CariRefNo As Integer = fs.CARFISREFNO,
                        Guncelleme As Boolean = False,
                        KayOnc As Integer = ParamCariGen.CARGENFTKAYONC,
                        OzelFis As Integer = ParamCariGen.CARGENFTOZELFIS

                    ' 0 means unset: the source defaults to the account module and the user
                    ' number to the current user.
                    If fs.CARFISKAYNAK = 0 Then fs.CARFISKAYNAK = Moduller.Cari
                    If fs.CARFISSEVNO = 0 Then fs.CARFISSEVNO = Islemler.KulSevNo

                    ' An empty document number is taken from the type's series (CARFTEVRAKNO).
                    If fs.CARFISEVRAKNO1 = "" Then fs.CARFISEVRAKNO1 = GenelManage.GetEtaEvrakNo(Moduller.Cari, ParamCari.CARFTEVRAKNO)

                    If CariRefNo = 0 Then
                        CariRefNo = Genel.GetEtaRefNo(Moduller.Cari, Command)
                        Guncelleme = False
                    Else
                        '-----------------------tekrar giriş yapılacağı için eski veriler siliniyor
                        Guncelleme = True
                        ' The account codes of the old lines are collected before those lines are
                        ' deleted, so the refresh at the end also covers codes that no longer
                        ' appear in the new version.
                        Command.CommandText = "select CARHARCARKOD from " + Islemler.SirketName + "..CARHAR WITH(NOLOCK) WHERE CARHARREFNO=@P0 GROUP BY CARHARCARKOD"
                        SetValueParameters(CariRefNo)
                        da.SelectCommand = Command
                        da.Fill(dtCarTop)
                        Command.Parameters.Clear()

                        ' Balances and the log are left to the end of this call.
                        DeleteCariFis(CariRefNo, False)
                    End If

                    Dim Sira As Integer = 1,
                        BorcTop As Decimal = 0.0,
                        AlacakTop As Decimal = 0.0,
                        DovBorcTop As Decimal = 0.0,
                        DovAlacakTop As Decimal = 0.0

                    If fs.CARHARLIST Is Nothing Then fs.CARHARLIST = New List(Of CARHAR)

                    ' Flag 1 adds to the debit totals, flag 2 to the credit totals, other flags to
                    ' neither. Example: lines (1,100), (2,40) and (1,10) give a debit total of 110
                    ' and a credit total of 40.
                    For Each Har As CARHAR In fs.CARHARLIST
                        If Har.CARHARGCFLAG = 1 Then
                            BorcTop += Har.CARHARTUTAR
                            DovBorcTop += Har.CARHARDOVTUTAR
                        End If
                        If Har.CARHARGCFLAG = 2 Then
                            AlacakTop += Har.CARHARTUTAR
                            DovAlacakTop += Har.CARHARDOVTUTAR
                        End If

                        Har.CARHARSIRANO = Sira

                        ' Blank line fields inherit the header's values; an unset line date
                        ' (1900 or year 1) takes the voucher date.
                        If Har.CARHARCARKOD = "" Then
                            Har.CARHARCARKOD = fs.CARFISCARKOD
                            Har.CARHARCARUNVAN = fs.CARFISCARUNVAN
                        End If
                        If Har.CARHARMASMER = "" Then Har.CARHARMASMER = fs.CARFISMASMER
                        If Har.CARHAREVRAKNO = "" Then Har.CARHAREVRAKNO = fs.CARFISEVRAKNO1
                        If Har.CARHARDOVKOD = "" Then Har.CARHARDOVKOD = fs.CARFISDOVKOD
                        If Har.CARHARDOVTUR = "" Then Har.CARHARDOVTUR = fs.CARFISDOVTUR
                        If Har.CARHARTOPREFNO = 0 Then Har.CARHARTOPREFNO = fs.CARFISTOPREFNO
                        If Year(Har.CARHARTAR) = 1900 Or Year(Har.CARHARTAR) = 1 Then Har.CARHARTAR = fs.CARFISTAR

                        Sira += 1
                    Next

                    Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..CARFIS(CARFISTAR,CARFISREFNO,CARFISTIPI,CARFISKAYONC,CARFISOZELFIS," & vbNewLine &
                        "CARFISKAYNAK,CARFISKARREFNO,CARFISMUHREFNO,CARFISCARKOD,CARFISCARUNVAN,CARFISCARKARSIKOD,CARFISCARKARSIUNVAN,CARFISOZKOD1," & vbNewLine &
                        "CARFISOZKOD2,CARFISOZKOD3,CARFISACIKLAMA1,CARFISACIKLAMA2,CARFISACIKLAMA3,CARFISEVRAKNO1,CARFISEVRAKNO2,CARFISEVRAKNO3,CARFISDOVTAR," & vbNewLine &
                        "CARFISBORCTOP,CARFISALACAKTOP,CARFISDOVBORCTOP,CARFISDOVALACAKTOP,CARFISHAZKOD,CARFISHAZTAR,CARFISHAZNOT,CARFISKONTKOD,CARFISKONTTAR," & vbNewLine &
                        "CARFISKONTNOT,CARFISONAYKOD,CARFISONAYTAR,CARFISONAYNOT,CARFISMASMER,CARFISTOPREFNO,CARFISSEVNO,CARFISISYKOD,CARFISDOVKOD," & vbNewLine &
                        "CARFISDOVTUR,CARFISDOVKUR,CARFISKARTDOVTOP,CARFISTRNTAR,CARFISTRNREFNO,CARFISTRNTIPI) " & vbNewLine &
                        "VALUES(@P0,@P1,@P2,@P3,@P4," & vbNewLine &
                        "@P5,@P6,@P7,@P8,@P9,@P10,@P11,@P12," & vbNewLine &
                        "@P13,@P14,@P15,@P16,@P17,@P18,@P19,@P20,@P21," & vbNewLine &
                        "@P22,@P23,@P24,@P25,@P26,@P27,@P28,@P29,@P30," & vbNewLine &
                        "@P31,@P32,@P33,@P34,@P35,@P36,@P37,@P38,@P39," & vbNewLine &
                        "@P40,@P41,@P42,@P43,@P44,@P45)"
                    SetValueParameters(Con.DateToSting(fs.CARFISTAR), CariRefNo, fs.CARFISTIPI, KayOnc, OzelFis,
                        fs.CARFISKAYNAK, fs.CARFISKARREFNO, fs.CARFISMUHREFNO, fs.CARFISCARKOD, fs.CARFISCARUNVAN, fs.CARFISCARKARSIKOD, fs.CARFISCARKARSIUNVAN, fs.CARFISOZKOD1,
                        fs.CARFISOZKOD2, fs.CARFISOZKOD3, fs.CARFISACIKLAMA1, fs.CARFISACIKLAMA2, fs.CARFISACIKLAMA3, fs.CARFISEVRAKNO1, fs.CARFISEVRAKNO2, fs.CARFISEVRAKNO3, Con.DateToSting(fs.CARFISDOVTAR),
                        Con.DecimalToSting(BorcTop), Con.DecimalToSting(AlacakTop), Con.DecimalToSting(DovBorcTop), Con.DecimalToSting(DovAlacakTop), fs.CARFISHAZKOD, Con.DateToSting(fs.CARFISHAZTAR), fs.CARFISHAZNOT, fs.CARFISKONTKOD, Con.DateToSting(fs.CARFISKONTTAR),
                        fs.CARFISKONTNOT, fs.CARFISONAYKOD, Con.DateToSting(fs.CARFISONAYTAR), fs.CARFISONAYNOT, fs.CARFISMASMER, fs.CARFISTOPREFNO, fs.CARFISSEVNO, fs.CARFISISYKOD, fs.CARFISDOVKOD,
                        fs.CARFISDOVTUR, Con.DecimalToSting(fs.CARFISDOVKUR), Con.DecimalToSting(fs.CARFISKARTDOVTOP), Con.DateToSting(fs.CARFISTRNTAR), fs.CARFISTRNREFNO, fs.CARFISTRNTIPI)
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()

                    ' The number must be set on fs before the lines are inserted, because every
                    ' line takes its voucher number from fs.
                    fs.CARFISREFNO = CariRefNo
                    InsertCariHareket(fs, KayOnc, OzelFis)

                    ' Adds the account codes of the new lines so the final refresh covers them.
                    Command.CommandText = "select CARHARCARKOD from " + Islemler.SirketName + "..CARHAR WITH(NOLOCK) WHERE CARHARREFNO=@P0 GROUP BY CARHARCARKOD"
                    SetValueParameters(CariRefNo)
                    da.SelectCommand = Command
                    da.Fill(dtCarTop)
                    Command.Parameters.Clear()

                    CariList.Add(New IResult With {.RefNo = CariRefNo, .EvrakNo = fs.CARFISEVRAKNO1, .KarRefNo = 0, .MuhRefNo = fs.CARFISMUHREFNO})

                    '-------------Kayıt Eklendikten Sonra
                    If Guncelleme = False Then GenelManage.SetEtaRefNo(Moduller.Cari, CariRefNo)

                    GenelManage.SetSirketLog(Moduller.Cari, KulKod, CariRefNo, "", SirlogKytTipi.Fis, SirlogKonu.Fis)
                Next

                ' Balances are refreshed once per account, after all vouchers are written.
                For Each Kod As String In dtCarTop.AsEnumerable().Select(Function(r) r(0).ToString.Trim).Distinct()
                    MizManage.Cari(Kod)
                Next

                Genel.SetLockTable(Moduller.Cari, Command)

                Return CariList

            Catch ex As Exception
                ' Any exception is shown through Msg and the function returns Nothing.
                Genel.SetLockTable(Moduller.Cari, Command)
                Msg.Hata(ex)
                Exit Function
            End Try
        End Function

        ''' <summary>
        ''' Lines are written in list order with the numbers InsertCariFis gave them. Voucher-level
        ''' columns (number, type, record order, special flag, source, ledger number) come from the
        ''' header.
        ''' </summary>
        Private Sub InsertCariHareket(_CariFis As CARFIS, KayOnc As Integer, OzelFis As Integer)
            Try
                For Each fts As CARHAR In _CariFis.CARHARLIST
                    Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..CARHAR(CARHARTAR,CARHARREFNO,CARHARTIPI,CARHARKAYONC,CARHAROZELFIS," & vbNewLine &
                                        "CARHARKAYNAK,CARHARKARREFNO,CARHARMUHREFNO,CARHARCARKOD,CARHARCARUNVAN,CARHARCARKARSIKOD,CARHARCARKARSIUNVAN,CARHARSIRANO," & vbNewLine &
                                        "CARHARISTIPNO,CARHARISTIPKOD,CARHAREVRAKNO,CARHARACIKLAMA,CARHARGCFLAG,CARHARTUTAR,CARHARDOVKOD,CARHARDOVTUR,CARHARDOVTUTAR," & vbNewLine &
                                        "CARHARVADETAR,CARHARVALORTAR,CARHAROZKOD,CARHARCSKENDI,CARHARODENDI,CARHARACIKLAMA1,CARHARACIKLAMA2,CARHARACIKLAMA3,CARHARMUHKOD," & vbNewLine &
                                        "CARHARMASMER,CARHARIADEFLAG,CARHARKDVVADESI,CARHARKDVTUTAR,CARHARTOPREFNO,CARHAREKCHAR1,CARHAREKCHAR2,CARHAREKINT1,CARHAREKINT2," & vbNewLine &
                                        "CARHAREKDATE1,CARHAREKDATE2,CARHAREKTUT1,CARHAREKTUT2,CARHAREKMIK1,CARHAREKMIK2,CARHAREKDOVTUT1,CARHAREKDOVTUT2,CARHAREKORAN1," & vbNewLine &
                                        "CARHAREKORAN2,CARHARDOVKOD2,CARHARDOVTUR2,CARHARDOVTUTAR2,CARHARDOVKUR,CARHARDOVKUR2,CARHARODENEN,CARHARKALAN,CARHARODEREFNO," & vbNewLine &
                                        "CARHARODESIRANO,CARHARDISTIP,CARHARDISKOD) " & vbNewLine &
                                        "VALUES(@P0,@P1,@P2,@P3,@P4," & vbNewLine &
                                        "@P5,@P6,@P7,@P8,@P9,@P10,@P11,@P12," & vbNewLine &
                                        "@P13,@P14,@P15,@P16,@P17,@P18,@P19,@P20,@P21," & vbNewLine &
                                        "@P22,@P23,@P24,@P25,@P26,@P27,@P28,@P29,@P30," & vbNewLine &
                                        "@P31,@P32,@P33,@P34,@P35,@P36,@P37,@P38,@P39," & vbNewLine &
                                        "@P40,@P41,@P42,@P43,@P44,@P45,@P46,@P47,@P48," & vbNewLine &
                                        "@P49,@P50,@P51,@P52,@P53,@P54,@P55,@P56,@P57," & vbNewLine &
                                        "@P58,@P59,@P60)"
                    SetValueParameters(Con.DateToSting(fts.CARHARTAR), _CariFis.CARFISREFNO, _CariFis.CARFISTIPI, KayOnc, OzelFis,
                                        _CariFis.CARFISKAYNAK, fts.CARHARKARREFNO, _CariFis.CARFISMUHREFNO, fts.CARHARCARKOD, fts.CARHARCARUNVAN, fts.CARHARCARKARSIKOD, fts.CARHARCARKARSIUNVAN, fts.CARHARSIRANO,
                                        fts.CARHARISTIPNO, fts.CARHARISTIPKOD, fts.CARHAREVRAKNO, fts.CARHARACIKLAMA, fts.CARHARGCFLAG, Con.DecimalToSting(fts.CARHARTUTAR), fts.CARHARDOVKOD, fts.CARHARDOVTUR, Con.DecimalToSting(fts.CARHARDOVTUTAR),
                                        Con.DateToSting(fts.CARHARVADETAR), Con.DateToSting(fts.CARHARVALORTAR), fts.CARHAROZKOD, fts.CARHARCSKENDI, fts.CARHARODENDI, fts.CARHARACIKLAMA1, fts.CARHARACIKLAMA2, fts.CARHARACIKLAMA3, fts.CARHARMUHKOD,
                                        fts.CARHARMASMER, fts.CARHARIADEFLAG, Con.DateToSting(fts.CARHARKDVVADESI), Con.DecimalToSting(fts.CARHARKDVTUTAR), fts.CARHARTOPREFNO, fts.CARHAREKCHAR1, fts.CARHAREKCHAR2, fts.CARHAREKINT1, fts.CARHAREKINT2,
                                        Con.DateToSting(fts.CARHAREKDATE1), Con.DateToSting(fts.CARHAREKDATE2), Con.DecimalToSting(fts.CARHAREKTUT1), Con.DecimalToSting(fts.CARHAREKTUT2), Con.DecimalToSting(fts.CARHAREKMIK1), Con.DecimalToSting(fts.CARHAREKMIK2), Con.DecimalToSting(fts.CARHAREKDOVTUT1), Con.DecimalToSting(fts.CARHAREKDOVTUT2), Con.DecimalToSting(fts.CARHAREKORAN1),
                                        Con.DecimalToSting(fts.CARHAREKORAN2), fts.CARHARDOVKOD2, fts.CARHARDOVTUR2, Con.DecimalToSting(fts.CARHARDOVTUTAR2), Con.DecimalToSting(fts.CARHARDOVKUR), Con.DecimalToSting(fts.CARHARDOVKUR2), Con.DecimalToSting(fts.CARHARODENEN), Con.DecimalToSting(fts.CARHARKALAN), fts.CARHARODEREFNO,
                                        fts.CARHARODESIRANO, fts.CARHARDISTIP, fts.CARHARDISKOD)
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                Next
            Catch x As Exception
                Throw x
            End Try
        End Sub

        ''' <summary>
        ''' Removes one account voucher: header, lines and its log entry, then refreshes the balance
        ''' of every account its lines used.
        ''' </summary>
        Public Sub DeleteCariFis(ByVal CarFisRefNo As Integer)
            DeleteCariFis(CarFisRefNo, True)
        End Sub

        ''' <summary>
        ''' The header is deleted first, then its lines. With KartHareketKontrol True the account
        ''' codes are read before the lines go, the log entry is removed and the balances are
        ''' refreshed afterwards, so they exclude the removed lines.
        ''' </summary>
        Private Sub DeleteCariFis(ByVal CarFisRefNo As Integer, ByVal KartHareketKontrol As Boolean)
            Try
                Dim dt As New DataTable
                SetValueParameters(CarFisRefNo)
                If KartHareketKontrol = True Then
                    Command.CommandText = "select CARHARCARKOD from " + Islemler.SirketName + "..CARHAR WITH(NOLOCK) WHERE CARHARREFNO=@P0 GROUP BY CARHARCARKOD"
                    Dim da As New SqlDataAdapter(Command)
                    da.Fill(dt)
                End If

                Command.CommandText = "DELETE FROM " + Islemler.SirketName + "..CARFIS WHERE CARFISREFNO=@P0"
                Command.ExecuteNonQuery()
                Command.CommandText = "delete FROM " + Islemler.SirketName + "..CARHAR WHERE CARHARREFNO=@P0"
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()

                If KartHareketKontrol = True Then
                    Dim GenelManage As New Genel(Command)
                    GenelManage.DeleteSirketLog(Moduller.Cari, CarFisRefNo, "", SirlogKytTipi.Fis, SirlogKonu.Fis)
                    Dim mzm As New Mizan(Command)
                    For i As Integer = 0 To dt.Rows.Count - 1
                        mzm.Cari(dt(i)(0).ToString.Trim)
                    Next
                End If
            Catch x As Exception
                Throw x
            Finally
                Command.Parameters.Clear()
            End Try
        End Sub

        ''' <summary>
        ''' Removes every account voucher whose CARFISTOPREFNO is this number, as written by
        ''' BankaToCari and the cash and bank conversions. Matching numbers are loaded into a table
        ''' before any delete runs, because the deletes reuse the same command. No match means
        ''' nothing is deleted.
        ''' </summary>
        Public Sub DeleteCariTopRefFis(ByVal CariTopRefNo As Integer)
            Try
                Command.CommandText = "select CARFISREFNO from " + Islemler.SirketName + "..CARFIS WITH(NOLOCK) WHERE CARFISTOPREFNO=@P0"
                SetValueParameters(CariTopRefNo)
                Dim da As New SqlDataAdapter(Command)
                Dim dt As New DataTable
                da.Fill(dt)
                Command.Parameters.Clear()

                For t As Integer = 0 To dt.Rows.Count - 1
                    Dim RefNo As Integer = dt(t)("CARFISREFNO").ToString
                    DeleteCariFis(RefNo)
                Next

            Catch x As Exception
                Throw x
            End Try
        End Sub

        ''' <summary>
        ''' Writes the account voucher of a bank voucher, with the rows Convert.Banka.Cari writes:
        ''' the first line with a work type and counterparty type 1 (account) gives the account and
        ''' the single line, whose direction is the reverse of the bank line's; the type is the bank
        ''' type's BANFTCARFTNO, the source 39, and CARFISTOPREFNO/CARHARTOPREFNO hold the new
        ''' voucher's own number, which is returned for BANFISTOPCARREFNO. Without an account line,
        ''' or on any exception, nothing is written and RefNo is 0.
        ''' </summary>
        Public Function BankaToCari(ByVal Banka As ModelBankaGrup.BANKAFIS) As IResult
            Dim Kilitli As Boolean = False
            Try
                Dim cs As ModelBankaGrup.BANKAHAR = Banka.BANKAHAREKET.FirstOrDefault(Function(x) x.BANHARISTIPNO > 0 And x.BANHARKARTIP = 1)
                If cs Is Nothing Then Return New IResult

                Dim Fis As New Genel(Command), MizManage As New Mizan(Command)
                Dim ParamFisMan As New ManageFisTip(Command, Banka.BANFISTIPI, Moduller.Banka, MasterName)
                Dim ParamBan As MdlFisTip.Banka = ParamFisMan.ParamFisTip.Banka,
                    ParamBanGen As MdlFisTip.BankaGenel = ParamFisMan.ParamFisTip.BankaGenel

                Genel.GetLockTable(Moduller.Cari, Command)
                Kilitli = True
                Dim CariRefNo As Integer = Fis.GetEtaRefNo(Moduller.Cari)
                Dim CarKod As String = cs.BANHARKARKOD.Trim, CarUnvan As String = cs.BANHARKARUNVAN.Trim

                ' The amount is the debit amount when positive and the credit amount otherwise, as
                ' the bank line stores it, and it counts as paid in full. As in Convert.Banka.Cari
                ' the header totals are the line's: a bank debit is an account credit.
                Dim Tutar As Decimal = If(cs.BANHARBORC > 0, cs.BANHARBORC, cs.BANHARALACAK),
                    DovTutar As Decimal = If(cs.BANHARDOVBORC > 0, cs.BANHARDOVBORC, cs.BANHARDOVALACAK)

                'Ana Fis Aktatılıyor ----------------------------------
                Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..CARFIS(" & vbNewLine &
                                      "CARFISTAR,CARFISREFNO,CARFISTIPI,CARFISKAYONC,CARFISOZELFIS,CARFISKAYNAK,CARFISKARREFNO,CARFISMUHREFNO," & vbNewLine &
                                      "CARFISCARKOD,CARFISCARUNVAN,CARFISCARKARSIKOD,CARFISCARKARSIUNVAN,CARFISOZKOD1,CARFISOZKOD2,CARFISOZKOD3," & vbNewLine &
                                      "CARFISACIKLAMA1,CARFISACIKLAMA2,CARFISACIKLAMA3,CARFISEVRAKNO1,CARFISEVRAKNO2,CARFISEVRAKNO3,CARFISDOVTAR," & vbNewLine &
                                      "CARFISBORCTOP,CARFISALACAKTOP,CARFISDOVBORCTOP,CARFISDOVALACAKTOP,CARFISHAZKOD,CARFISHAZTAR,CARFISHAZNOT,CARFISKONTKOD," & vbNewLine &
                                      "CARFISKONTTAR,CARFISKONTNOT,CARFISONAYKOD,CARFISONAYTAR,CARFISONAYNOT,CARFISMASMER,CARFISTOPREFNO,CARFISSEVNO,CARFISISYKOD," & vbNewLine &
                                      "CARFISDOVKOD,CARFISDOVTUR,CARFISDOVKUR,CARFISKARTDOVTOP,CARFISTRNTAR,CARFISTRNREFNO,CARFISTRNTIPI)" & vbNewLine &
                                      "VALUES(" & vbNewLine &
                                      "@P0,@P1,@P2,@P3,@P4,'39',0,0," & vbNewLine &
                                      "@P5,@P6,'','',@P7,@P8,@P9," & vbNewLine &
                                      "@P10,@P11,@P12,@P13,@P14,@P15,@P16," & vbNewLine &
                                      "@P17,@P18,@P19,@P20,@P21,@P22,@P23,@P24," & vbNewLine &
                                      "@P25,@P26,@P27,@P28,@P29,@P30,@P31,@P32,@P33," & vbNewLine &
                                      "@P34,@P35,@P36,0,0,0,0)"
                ' Record order and special flag are the bank type's, as InsertBankaFis stores them
                ' on the bank header. The bank document number goes to both EVRAKNO1 and EVRAKNO2.
                SetValueParameters(Con.DateToSting(Banka.BANFISTAR), CariRefNo, ParamBan.BANFTCARFTNO, ParamBanGen.BANGENFTKAYONC, ParamBanGen.BANGENFTOZELFIS,
                                      CarKod, CarUnvan, Banka.BANFISOZKOD1, Banka.BANFISOZKOD2, Banka.BANFISOZKOD3,
                                      Banka.BANFISACIKLAMA1, Banka.BANFISACIKLAMA2, Banka.BANFISACIKLAMA3, Banka.BANFISEVRAKNO1, Banka.BANFISEVRAKNO1, Banka.BANFISEVRAKNO3, Con.DateToSting(Banka.BANFISDOVTAR),
                                      Con.DecimalToSting(If(cs.BANHARGCFLAG = 1, 0, Tutar)), Con.DecimalToSting(If(cs.BANHARGCFLAG = 1, Tutar, 0)),
                                      Con.DecimalToSting(If(cs.BANHARGCFLAG = 1, 0, DovTutar)), Con.DecimalToSting(If(cs.BANHARGCFLAG = 1, DovTutar, 0)),
                                      Banka.BANFISHAZKOD, Con.DateToSting(Banka.BANFISHAZTAR), Banka.BANFISHAZNOT, Banka.BANFISKONTKOD,
                                      Con.DateToSting(Banka.BANFISKONTTAR), Banka.BANFISKONTNOT, Banka.BANFISONAYKOD, Con.DateToSting(Banka.BANFISONAYTAR), Banka.BANFISONAYNOT, Banka.BANFISMASMER, CariRefNo, Banka.BANFISSEVNO, Banka.BANFISISYKOD,
                                      Banka.BANFISDOVKOD, Banka.BANFISDOVTUR, Con.DecimalToSting(Banka.BANFISDOVKUR))
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()

                Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..CARHAR(" & vbNewLine &
                                      "CARHARTAR,CARHARREFNO,CARHARTIPI,CARHARKAYONC,CARHAROZELFIS,CARHARKAYNAK,CARHARKARREFNO,CARHARMUHREFNO,CARHARCARKOD,CARHARCARUNVAN," & vbNewLine &
                                      "CARHARCARKARSIKOD,CARHARCARKARSIUNVAN,CARHARSIRANO,CARHARISTIPNO,CARHARISTIPKOD,CARHAREVRAKNO,CARHARACIKLAMA,CARHARGCFLAG,CARHARTUTAR," & vbNewLine &
                                      "CARHARDOVKOD,CARHARDOVTUR,CARHARDOVTUTAR,CARHARVADETAR,CARHARVALORTAR,CARHAROZKOD,CARHARCSKENDI,CARHARODENDI,CARHARACIKLAMA1,CARHARACIKLAMA2,CARHARACIKLAMA3," & vbNewLine &
                                      "CARHARMUHKOD,CARHARMASMER,CARHARIADEFLAG,CARHARKDVVADESI,CARHARKDVTUTAR,CARHARTOPREFNO," & vbNewLine &
                                      "CARHARDOVKUR,CARHARODENEN,CARHARKALAN,CARHARODEREFNO,CARHARODESIRANO,CARHARDISTIP,CARHARDISKOD)" & vbNewLine &
                                      "VALUES(" & vbNewLine &
                                      "@P0,@P1,@P2,@P3,@P4,'39',0,0,@P5,@P6," & vbNewLine &
                                      "'','',1,@P7,@P8,@P9,@P10,@P11,@P12," & vbNewLine &
                                      "@P13,@P14,@P15,@P16,@P17,@P18,0,1,@P19,@P20,@P21," & vbNewLine &
                                      "'',@P22,0,0,0,@P23," & vbNewLine &
                                      "@P24,@P25,0,0,0,@P26,@P27)"
                ' The line date is the bank line's date, not the voucher date.
                SetValueParameters(Con.DateToSting(cs.BANHARTAR), CariRefNo, ParamBan.BANFTCARFTNO, cs.BANHARKAYONC, cs.BANHAROZELFIS, CarKod, CarUnvan,
                                      cs.BANHARISTIPNO, cs.BANHARISTIPKOD, cs.BANHAREVRAKNO, cs.BANHARACIKLAMA, If(cs.BANHARGCFLAG = 1, "2", "1"), Con.DecimalToSting(Tutar),
                                      cs.BANHARDOVKOD, cs.BANHARDOVTUR, Con.DecimalToSting(DovTutar), Con.DateToSting(cs.BANHARVADETAR), Con.DateToSting(cs.BANHARVALORTAR), cs.BANHAROZKOD, cs.BANHARACIKLAMA1, cs.BANHARACIKLAMA2, cs.BANHARACIKLAMA3,
                                      cs.BANHARMASMER, CariRefNo,
                                      Con.DecimalToSting(cs.BANHARDOVKUR), Con.DecimalToSting(Tutar), cs.BANHARDISTIP, cs.BANHARDISKOD)
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()

                Fis.SetEtaRefNo(Moduller.Cari, CariRefNo)
                Fis.SetSirketLog(Moduller.Cari, KulKod, CariRefNo, "", SirlogKytTipi.Fis, SirlogKonu.Fis)
                MizManage.Cari(CarKod)
                Genel.SetLockTable(Moduller.Cari, Command)

                Return New IResult With {.RefNo = CariRefNo, .EvrakNo = Banka.BANFISEVRAKNO1, .KarRefNo = 0, .MuhRefNo = 0}
            Catch ex As Exception
                If Kilitli Then Genel.SetLockTable(Moduller.Cari, Command)
                Return New IResult
            End Try
        End Function

    End Class

End Namespace
