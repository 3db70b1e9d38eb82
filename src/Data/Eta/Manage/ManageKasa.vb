' Writes cash-box cards and cash vouchers (headers in KASAFIS, lines in KASAHAR) to SQL Server,
' and builds cash vouchers from invoices and from bank vouchers. InsertKasaFis is the main path.
' For each voucher it reads the voucher-type parameters, reserves or reuses numbers, and on a
' re-save removes the old voucher with its linked ledger and account vouchers. It then writes new
' linked vouchers through ManageMuhasebe and ManageCari, the header, the lines through
' InsertKasaHareket, and optionally a mirrored paired voucher. The box codes it touches are
' gathered, and each one's balance is refreshed through Mizan.Kasa at the end. Every statement
' reuses one SqlCommand, so each step sets CommandText and parameters just before executing and
' clears the parameters afterwards.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Models.ModelKasaGrup
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Enums.Eta
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Editors

Namespace Data.Eta.Manage
    ''' <summary>
    ''' Every method runs on the command given to the constructor. The helpers created here (Genel,
    ''' Mizan, Controls, ManageFisTip, ManageMuhasebe, ManageCari) receive that same command, so
    ''' they share its connection and can overwrite its CommandText and parameters between the steps
    ''' of a method. That is why each statement below sets its own text and parameters immediately
    ''' before executing.
    ''' </summary>
    Public Class ManageKasa
        Inherits ModelKasaGrup
        ''' <summary>
        ''' Shared by every statement in this class and by the helper objects it is handed to.
        ''' Hazirla opens its connection, and nothing in this class closes it.
        ''' </summary>
        Private Command As SqlCommand
        ''' <summary>
        ''' Not read directly here; it is passed on to ManageFisTip and to the ledger and account
        ''' managers built in InsertKasaFis.
        ''' </summary>
        Private MasterName As String
        ''' <summary>
        ''' Written to the card log in InsertKasa and handed to the ledger and account managers.
        ''' InsertKasaFis logs its vouchers under Islemler.KulKod instead.
        ''' </summary>
        Private KulKod As String
        ''' <summary>
        ''' Shows the refusal message in DeleteKasa and the error caught in InsertKasaFis.
        ''' </summary>
        Dim Msg As New Messages
        ''' <summary>
        ''' Formats dates and decimals into the strings passed as parameters, and turns text into
        ''' integers in InsertKasaFis.
        ''' </summary>
        Dim Con As New Obredex.Convert

        ''' <summary>
        ''' Both constructors go through Hazirla, so the command's connection is open once
        ''' construction returns.
        ''' </summary>
        Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String)
            Hazirla(_Command, _MasterName, _KulKod)
        End Sub
        ''' <summary>
        ''' Also sets Islemler.SirketName, the database prefix that every statement here builds into
        ''' its table names as Name..TABLE. Because that value is shared, the change also affects
        ''' any later code that reads it.
        ''' </summary>
        Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String, ByVal _Sirketname As String)
            Hazirla(_Command, _MasterName, _KulKod)
            Islemler.SirketName = _Sirketname
        End Sub

        ''' <summary>
        ''' Throws before touching the connection when it has no connection string. An already open
        ''' connection is left as it is; in any other state Open is called.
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
        ''' Saves each card as a replace: the row with the same code is removed, the card is written,
        ''' logged and its balance refreshed from its movements.
        ''' </summary>
        Public Sub InsertKasa(ByVal _Kasa As List(Of KASAKART))
            ' The lock is taken before the first card and released both after the loop and in the
            ' Catch, so a failing card still leaves the module unlocked before the error is
            ' rethrown.
            Genel.GetLockTable(Moduller.Kasa, Command)
            Try
                Dim GenelManage As New Genel(Command)
                Dim MizManage As New Mizan(Command)
                For Each Kart As KASAKART In _Kasa
                    ' kontrol False skips the movement check and keeps the card's balance rows and
                    ' log entries, so a card that already has movements can be replaced. Only its
                    ' KASAKART row is removed.
                    DeleteKasa(Kart.KASKOD, False)
                    Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..KASAKART(KASKOD,KASADI,KASADI2,KASADI3,KASYETKILI,KASYETKILI2,KASYETKILI3," & vbNewLine &
                        "KASOZKOD1,KASOZKOD2,KASOZKOD3,KASOZKOD4,KASOZKOD5,KASDOVKOD,KASDOVTUR,KASACIK1,KASACIK2,KASACIK3,KASACIK4,KASACIK5,KASMUHKODU," & vbNewLine &
                        "KASENAZTUT,KASENFAZLATUT,KASCALFLAG,KASTERSBAK,KASTARKONT,KASSONTAHTAR,KASSONTEDTAR,KASONAYTAR,KASBORCTOP,KASALACAKTOP,KASBAKIYE," & vbNewLine &
                        "KASSEVNO,KASOZELBORCTOP,KASOZELALACAKTOP,KASOZELBAKIYE) " & vbNewLine &
                        "VALUES(@P0,@P1,@P2,@P3,@P4,@P5,@P6,@P7,@P8,@P9,@P10,@P11,@P12,@P13,@P14,@P15,@P16,@P17,@P18,@P19," & vbNewLine &
                        "@P20,@P21,@P22,@P23,@P24,@P25,@P26,@P27,@P28,@P29,@P30,@P31,@P32,@P33,@P34)"
                    ' 35 values, @P0 to @P34, in the column order of the INSERT above. Amounts and
                    ' dates go through Con first, so they are bound as the formatted strings Con
                    ' produces.
                    SetValueParameters(Kart.KASKOD, Kart.KASADI, Kart.KASADI2, Kart.KASADI3, Kart.KASYETKILI, Kart.KASYETKILI2, Kart.KASYETKILI3,
                        Kart.KASOZKOD1, Kart.KASOZKOD2, Kart.KASOZKOD3, Kart.KASOZKOD4, Kart.KASOZKOD5, Kart.KASDOVKOD, Kart.KASDOVTUR,
                        Kart.KASACIK1, Kart.KASACIK2, Kart.KASACIK3, Kart.KASACIK4, Kart.KASACIK5, Kart.KASMUHKODU,
                        Con.DecimalToSting(Kart.KASENAZTUT), Con.DecimalToSting(Kart.KASENFAZLATUT), Kart.KASCALFLAG, Kart.KASTERSBAK, Kart.KASTARKONT,
                        Con.DateToSting(Kart.KASSONTAHTAR), Con.DateToSting(Kart.KASSONTEDTAR), Con.DateToSting(Kart.KASONAYTAR),
                        Con.DecimalToSting(Kart.KASBORCTOP), Con.DecimalToSting(Kart.KASALACAKTOP), Con.DecimalToSting(Kart.KASBAKIYE), Kart.KASSEVNO,
                        Con.DecimalToSting(Kart.KASOZELBORCTOP), Con.DecimalToSting(Kart.KASOZELALACAKTOP), Con.DecimalToSting(Kart.KASOZELBAKIYE))
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                    ' Logged with reference number 0 and the card code, under the user given to
                    ' the constructor.
                    GenelManage.SetSirketLog(Moduller.Kasa, KulKod, 0, Kart.KASKOD, SirlogKytTipi.Kart, SirlogKonu.Kart)
                    ' Runs after the insert so the balance refresh sees the new card row.
                    MizManage.Kasa(Kart.KASKOD)
                Next
                Genel.SetLockTable(Moduller.Kasa, Command)
            Catch x As Exception
                Genel.SetLockTable(Moduller.Kasa, Command)
                Throw x
            End Try
        End Sub
        ''' <summary>
        ''' Returns one IResult per input voucher, in input order, carrying the cash, paired, ledger
        ''' and account numbers and the document number. It returns Nothing when any step throws or
        ''' when a box's ledger code fails the Controls check. The KASAFIS objects are changed in
        ''' place: numbers, totals, defaults and line order numbers are written back into them.
        ''' </summary>
        Public Function InsertKasaFis(ByVal _KasaFis As List(Of KASAFIS)) As List(Of IResult)
            ' The lock is taken before any number is read or reserved and is released after the
            ' balance refresh, or in the Catch when a step fails.
            Genel.GetLockTable(Moduller.Kasa, Command)
            Try
                Dim GenelManage As New Genel(Command)
                Dim MizManage As New Mizan(Command)
                ' Filled from old lines, new lines and paired lines of every voucher and never
                ' cleared, so one box code can appear several times. It is then refreshed once per
                ' appearance in the final loop.
                Dim dtKasTop As New DataTable
                Dim da As New SqlDataAdapter
                Dim Con As New Obredex.Convert
                Dim KasaList As New List(Of IResult)

                ' Checks each box ledger code before it is used in a ledger line.
                Dim ControlsManage As New Controls(Command)

                For Each fs As KASAFIS In _KasaFis
                    Dim ParamKasa As MdlFisTip.Kasa,
                        ParamKasaGen As MdlFisTip.KasaGenel,
                        ParamMuh As MdlFisTip.Muhasebe,
                        ParamMuhGen As MdlFisTip.MuhasebeGenel,
                        ParamCari As MdlFisTip.Cari,
                        ParamCariGen As MdlFisTip.CariGenel

                    ' Loaded from the voucher's own type number. The cash, ledger and account
                    ' sections decide below whether ledger and account vouchers are written, and
                    ' with which type numbers.
                    Dim FasIstihzar As New ManageFisTip(Command, fs.KASFISTIPI, Moduller.Kasa, MasterName)
                    ParamKasa = FasIstihzar.ParamFisTip.Kasa
                    ParamKasaGen = FasIstihzar.ParamFisTip.KasaGenel
                    ParamMuh = FasIstihzar.ParamFisTip.Muhasebe
                    ParamMuhGen = FasIstihzar.ParamFisTip.MuhasebeGenel
                    ParamCari = FasIstihzar.ParamFisTip.Cari
                    ParamCariGen = FasIstihzar.ParamFisTip.CariGenel

                    ' A KASFISREFNO of 0 marks a new voucher; any other value is treated as a
                    ' re-save of that number. MuhRefNo and CarRefNo start from the values on fs
                    ' and are replaced by the stored ones on a re-save. A missing paired number
                    ' becomes 0.
                    Dim KasaRefNo As Integer = fs.KASFISREFNO,
                        KasaKarRefNo As Integer = If(IsNothing(fs.KASFISKARREFNO), 0, fs.KASFISKARREFNO),
                        Guncelleme As Boolean = False,
                        KarsiHarekeEtsin As Integer = ParamKasaGen.KASGENFTKARSI,
                        HerEvrakTekFis As Integer = ParamKasaGen.KASGENFTOZELFIS,
                        EvrakNo1 As String = If(fs.KASFISEVRAKNO1, "").Trim,
                        EvrakTar As String = Con.DateToSting(fs.KASFISTAR),
                        KasaCariEkle As Integer = ParamKasaGen.KASGENFTCAR,
                        KasaMuhEkle As Integer = ParamKasaGen.KASGENFTMUH,
                        ParamKasaCarFtNo As Integer = ParamKasa.KASFTCARFTNO,
                        ParamKasaMuhFtNo As Integer = ParamKasa.KASFTMUHFTNO,
                        MuhRefNo As Integer = fs.KASFISMUHREFNO,
                        CarRefNo As Integer = fs.KASFISTOPCARREFNO

                    ' MuhM and CariM only delete the old linked vouchers on a re-save. MuhOtoMas
                    ' and CarOtoMas build and write the new ones.
                    Dim MuhM As New ManageMuhasebe(Command, MasterName, KulKod)
                    Dim CariM As New ManageCari(Command, MasterName, KulKod)
                    Dim MuhGeneList As New List(Of ModelMuhasebeGrup.MUHFIS)
                    Dim MuhHarList As New List(Of ModelMuhasebeGrup.MUHHAR)
                    Dim CarGeneList As New List(Of ModelCariGrup.CARFIS)
                    Dim CarHarList As New List(Of ModelCariGrup.CARHAR)

                    Dim MuhOtoMas As New ManageMuhasebe(Command, MasterName, KulKod)
                    Dim CarOtoMas As New ManageCari(Command, MasterName, KulKod)

                    ' Both fields are normalised to integers so the zero tests below can apply the
                    ' defaults: the cash module as source and Islemler.KulSevNo as the number.
                    fs.KASFISKAYNAK = Con.StringToInteger(fs.KASFISKAYNAK)
                    fs.KASFISSEVNO = Con.StringToInteger(fs.KASFISSEVNO)

                    If fs.KASFISKAYNAK = 0 Then fs.KASFISKAYNAK = Moduller.Kasa
                    If fs.KASFISSEVNO = 0 Then fs.KASFISSEVNO = Islemler.KulSevNo

                    ' A blank document number is replaced by the next one Genel issues for the
                    ' cash module, using the cash type's document number setting.
                    If fs.KASFISEVRAKNO1 = "" Then fs.KASFISEVRAKNO1 = GenelManage.GetEtaEvrakNo(Moduller.Kasa, ParamKasa.KASFTEVRAKNO)
                    ' Record order and special-voucher flags always come from the type parameters,
                    ' overriding whatever fs carried.
                    fs.KASFISKAYONC = ParamKasaGen.KASGENFTKAYONC
                    fs.KASFISOZELFIS = ParamKasaGen.KASGENFTOZELFIS

                    If KasaRefNo = 0 Then
                        'mutlaka yeni bir fiş oluşturtuluyor eski bir fiş silinip tekrar giriliyor
                        KasaRefNo = Genel.GetEtaRefNo(Moduller.Kasa, Command)
                        ' With mirroring on, the paired voucher takes the next number. For
                        ' example, a reserved 500 gives a paired voucher 501, and 501 is the value
                        ' later passed to SetEtaRefNo.
                        If KarsiHarekeEtsin = 1 Then KasaKarRefNo = KasaRefNo + 1
                        Guncelleme = False
                    Else
                        '-----------------------tekrar giriş yapılacağı için eski veriler siliniyor
                        Guncelleme = True
                        ' On a re-save the stored header supplies the ledger and account link
                        ' numbers, so the old linked vouchers can be removed even when fs does not
                        ' carry them. If no header is found, the values from fs are kept.
                        Command.CommandText = "select top 1 * from " + Islemler.SirketName + "..KASAFIS WITH(NOLOCK) WHERE KASFISREFNO='" & KasaRefNo & "'"
                        ' The reader is closed on both branches before anything else runs, because
                        ' an open reader would block the next statement on this same connection.
                        Dim dr As SqlDataReader = Command.ExecuteReader

                        If dr.Read Then
                            MuhRefNo = dr("KASFISMUHREFNO").ToString.Trim
                            CarRefNo = dr("KASFISTOPCARREFNO").ToString.Trim
                            dr.Close()
                        Else
                            dr.Close()
                        End If

                        ' The numbers are kept after deletion, so the new ledger and account
                        ' vouchers written below take the same numbers instead of reserving fresh
                        ' ones.
                        If MuhRefNo <> 0 Then MuhM.DeleteMuhasebeFis(MuhRefNo)
                        If CarRefNo <> 0 Then CariM.DeleteCariTopRefFis(CarRefNo)

                        ' Box codes of the old lines are collected before DeleteKasaFis removes
                        ' them. Boxes that no longer appear in the new lines therefore still have
                        ' their balances refreshed at the end.
                        Command.CommandText = "select KASHARKASKOD from " + Islemler.SirketName + "..KASAHAR WITH(NOLOCK) WHERE KASHARREFNO='" & KasaRefNo & "' group by KASHARKASKOD"
                        da.SelectCommand = Command
                        da.Fill(dtKasTop)

                        ' KartHareketKontrol is False, so nothing is refreshed per deletion. All
                        ' balances are refreshed once after the loop; the paired voucher's boxes,
                        ' which the old lines do not name, are refreshed as it is removed.
                        DeleteKasaFis(KasaRefNo, False)
                        If KarsiHarekeEtsin = 1 Then DeleteKasaFis(KasaKarRefNo, True)
                    End If

                    ' Sira numbers the lines from 1 and is shared with the ledger lines built from
                    ' them. The four totals are summed from the lines and written to the header.
                    Dim Sira As Integer = 1,
                        BorcTop As Decimal = 0.0,
                        AlacakTop As Decimal = 0.0,
                        DovBorcTop As Decimal = 0.0,
                        DovAlacakTop As Decimal = 0.0


                    ' With no lines, no ledger or account voucher is written and the totals stay
                    ' 0, but the header is still inserted below.
                    If fs.KASAHARLIST.Count = 0 Then
                    Else
                        ' OncekiKasKod and OncekiMuhKod remember the last box looked up and its
                        ' ledger code, so a run of lines for the same box needs only one query.
                        Dim DegisenIk As Integer = 0, OncekiKasKod As String = "", OncekiMuhKod As String = ""
                        For Each Har As KASAHAR In fs.KASAHARLIST
                            ' Only flags 1 and 2 count. For example, lines (1, 100), (2, 40) and
                            ' (1, 10) give BorcTop 110 and AlacakTop 40. A line with any other
                            ' flag adds to neither total but is still written.
                            If Har.KASHARGCFLAG = 1 Then
                                BorcTop += Har.KASHARTUTAR
                                DovBorcTop += Har.KASHARDOVTUTAR
                            End If
                            If Har.KASHARGCFLAG = 2 Then
                                AlacakTop += Har.KASHARTUTAR
                                DovAlacakTop += Har.KASHARDOVTUTAR
                            End If

                            ' Set here so the ledger lines built below carry it. InsertKasaHareket
                            ' numbers the lines again with the same values.
                            Har.KASHARSIRANO = Sira

                            ' A line without a box code takes the header's box and name. The
                            ' counter box is filled from the header only when the type has
                            ' mirroring on.
                            If Har.KASHARKASKOD = "" Then
                                Har.KASHARKASKOD = fs.KASFISKASKOD
                                Har.KASHARKASADI = fs.KASFISKASADI
                            End If
                            If Har.KASHARKASKARSIKOD = "" And ParamKasaGen.KASGENFTKARSI = 1 Then
                                Har.KASHARKASKARSIKOD = fs.KASFISKASKARSIKOD
                                Har.KASHARKASKARSIADI = fs.KASFISKASKARSIADI
                            End If
                            If Har.KASHARMASMER = "" Then Har.KASHARMASMER = fs.KASFISMASMER
                            If Har.KASHAREVRAKNO = "" Then Har.KASHAREVRAKNO = fs.KASFISEVRAKNO1

                            ' Ledger and account lines are built only for vouchers whose source is
                            ' the cash module. Vouchers from other sources get cash lines only.
                            If fs.KASFISKAYNAK = Moduller.Kasa Then

                                ' Requires that the type asks for a ledger voucher, has a ledger
                                ' type number, and that the ledger module is enabled in the first
                                ' configuration row.
                                If KasaMuhEkle = 1 And ParamKasaMuhFtNo <> 0 And Islemler.Config(0).MdlMuhasebe = True Then

                                    ' Reserved at most once per voucher, at the first line that
                                    ' reaches here, and only when neither fs nor the old header
                                    ' supplied a number.
                                    If MuhRefNo = 0 Then MuhRefNo = Genel.GetEtaRefNo(Moduller.Muhasebe, Command)

                                    ' The ledger code is looked up only when the cash code differs
                                    ' from the last one looked up and the line has none of its
                                    ' own. A later line with the same cash code takes the code
                                    ' found for it.
                                    If Har.KASHARKASKOD <> OncekiKasKod And Har.KASHARKASMUHKOD = "" Then
                                        OncekiKasKod = Har.KASHARKASKOD
                                        ' ISNULL makes the query return an empty string when no
                                        ' card has this code, so ExecuteScalar always yields a
                                        ' value and the Controls check then decides whether it is
                                        ' acceptable.
                                        Command.CommandText = "DECLARE @MUHKOD AS VARCHAR(40)" & vbNewLine &
                                                                "SET @MUHKOD=ISNULL((SELECT KASMUHKODU FROM " + Islemler.SirketName + "..KASAKART WITH(NOLOCK)  WHERE KASKOD=@KASKOD),'')" & vbNewLine &
                                                                "SELECT @MUHKOD AS MUHKOD"
                                        Command.Parameters.Clear()
                                        Command.Parameters.AddWithValue("@KASKOD", If(OncekiKasKod, ""))
                                        Har.KASHARKASMUHKOD = Command.ExecuteScalar().ToString()
                                        OncekiMuhKod = Har.KASHARKASMUHKOD
                                        Command.Parameters.Clear()

                                        ' Exit Function here returns Nothing to the caller, with the
                                        ' module lock released.
                                        If Not ControlsManage.Muhasebe(Har.KASHARKASMUHKOD) Then Genel.SetLockTable(Moduller.Kasa, Command) : Exit Function
                                    End If
                                    ' Also covers a line whose lookup was skipped because its box
                                    ' equals the last one looked up.
                                    If Har.KASHARKASMUHKOD = "" Then Har.KASHARKASMUHKOD = OncekiMuhKod

                                    Dim BelgeTur As String = ""
                                    ' The document kind of each ledger pair depends on the line's
                                    ' KASHARISTIPNO and the cash type number. The ledger header
                                    ' below asks with 0 in place of the line value.
                                    BelgeTur = MuhOtoMas.BelgeTur(Har.KASHARISTIPNO, ParamKasaGen.KASGENFTNO, Moduller.Kasa)

                                    ' Each cash line that names a counter ledger code gives two
                                    ' ledger lines with the same order number and amount, in
                                    ' opposite directions. For example, flag 1, amount 250, box
                                    ' code A and line code B give A in direction 1 and B in
                                    ' direction 2, both 250. A line without its own ledger code
                                    ' gives no ledger lines.
                                    If Har.KASHARMUHKOD <> "" Then
                                        MuhHarList.Add(New ModelMuhasebeGrup.MUHHAR With {
                                                .MUHHARBATIPI = Har.KASHARGCFLAG,
                                                .MUHHARCINSI = ParamMuh.MUHFTNO,
                                                .MUHHARSIRANO = Sira,
                                                .MUHHARMASMER = Har.KASHARMASMER,
                                                .MUHHAREVRAKNO = Har.KASHAREVRAKNO,
                                                .MUHHAREVRAKTAR = fs.KASFISTAR,
                                                .MUHHARKAYNAK = fs.KASFISKAYNAK,
                                                .MUHHARKAYITONC = ParamMuhGen.MUHGENFTKAYONC,
                                                .MUHHAROZELFLAG = ParamMuhGen.MUHGENFTOZELFIS,
                                                .MUHHARNO = fs.KASFISEVRAKNO1,
                                                .MUHHARTUTAR = Har.KASHARTUTAR,
                                                .MUHHAROZELKOD = Har.KASHAROZKOD,
                                                .MUHHARMUHKOD = Har.KASHARKASMUHKOD,
                                                .MUHHARTAR = fs.KASFISTAR,
                                                .MUHHARREFNO = MuhRefNo,
                                                .MUHHARBELTUR = BelgeTur,
                                                .MUHHARMATATEFLAG = ParamKasaGen.KASGENFTTIP
                                            })
                                        ' The counter entry on the line's own ledger code flips
                                        ' the direction: 1 becomes 2, and anything else becomes 1.
                                        MuhHarList.Add(New ModelMuhasebeGrup.MUHHAR With {
                                                .MUHHARBATIPI = If(Har.KASHARGCFLAG = 1, 2, 1),
                                                .MUHHARCINSI = ParamMuh.MUHFTNO,
                                                .MUHHARSIRANO = Sira,
                                                .MUHHARMASMER = Har.KASHARMASMER,
                                                .MUHHAREVRAKNO = Har.KASHAREVRAKNO,
                                                .MUHHAREVRAKTAR = fs.KASFISTAR,
                                                .MUHHARKAYNAK = fs.KASFISKAYNAK,
                                                .MUHHARKAYITONC = ParamMuhGen.MUHGENFTKAYONC,
                                                .MUHHAROZELFLAG = ParamMuhGen.MUHGENFTOZELFIS,
                                                .MUHHARNO = fs.KASFISEVRAKNO1,
                                                .MUHHARTUTAR = Har.KASHARTUTAR,
                                                .MUHHAROZELKOD = Har.KASHAROZKOD,
                                                .MUHHARMUHKOD = Har.KASHARMUHKOD,
                                                .MUHHARTAR = fs.KASFISTAR,
                                                .MUHHARREFNO = MuhRefNo,
                                                .MUHHARBELTUR = BelgeTur,
                                                .MUHHARMATATEFLAG = ParamKasaGen.KASGENFTTIP
                                            })
                                    End If

                                End If
                                ' Needs the type to request an account voucher, an account type
                                ' number, and the account module enabled in the first
                                ' configuration row.
                                If KasaCariEkle = 1 And ParamKasaCarFtNo <> 0 And Islemler.Config(0).MdlCari = True Then
                                    ' A line with an account code gives one account line in the
                                    ' opposite direction. The account number is reserved as the
                                    ' ledger number is; on update, the stored number is reused.
                                    If Har.KASHARCARKOD <> "" Then
                                        If CarRefNo = 0 Then CarRefNo = Genel.GetEtaRefNo(Moduller.Cari, Command)
                                        ' Apart from the flipped direction, the account line
                                        ' copies the cash line's amounts, currency, business type,
                                        ' document number, note, due date and codes unchanged.
                                        CarHarList.Add(New ModelCariGrup.CARHAR With {
                                                .CARHARCARKOD = Har.KASHARCARKOD, .CARHARCARUNVAN = Har.KASHARCARUNVAN, .CARHARGCFLAG = If(Har.KASHARGCFLAG = 1, 2, 1),
                                                .CARHARTUTAR = Har.KASHARTUTAR, .CARHARDOVKOD = Har.KASHARDOVKOD, .CARHARDOVTUR = Har.KASHARDOVTUR, .CARHARDOVTUTAR = Har.KASHARDOVTUTAR,
                                                .CARHARISTIPNO = Har.KASHARISTIPNO, .CARHARISTIPKOD = Har.KASHARISTIPKOD, .CARHAREVRAKNO = Har.KASHAREVRAKNO,
                                                .CARHARACIKLAMA = Har.KASHARACIKLAMA, .CARHARVADETAR = Har.KASHARVADETAR, .CARHAROZKOD = Har.KASHAROZKOD,
                                                .CARHARMASMER = Har.KASHARMASMER, .CARHARMUHKOD = Har.KASHARMUHKOD})
                                    End If
                                End If

                            End If

                            ' Advances for every line, including lines that produced no ledger or
                            ' account entries, so order numbers stay aligned with the cash lines.
                            Sira += 1
                        Next

                        ' The ledger header takes its dates, approval and control fields from the
                        ' cash header. It has an empty voucher number and the current time as
                        ' HH:mm.
                        If MuhHarList.Count <> 0 Then
                            MuhGeneList.Add(New ModelMuhasebeGrup.MUHFIS With {
                                   .MUHFISBELTUR = MuhOtoMas.BelgeTur(0, ParamKasaGen.KASGENFTNO, Moduller.Kasa),
                                  .MUHFISCINSI = ParamKasaMuhFtNo,
                                        .MUHFISHAZKOD = fs.KASFISHAZKOD,
                                        .MUHFISKONTKOD = fs.KASFISKONTKOD,
                                        .MUHFISHAZNOT = fs.KASFISHAZNOT,
                                        .MUHFISHAZTAR = fs.KASFISHAZTAR,
                                        .MUHFISKONTTAR = fs.KASFISKONTTAR,
                                        .MUHFISONAYNOT = fs.KASFISONAYNOT,
                                        .MUHFISISYKOD = fs.KASFISISYKOD,
                                        .MUHFISKAYNAK = fs.KASFISKAYNAK,
                                        .MUHFISOZELKOD1 = fs.KASFISOZKOD1,
                                        .MUHFISOZELKOD2 = fs.KASFISOZKOD2,
                                        .MUHFISOZELKOD3 = fs.KASFISOZKOD3,
                                        .MUHFISBASFLAG = 0,
                                        .MUHFISREFNO = MuhRefNo,
                                        .MUHFISKAYITONC = ParamMuhGen.MUHGENFTKAYONC,
                                        .MUHFISMASMER = fs.KASFISMASMER,
                                        .MUHFISSEVNO = fs.KASFISSEVNO,
                                        .MUHHARLIST = MuhHarList,
                                        .MUHFISKONTNOT = fs.KASFISKONTNOT,
                                        .MUHFISONAYKOD = fs.KASFISONAYKOD,
                                        .MUHFISNO = "",
                                        .MUHFISTAR = fs.KASFISTAR,
                                        .MUHFISMATATEFLAG = ParamMuhGen.MUHGENFTTIP,
                                        .MUHFISONAYTAR = fs.KASFISONAYTAR,
                                        .MUHFISSAAT = Now.ToString("HH:mm"),
                                        .MUHFISOZELFLAG = ParamMuhGen.MUHGENFTOZELFIS
                                })

                            ' Only one voucher is passed, so only the first result's RefNo is
                            ' read. That number is stored in the cash header and lines.
                            MuhRefNo = MuhOtoMas.InsertMuhasebeFis(MuhGeneList)(0).RefNo
                        End If

                    End If
                    ' Written onto fs before the header insert, which reads the totals from fs.
                    fs.KASFISBORCTOP = BorcTop
                    fs.KASFISDOVBORCTOP = DovBorcTop
                    fs.KASFISALACAKTOP = AlacakTop
                    fs.KASFISDOVALACAKTOP = DovAlacakTop

                    If KasaMuhEkle = 1 And ParamKasaMuhFtNo <> 0 Then MuhGeneList.Add(New ModelMuhasebeGrup.MUHFIS With {.MUHHARLIST = MuhHarList})
                    ' The account voucher takes its own number as its link number, which the
                    ' cash header stores, so a re-save removes it through DeleteCariTopRefFis.
                    If KasaCariEkle = 1 And ParamKasaCarFtNo <> 0 And CarHarList.Count <> 0 Then
                        ' The account header names the first account line's account. Lines for
                        ' other accounts still go in under this same voucher.
                        CarGeneList.Add(New ModelCariGrup.CARFIS With {.CARFISTAR = fs.KASFISTAR, .CARFISREFNO = CarRefNo, .CARFISTIPI = ParamKasaCarFtNo,
                            .CARFISKAYNAK = fs.KASFISKAYNAK, .CARFISCARKOD = CarHarList(0).CARHARCARKOD, .CARFISCARUNVAN = CarHarList(0).CARHARCARUNVAN,
                            .CARFISOZKOD1 = fs.KASFISOZKOD1, .CARFISOZKOD2 = fs.KASFISOZKOD2, .CARFISOZKOD3 = fs.KASFISOZKOD3, .CARFISEVRAKNO1 = fs.KASFISEVRAKNO1,
                            .CARFISDOVKOD = fs.KASFISDOVKOD, .CARFISDOVTUR = fs.KASFISDOVTUR, .CARFISMASMER = fs.KASFISMASMER, .CARFISSEVNO = fs.KASFISSEVNO,
                            .CARFISTOPREFNO = CarRefNo, .CARHARLIST = CarHarList})
                        ' The number returned by the insert replaces CarRefNo and is stored in the
                        ' cash header as KASFISTOPCARREFNO.
                        CarRefNo = CarOtoMas.InsertCariFis(CarGeneList)(0).RefNo
                    End If
                    ' Set even when no account voucher was written. The header then stores
                    ' whatever CarRefNo held from fs or the old header, or 0.
                    fs.KASFISTOPCARREFNO = CarRefNo


                    ' 48 values, @P0 to @P47. The stored type is the cash type number from the
                    ' parameters, the direction is the type's KASGENFTTIP, and the paired and
                    ' ledger numbers are the ones worked out above.
                    Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..KASAFIS(KASFISTAR,KASFISREFNO,KASFISTIPI,KASFISKAYONC,KASFISOZELFIS," & vbNewLine &
                        "KASFISKAYNAK,KASFISGCFLAG,KASFISKARREFNO,KASFISMUHREFNO,KASFISKASKOD,KASFISKASADI,KASFISKASKARSIKOD,KASFISKASKARSIADI,KASFISOZKOD1," & vbNewLine &
                        "KASFISOZKOD2,KASFISOZKOD3,KASFISACIKLAMA1,KASFISACIKLAMA2,KASFISACIKLAMA3,KASFISEVRAKNO1,KASFISEVRAKNO2,KASFISEVRAKNO3,KASFISDOVTAR," & vbNewLine &
                        "KASFISBORCTOP,KASFISALACAKTOP,KASFISDOVBORCTOP,KASFISDOVALACAKTOP,KASFISHAZKOD,KASFISHAZTAR,KASFISHAZNOT,KASFISKONTKOD,KASFISKONTTAR," & vbNewLine &
                        "KASFISKONTNOT,KASFISONAYKOD,KASFISONAYTAR,KASFISONAYNOT,KASFISMASMER,KASFISTOPCARREFNO,KASFISTOPREFNO,KASFISSEVNO,KASFISISYKOD,KASFISDOVKOD," & vbNewLine &
                        "KASFISDOVTUR,KASFISDOVKUR,KASFISKARTDOVTOP,KASFISTRNTAR,KASFISTRNREFNO,KASFISTRNTIPI) " & vbNewLine &
                        "VALUES(@P0,@P1,@P2,@P3," & vbNewLine &
                        "@P4,@P5,@P6,@P7,@P8," & vbNewLine &
                        "@P9,@P10,@P11,@P12,@P13," & vbNewLine &
                        "@P14,@P15,@P16,@P17,@P18," & vbNewLine &
                        "@P19,@P20,@P21,@P22," & vbNewLine &
                        "@P23,@P24,@P25," & vbNewLine &
                        "@P26,@P27,@P28,@P29," & vbNewLine &
                        "@P30,@P31,@P32,@P33," & vbNewLine &
                        "@P34,@P35,@P36,@P37," & vbNewLine &
                         "@P38,@P39,@P40,@P41,@P42," & vbNewLine &
                         "@P43,@P44,@P45," & vbNewLine &
                         "@P46,@P47)"
                    SetValueParameters(Con.DateToSting(fs.KASFISTAR), KasaRefNo, ParamKasa.KASFTNO, ParamKasaGen.KASGENFTKAYONC,
                        ParamKasaGen.KASGENFTOZELFIS, fs.KASFISKAYNAK, ParamKasaGen.KASGENFTTIP, KasaKarRefNo, MuhRefNo,
                        fs.KASFISKASKOD, fs.KASFISKASADI, fs.KASFISKASKARSIKOD, fs.KASFISKASKARSIADI, fs.KASFISOZKOD1,
                        fs.KASFISOZKOD2, fs.KASFISOZKOD3, fs.KASFISACIKLAMA1, fs.KASFISACIKLAMA2, fs.KASFISACIKLAMA3,
                        fs.KASFISEVRAKNO1, fs.KASFISEVRAKNO2, fs.KASFISEVRAKNO3, Con.DateToSting(fs.KASFISDOVTAR),
                        Con.DecimalToSting(fs.KASFISBORCTOP), Con.DecimalToSting(fs.KASFISALACAKTOP), Con.DecimalToSting(fs.KASFISDOVBORCTOP),
                        Con.DecimalToSting(fs.KASFISDOVALACAKTOP), fs.KASFISHAZKOD, Con.DateToSting(fs.KASFISHAZTAR), fs.KASFISHAZNOT,
                        fs.KASFISKONTKOD, Con.DateToSting(fs.KASFISKONTTAR), fs.KASFISKONTNOT, fs.KASFISONAYKOD,
                        Con.DateToSting(fs.KASFISONAYTAR), fs.KASFISONAYNOT, fs.KASFISMASMER, fs.KASFISTOPCARREFNO,
                        fs.KASFISTOPREFNO, fs.KASFISSEVNO, fs.KASFISISYKOD, fs.KASFISDOVKOD, fs.KASFISDOVTUR,
                        Con.DecimalToSting(fs.KASFISDOVKUR), Con.DecimalToSting(fs.KASFISKARTDOVTOP), Con.DateToSting(fs.KASFISTRNTAR),
                        fs.KASFISTRNREFNO, fs.KASFISTRNTIPI)

                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()

                    ' The numbers must be set on fs before the lines are inserted, because every
                    ' line takes its voucher and ledger numbers from fs.
                    fs.KASFISREFNO = KasaRefNo
                    fs.KASFISKARREFNO = KasaKarRefNo
                    fs.KASFISMUHREFNO = MuhRefNo
                    ' The lines go in after the header and before any paired copy, because the
                    ' paired INSERT ... SELECT reads both the header and the lines back from the
                    ' tables.
                    InsertKasaHareket(fs)

                    ' The paired voucher mirrors this one under KasaKarRefNo, as InsertBankaFis
                    ' mirrors a transfer: box and counter box swapped, totals crossed, directions
                    ' flipped, each linked to the other. Its boxes join the balance refresh.
                    If KarsiHarekeEtsin = 1 Then
                        ' Columns copied unchanged into the paired header. The number, the link
                        ' back, the direction, the swapped boxes and the crossed totals are listed
                        ' separately in the INSERT below.
                        Dim FisOrtak As String = "KASFISTAR,KASFISTIPI,KASFISKAYONC,KASFISOZELFIS,KASFISKAYNAK,KASFISMUHREFNO,KASFISOZKOD1,KASFISOZKOD2,KASFISOZKOD3," &
                            "KASFISACIKLAMA1,KASFISACIKLAMA2,KASFISACIKLAMA3,KASFISEVRAKNO1,KASFISEVRAKNO2,KASFISEVRAKNO3,KASFISDOVTAR,KASFISHAZKOD,KASFISHAZTAR,KASFISHAZNOT," &
                            "KASFISKONTKOD,KASFISKONTTAR,KASFISKONTNOT,KASFISONAYKOD,KASFISONAYTAR,KASFISONAYNOT,KASFISMASMER,KASFISTOPCARREFNO,KASFISTOPREFNO,KASFISSEVNO," &
                            "KASFISISYKOD,KASFISDOVKOD,KASFISDOVTUR,KASFISDOVKUR,KASFISKARTDOVTOP,KASFISTRNTAR,KASFISTRNREFNO,KASFISTRNTIPI"
                        Dim HarOrtak As String = "KASHARTAR,KASHARTIPI,KASHARKAYONC,KASHAROZELFIS,KASHARKAYNAK,KASHARMUHREFNO,KASHARSIRANO,KASHARISTIPNO,KASHARISTIPKOD," &
                            "KASHARCARKOD,KASHARCARUNVAN,KASHARMUHKOD,KASHARMUHADI,KASHAREVRAKNO,KASHARACIKLAMA,KASHARTUTAR,KASHARDOVKOD,KASHARDOVTUR,KASHARDOVTUTAR," &
                            "KASHARDOVKOD2,KASHARDOVTUR2,KASHARDOVTUTAR2,KASHAROZKOD,KASHARACIKLAMA1,KASHARACIKLAMA2,KASHARACIKLAMA3,KASHARMASMER,KASHARMAKKDVYUZ," &
                            "KASHARMAKKDVTUTAR,KASHARMAKKDVMUHKOD,KASHARMAKSTPYUZ,KASHARMAKSTPTUTAR,KASHARMAKSTPMUHKOD,KASHARMAKFONYUZ,KASHARMAKFONTUTAR,KASHARMAKFONMUHKOD," &
                            "KASHARTOPCARREFNO,KASHARTOPREFNO,KASHARNETTUTAR,KASHAREKCHAR1,KASHAREKCHAR2,KASHAREKINT1,KASHAREKINT2,KASHAREKDATE1,KASHAREKDATE2,KASHAREKTUT1," &
                            "KASHAREKTUT2,KASHAREKMIK1,KASHAREKMIK2,KASHAREKDOVTUT1,KASHAREKDOVTUT2,KASHAREKORAN1,KASHAREKORAN2,KASHARDOVKUR,KASHARDOVKUR2,KASHARVADETAR," &
                            "KASHARODEREFNO,KASHARODESIRANO,KASHARDISTIP,KASHARDISKOD"
                        ' Two INSERT ... SELECT statements copy the header and lines just written.
                        ' For example, box X with counter box Y, flag 1 and debit 300 becomes box
                        ' Y with counter box X, flag 2 and credit 300. KASFISKARREFNO and
                        ' KASHARKARREFNO of the copies hold the original number.
                        Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..KASAFIS(KASFISREFNO,KASFISKARREFNO,KASFISGCFLAG,KASFISKASKOD,KASFISKASADI,KASFISKASKARSIKOD," &
                            "KASFISKASKARSIADI,KASFISBORCTOP,KASFISALACAKTOP,KASFISDOVBORCTOP,KASFISDOVALACAKTOP," & FisOrtak & ")" & vbNewLine &
                            "SELECT @P0,KASFISREFNO,CASE WHEN KASFISGCFLAG=1 THEN 2 ELSE 1 END,KASFISKASKARSIKOD,KASFISKASKARSIADI,KASFISKASKOD,KASFISKASADI," &
                            "KASFISALACAKTOP,KASFISBORCTOP,KASFISDOVALACAKTOP,KASFISDOVBORCTOP," & FisOrtak & " FROM " + Islemler.SirketName + "..KASAFIS WHERE KASFISREFNO=@P1" & vbNewLine &
                            "INSERT INTO " + Islemler.SirketName + "..KASAHAR(KASHARREFNO,KASHARKARREFNO,KASHARGCFLAG,KASHARKASKOD,KASHARKASADI,KASHARKASKARSIKOD,KASHARKASKARSIADI," & HarOrtak & ")" & vbNewLine &
                            "SELECT @P0,KASHARREFNO,CASE WHEN KASHARGCFLAG=1 THEN 2 ELSE 1 END,KASHARKASKARSIKOD,KASHARKASKARSIADI,KASHARKASKOD,KASHARKASADI," & HarOrtak &
                            " FROM " + Islemler.SirketName + "..KASAHAR WHERE KASHARREFNO=@P1"
                        ' @P0 is the paired number and @P1 the original, for both statements in
                        ' the batch.
                        SetValueParameters(KasaKarRefNo, KasaRefNo)
                        Command.ExecuteNonQuery()
                        ' Still uses @P0, the paired number, which is why the parameters are
                        ' cleared only after the Fill.
                        Command.CommandText = "select KASHARKASKOD from " + Islemler.SirketName + "..KASAHAR WITH(NOLOCK) WHERE KASHARREFNO=@P0 GROUP BY KASHARKASKOD"
                        da.SelectCommand = Command
                        da.Fill(dtKasTop)
                        Command.Parameters.Clear()
                    End If

                    ' Adds the boxes of the new lines to the set refreshed after the loop.
                    Command.CommandText = "select KASHARKASKOD from " + Islemler.SirketName + "..KASAHAR WITH(NOLOCK) WHERE KASHARREFNO='" & KasaRefNo & "' GROUP BY KASHARKASKOD"
                    da.SelectCommand = Command
                    da.Fill(dtKasTop)


                    ' CarRefNo is the account voucher number, or the carried value when none was
                    ' written.
                    KasaList.Add(New IResult With {.RefNo = KasaRefNo, .EvrakNo = fs.KASFISEVRAKNO1, .KarRefNo = KasaKarRefNo, .MuhRefNo = MuhRefNo, .CarRefNo = CarRefNo})

                    '-------------Kayıt Eklendikten Sonra 
                    If Guncelleme = False Then GenelManage.SetEtaRefNo(Moduller.Kasa, If(KarsiHarekeEtsin = 1, KasaKarRefNo, KasaRefNo))

                    ' Logged with the cash number and no card code, under Islemler.KulKod.
                    GenelManage.SetSirketLog(Moduller.Kasa, Islemler.KulKod, KasaRefNo, "", SirlogKytTipi.Fis, SirlogKonu.Fis)


                Next

                ' Refreshing after all vouchers lets one pass cover boxes from old, new and paired
                ' lines. A code listed more than once is refreshed once per listing.
                For i As Integer = 0 To dtKasTop.Rows.Count - 1
                    MizManage.Kasa(dtKasTop(i)(0).ToString.Trim)
                Next

                ' Released before returning on the success path. The Catch releases it on failure.
                Genel.SetLockTable(Moduller.Kasa, Command)

                Return KasaList

            Catch ex As Exception
                ' Every failure ends here: the lock is released, the error is shown through
                ' Msg.Hata, and Nothing is returned, even when earlier vouchers in the list were
                ' already processed.
                Genel.SetLockTable(Moduller.Kasa, Command)
                Msg.Hata(ex)
                Exit Function
            End Try
        End Function


        ''' <summary>
        ''' Writes each line of the voucher as one KASAHAR row, numbering them 1, 2, 3 in list
        ''' order. Header values (date, number, type, record order, special flag, source, ledger
        ''' number) are read from _KasaFis, so the caller must set its numbers before calling. The
        ''' direction, paired number, boxes, accounts and amounts come from each line.
        ''' </summary>
        Private Sub InsertKasaHareket(_KasaFis As KASAFIS)
            Try
                Dim Siras As List(Of KASAHAR) = _KasaFis.KASAHARLIST
                Dim KasaSiraNo As Integer = 1

                For Each fts As KASAHAR In Siras
                    ' Overwrites any order number the line carried, so the stored numbering always
                    ' follows the list order.
                    fts.KASHARSIRANO = KasaSiraNo
                    Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..KASAHAR(KASHARTAR,KASHARREFNO,KASHARTIPI,KASHARKAYONC," & vbNewLine &
                                        "KASHAROZELFIS,KASHARKAYNAK,KASHARGCFLAG,KASHARKARREFNO,KASHARMUHREFNO,KASHARKASKOD,KASHARKASADI,KASHARKASKARSIKOD," & vbNewLine &
                                        "KASHARKASKARSIADI,KASHARSIRANO,KASHARISTIPNO,KASHARISTIPKOD,KASHARCARKOD,KASHARCARUNVAN,KASHARMUHKOD,KASHARMUHADI,KASHAREVRAKNO," & vbNewLine &
                                        "KASHARACIKLAMA,KASHARTUTAR,KASHARDOVKOD,KASHARDOVTUR,KASHARDOVTUTAR,KASHARDOVKOD2,KASHARDOVTUR2,KASHARDOVTUTAR2,KASHAROZKOD," & vbNewLine &
                                        "KASHARACIKLAMA1,KASHARACIKLAMA2,KASHARACIKLAMA3,KASHARMASMER,KASHARMAKKDVYUZ,KASHARMAKKDVTUTAR,KASHARMAKKDVMUHKOD,KASHARMAKSTPYUZ," & vbNewLine &
                                        "KASHARMAKSTPTUTAR,KASHARMAKSTPMUHKOD,KASHARMAKFONYUZ,KASHARMAKFONTUTAR,KASHARMAKFONMUHKOD,KASHARTOPCARREFNO,KASHARTOPREFNO,KASHARNETTUTAR," & vbNewLine &
                                        "KASHAREKCHAR1,KASHAREKCHAR2,KASHAREKINT1,KASHAREKINT2,KASHAREKDATE1,KASHAREKDATE2,KASHAREKTUT1,KASHAREKTUT2,KASHAREKMIK1,KASHAREKMIK2,KASHAREKDOVTUT1," & vbNewLine &
                                        "KASHAREKDOVTUT2,KASHAREKORAN1,KASHAREKORAN2,KASHARDOVKUR,KASHARDOVKUR2,KASHARVADETAR,KASHARODEREFNO,KASHARODESIRANO,KASHARDISTIP,KASHARDISKOD) " & vbNewLine &
                                        "VALUES(@P0,@P1,@P2," & vbNewLine &
                                        "@P3,@P4,@P5,@P6," & vbNewLine &
                                        "@P7,@P8,@P9,@P10," & vbNewLine &
                                        "@P11,@P12,@P13,@P14," & vbNewLine &
                                        "@P15,@P16,@P17,@P18," & vbNewLine &
                                        "@P19,@P20,@P21,@P22," & vbNewLine &
                                        "@P23,@P24,@P25,@P26," & vbNewLine &
                                        "@P27,@P28,@P29,@P30," & vbNewLine &
                                        "@P31,@P32,@P33,@P34," & vbNewLine &
                                        "@P35,@P36,@P37," & vbNewLine &
                                        "@P38,@P39,@P40," & vbNewLine &
                                        "@P41,@P42,@P43,@P44," & vbNewLine &
                                        "@P45,@P46,@P47,@P48," & vbNewLine &
                                        "@P49,@P50,@P51," & vbNewLine &
                                        "@P52,@P53,@P54," & vbNewLine &
                                        "@P55,@P56,@P57," & vbNewLine &
                                        "@P58,@P59,@P60," & vbNewLine &
                                        "@P61,@P62,@P63,@P64," & vbNewLine &
                                        "@P65,@P66)"
                    ' 67 values, @P0 to @P66. Amounts and dates pass through Con; the paired
                    ' number is the line's own KASHARKARREFNO rather than the header's.
                    SetValueParameters(Con.DateToSting(_KasaFis.KASFISTAR), _KasaFis.KASFISREFNO, _KasaFis.KASFISTIPI,
                                        _KasaFis.KASFISKAYONC, _KasaFis.KASFISOZELFIS, _KasaFis.KASFISKAYNAK, fts.KASHARGCFLAG,
                                        fts.KASHARKARREFNO, _KasaFis.KASFISMUHREFNO, fts.KASHARKASKOD, fts.KASHARKASADI,
                                        fts.KASHARKASKARSIKOD, fts.KASHARKASKARSIADI, fts.KASHARSIRANO, fts.KASHARISTIPNO,
                                        fts.KASHARISTIPKOD, fts.KASHARCARKOD, fts.KASHARCARUNVAN, fts.KASHARMUHKOD,
                                        fts.KASHARMUHADI, fts.KASHAREVRAKNO, fts.KASHARACIKLAMA, Con.DecimalToSting(fts.KASHARTUTAR),
                                        fts.KASHARDOVKOD, fts.KASHARDOVTUR, Con.DecimalToSting(fts.KASHARDOVTUTAR), fts.KASHARDOVKOD2,
                                        fts.KASHARDOVTUR2, Con.DecimalToSting(fts.KASHARDOVTUTAR2), fts.KASHAROZKOD, fts.KASHARACIKLAMA1,
                                        fts.KASHARACIKLAMA2, fts.KASHARACIKLAMA3, fts.KASHARMASMER, Con.DecimalToSting(fts.KASHARMAKKDVYUZ),
                                        Con.DecimalToSting(fts.KASHARMAKKDVTUTAR), fts.KASHARMAKKDVMUHKOD, Con.DecimalToSting(fts.KASHARMAKSTPYUZ),
                                        Con.DecimalToSting(fts.KASHARMAKSTPTUTAR), fts.KASHARMAKSTPMUHKOD, Con.DecimalToSting(fts.KASHARMAKFONYUZ),
                                        Con.DecimalToSting(fts.KASHARMAKFONTUTAR), fts.KASHARMAKFONMUHKOD, fts.KASHARTOPCARREFNO, fts.KASHARTOPREFNO,
                                        Con.DecimalToSting(fts.KASHARNETTUTAR), fts.KASHAREKCHAR1, fts.KASHAREKCHAR2, fts.KASHAREKINT1,
                                        fts.KASHAREKINT2, Con.DateToSting(fts.KASHAREKDATE1), Con.DateToSting(fts.KASHAREKDATE2),
                                        Con.DecimalToSting(fts.KASHAREKTUT1), Con.DecimalToSting(fts.KASHAREKTUT2), Con.DecimalToSting(fts.KASHAREKMIK1),
                                        Con.DecimalToSting(fts.KASHAREKMIK2), Con.DecimalToSting(fts.KASHAREKDOVTUT1), Con.DecimalToSting(fts.KASHAREKDOVTUT2),
                                        Con.DecimalToSting(fts.KASHAREKORAN1), Con.DecimalToSting(fts.KASHAREKORAN2), Con.DecimalToSting(fts.KASHARDOVKUR),
                                        Con.DecimalToSting(fts.KASHARDOVKUR2), Con.DateToSting(fts.KASHARVADETAR), fts.KASHARODEREFNO, fts.KASHARODESIRANO,
                                        fts.KASHARDISTIP, fts.KASHARDISKOD)

                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                    KasaSiraNo += 1
                Next
            Catch x As Exception
                ' Rethrown so callers such as InsertKasaFis can release their lock.
                Throw x
            End Try

        End Sub
        ''' <summary>
        ''' Deletes one voucher header and then its lines through DeleteKasaHar. KartHareketKontrol
        ''' is passed through unchanged and decides whether the affected boxes' balances are
        ''' refreshed. A number with no rows deletes nothing and raises no error.
        ''' </summary>
        Public Sub DeleteKasaFis(ByVal KasFisRefNo As Integer, ByVal KartHareketKontrol As Boolean)
            Try
                Command.CommandText = "DELETE FROM " + Islemler.SirketName + "..KASAFIS WHERE KASFISREFNO='" & KasFisRefNo & "'"
                Command.ExecuteNonQuery()

                DeleteKasaHar(KasFisRefNo, KartHareketKontrol)
            Catch x As Exception
                Throw x
            End Try
        End Sub
        ''' <summary>
        ''' Deletes every line with the given number. With KartHareketKontrol True it first reads
        ''' the distinct box codes and, once the lines are gone, refreshes each box's balance
        ''' through Mizan.Kasa.
        ''' </summary>
        Public Sub DeleteKasaHar(ByVal KasRefNo As Integer, ByVal KartHareketKontrol As Boolean)
            Try
                Dim dt As New DataTable
                ' The codes must be read before the delete, since afterwards no lines remain to
                ' name the boxes.
                If KartHareketKontrol = True Then
                    Command.CommandText = "select KASHARKASKOD from " + Islemler.SirketName + "..KASAHAR WITH(NOLOCK) WHERE KASHARREFNO='" + KasRefNo.ToString + "' GROUP BY KASHARKASKOD"
                    Dim da As New SqlDataAdapter(Command)
                    da.Fill(dt)
                End If

                Command.CommandText = "delete FROM " + Islemler.SirketName + "..KASAHAR WHERE KASHARREFNO='" & KasRefNo & "'"
                Command.ExecuteNonQuery()

                ' Runs after the delete so the refresh no longer counts the removed lines.
                If KartHareketKontrol = True Then
                    Dim mzm As New Mizan(Command)
                    For i As Integer = 0 To dt.Rows.Count - 1
                        mzm.Kasa(dt(i)(0).ToString)
                    Next
                End If

            Catch x As Exception
                Throw x
            End Try

        End Sub
        ''' <summary>
        ''' Removes every voucher whose KASFISTOPREFNO equals the given number, such as the set
        ''' BankaToKasa writes under one shared top number. Each is removed through DeleteKasaFis
        ''' with the same KartHareketKontrol.
        ''' </summary>
        Public Sub DeleteKasaTopRefFis(ByVal KasaTopRefNo As Integer, ByVal KartHareketKontrol As Boolean)
            Try
                Command.CommandText = "select * from " + Islemler.SirketName + "..KASAFIS WITH(NOLOCK )WHERE KASFISTOPREFNO='" & KasaTopRefNo & "'"
                Dim da As New SqlDataAdapter(Command)
                Dim dt As New DataTable
                da.Fill(dt)

                For t As Integer = 0 To dt.Rows.Count - 1
                    ' The stored number is read as text and converted to Integer for
                    ' DeleteKasaFis.
                    Dim RefNo As Integer = dt(t)("KASFISREFNO").ToString
                    DeleteKasaFis(RefNo, KartHareketKontrol)
                Next

            Catch x As Exception
                Throw x
            End Try
        End Sub
        ''' <summary>
        ''' With kontrol True, a box that appears on any KASAHAR line is refused: a message is shown
        ''' and nothing is deleted. Otherwise the card is removed along with its KASMIZDEGER rows
        ''' and card log. With kontrol False only the KASAKART row is removed and nothing is
        ''' checked, which is how InsertKasa replaces a card.
        ''' </summary>
        Public Sub DeleteKasa(ByVal _KasKod As String, ByVal kontrol As Boolean)

            Try
                ' Bound once and reused by the count, the card delete and the balance delete. A
                ' Nothing code is bound as an empty string.
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@KASKOD", If(_KasKod, ""))

                ' The check ends the method with Exit Sub. The caller gets no exception, only the
                ' message from Msg.Mesaj.
                If kontrol = True Then
                    Command.CommandText = "SELECT COUNT(*) FROM " + Islemler.SirketName + "..KASAHAR WHERE KASHARKASKOD=@KASKOD"
                    If CInt(Command.ExecuteScalar) <> 0 Then
                        Msg.Mesaj("Hareket Görmüş Kasa Kartı Silme İşlemi Yapılamaz ...", True)
                        Exit Sub
                    End If
                End If

                Command.CommandText = "delete from " + Islemler.SirketName + "..KASAKART where KASKOD=@KASKOD"
                Command.ExecuteNonQuery()

                If kontrol = True Then

                    Command.CommandText = "DELETE FROM " + Islemler.SirketName + "..KASMIZDEGER WHERE KASKOD=@KASKOD"
                    Command.ExecuteNonQuery()
                    ' Cleared before the Genel call, which reuses the same command for its own
                    ' statements.
                    Command.Parameters.Clear()

                    Dim Genel As New Genel(Command)
                    Genel.DeleteSirketLog(Moduller.Kasa, 0, _KasKod, SirlogKytTipi.Kart, SirlogKonu.Kart)
                End If

            Catch x As Exception
                Throw x
            Finally
                ' Runs on every path, including the refusal, so the next caller starts with an
                ' empty parameter list.
                Command.Parameters.Clear()
            End Try

        End Sub

        ''' <summary>
        ''' Builds one cash voucher from the invoice's cash-payment totals rows. With no such rows it
        ''' returns an IResult with every number at 0 and EvrakNo Nothing, so callers must test
        ''' RefNo. An exception is passed on to the caller.
        ''' </summary>
        Public Function FaturaToKasa(ByVal Fatura As ModelFaturaGrup.FATFIS) As IResult
            Try
                Dim Toplam As DataTable, Fis As New Genel(Command), EvrakNo As String = ""

                ' If the lookup fails, FatfisToplamGetir returns Nothing. Reading Rows below then
                ' throws, and that exception is passed on.
                Toplam = FatfisToplamGetir(Fatura.FATFISREFNO)

                If Toplam.Rows.Count > 0 Then

                    Dim KasaRefNo As Integer = Fatura.FATFISKASREFNO

                    ' An invoice that already names a cash number reuses it. Otherwise a new
                    ' number is taken and that number plus 1 is handed to SetEtaRefNo.
                    If KasaRefNo = 0 Then
                        KasaRefNo = Fis.GetEtaRefNo(Moduller.Kasa)
                        Fis.SetEtaRefNo(Moduller.Kasa, KasaRefNo + 1)
                    End If

                    ' Fetched on every call, also when the cash number is reused.
                    EvrakNo = Fis.GetEtaEvrakNo(Moduller.Kasa, 2)

                    ' The invoice's own type, looked up in the invoice module, supplies
                    ' FATFTKASFTNO. That value is stored as the type on the cash header and lines.
                    Dim ParamFisMan As New ManageFisTip(Command, Fatura.FATFISTIPI, Moduller.Fatura, MasterName)

                    Dim ParamFatGen As MdlFisTip.FaturaGenel = ParamFisMan.ParamFisTip.FaturaGenel
                    Dim ParamFat As MdlFisTip.Fatura = ParamFisMan.ParamFisTip.Fatura

                    ' The header names the first row's box. Each line below names its own row's
                    ' box.
                    Dim KasaCari As String = Toplam.Rows(0)("KASKOD").ToString
                    Dim KasaAdi As String = Toplam.Rows(0)("KASADI").ToString

                    'Ana Fis Aktatılıyor ----------------------------------
                    Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..KASAFIS(" & vbNewLine &
                                          "KASFISTAR,KASFISREFNO,KASFISTIPI,KASFISKAYONC," & vbNewLine &
                                          "KASFISOZELFIS,KASFISKAYNAK,KASFISGCFLAG," & vbNewLine &
                                          "KASFISMUHREFNO,KASFISKASKOD,KASFISKASADI,KASFISEVRAKNO1," & vbNewLine &
                                          "KASFISEVRAKNO2,KASFISEVRAKNO3,KASFISDOVTAR," & vbNewLine &
                                          "KASFISBORCTOP," & vbNewLine &
                                          "KASFISALACAKTOP," & vbNewLine &
                                          "KASFISDOVBORCTOP," & vbNewLine &
                                          "KASFISDOVALACAKTOP," & vbNewLine &
                                          "KASFISHAZTAR,KASFISHAZNOT,KASFISKONTKOD,KASFISKONTTAR," & vbNewLine &
                                          "KASFISKONTNOT,KASFISONAYKOD,KASFISONAYTAR,KASFISONAYNOT," & vbNewLine &
                                          "KASFISMASMER,KASFISSEVNO," & vbNewLine &
                                          "KASFISISYKOD,KASFISDOVKOD,KASFISDOVTUR,KASFISDOVKUR," & vbNewLine &
                                          "KASFISTRNTAR,KASFISTRNREFNO,KASFISTRNTIPI) " & vbNewLine &
                                          "VALUES(" & vbNewLine &
                                          "@P0,@P1,@P2,@P3," & vbNewLine &
                                          "@P4,'3',@P5," & vbNewLine &
                                          "@P6,@P7,@P8,@P9," & vbNewLine &
                                          "@P10,@P11,@P12," & vbNewLine &
                                          "@P13," & vbNewLine &
                                          "@P14," & vbNewLine &
                                          "@P15," & vbNewLine &
                                          "@P16," & vbNewLine &
                                          "@P17,@P18,@P19,@P20," & vbNewLine &
                                          "@P21,@P22,@P23,@P24," & vbNewLine &
                                          "@P25,@P26," & vbNewLine &
                                          "@P27,@P28,@P29,@P30," & vbNewLine &
                                          "@P31,@P32,@P33)"
                    ' The cash direction is the invoice's flipped, and the invoice grand total
                    ' fills one side only. For example, an invoice with flag 1 and total 1180
                    ' gives cash flag 2, debit 0 and credit 1180; flag 2 gives the reverse.
                    ' Foreign-currency totals follow the same rule.
                    SetValueParameters(Con.DateToSting(Fatura.FATFISTAR), KasaRefNo, ParamFat.FATFTKASFTNO, Fatura.FATFISKAYONC,
                                          Fatura.FATFISOZELFIS, (If(Fatura.FATFISGCFLAG = 1, "2", "1")),
                                          Fatura.FATFISMUHREFNO, KasaCari, KasaAdi, EvrakNo,
                                          Fatura.FATFISEVRAKNO1, Fatura.FATFISEVRAKNO3, Con.DateToSting(Fatura.FATFISDOVTAR),
                                          If(Fatura.FATFISGCFLAG = 2, Con.DecimalToSting(Fatura.FATFISGENTOPLAM), "0"),
                                          If(Fatura.FATFISGCFLAG = 1, Con.DecimalToSting(Fatura.FATFISGENTOPLAM), "0"),
                                          If(Fatura.FATFISGCFLAG = 2, Con.DecimalToSting(Fatura.FATFISGENDOVTOP), "0"),
                                          If(Fatura.FATFISGCFLAG = 1, Con.DecimalToSting(Fatura.FATFISGENDOVTOP), "0"),
                                          Con.DateToSting(Fatura.FATFISHAZTAR), Fatura.FATFISHAZNOT, Fatura.FATFISKONTKOD, Con.DateToSting(Fatura.FATFISKONTTAR),
                                          Fatura.FATFISKONTNOT, Fatura.FATFISONAYKOD, Con.DateToSting(Fatura.FATFISONAYTAR), Fatura.FATFISONAYNOT,
                                          Fatura.FATFISMASMER, Fatura.FATFISSEVNO,
                                          Fatura.FATFISISYKOD, Fatura.FATFISDOVKOD, Fatura.FATFISDOVTUR, Con.DecimalToSting(Fatura.FATFISDOVKUR),
                                          Con.DateToSting(Fatura.FATFISTRNTAR), Fatura.FATFISTRNREFNO, Fatura.FATFISTRNTIPI)
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()

                    Dim k As Integer = 0
                    For i As Integer = 0 To Toplam.Rows.Count - 1
                        ' Line order numbers run from 1 in the order of the totals rows.
                        k = i + 1
                        Dim FatTipNo As Integer = Toplam.Rows(i)("FFTTAMSAYI2").ToString,
                            EvrakNo1 As String = Toplam.Rows(i)("FFTEVRAKNO1").ToString,
                            Aciklama As String = Fatura.FATFISEVRAKNO1 + " NO LU " + ParamFat.FATFTACIKLAMA + " İLE " + Fatura.FATFISCARUNVAN

                        ' Descriptions of 80 or more characters after trimming are cut to their
                        ' first 79. For example, a 95-character text is stored as its first 79
                        ' characters; shorter text is stored untrimmed.
                        Aciklama = If(Aciklama.Trim.Length >= 80, Aciklama.Trim.Substring(0, 79), Aciklama.ToString)
                        ' An empty amount becomes 0. A due date equal to 01.01.1900 is replaced by
                        ' the invoice date.
                        Dim Tutar As Decimal = If(Toplam.Rows(i)("FFTTUTAR").ToString.Trim.Length = 0, 0, CDec(Toplam.Rows(i)("FFTTUTAR").ToString)),
                           DovKod As String = Toplam.Rows(i)("FFTDOVKOD").ToString,
                           DovTur As String = Toplam.Rows(i)("FFTDOVTUR").ToString,
                           DovTutar As Decimal = If(Toplam.Rows(i)("FFTDOVTUTAR").ToString.Trim.Length = 0, 0, CDec(Toplam.Rows(i)("FFTDOVTUTAR").ToString)),
                           VadeTar As Date = If(CDate(Toplam.Rows(i)("FFTVADETAR").ToString) = "01.01.1900", Fatura.FATFISTAR, CDate(Toplam.Rows(i)("FFTVADETAR").ToString))

                        ' The line's box comes from its own totals row, which may differ from the
                        ' header's box.
                        KasaCari = Toplam.Rows(i)("KASKOD").ToString
                        KasaAdi = Toplam.Rows(i)("KASADI").ToString

                        ' FFTBASLIK is stored as the line's business type code, and FFTTAMSAYI2 as
                        ' its business type number.
                        Dim EvrakAciklama As String = Toplam.Rows(i)("FFTBASLIK").ToString

                        Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..KASAHAR(" & vbNewLine &
                                          "KASHARTAR,KASHARREFNO,KASHARTIPI,KASHARKAYONC,                        /*1*/" & vbNewLine &
                                          "KASHAROZELFIS,KASHARKAYNAK,KASHARGCFLAG,                              /*2*/" & vbNewLine &
                                          "KASHARMUHREFNO,KASHARKASKOD,KASHARKASADI,                             /*3*/" & vbNewLine &
                                          "KASHARSIRANO,KASHARISTIPNO,KASHARISTIPKOD,                            /*4*/" & vbNewLine &
                                          "KASHARCARKOD,KASHARCARUNVAN,                                          /*5*/" & vbNewLine &
                                          "KASHAREVRAKNO,KASHARACIKLAMA,KASHARTUTAR,KASHARDOVKOD,                /*6*/" & vbNewLine &
                                          "KASHARDOVTUR,KASHARDOVTUTAR,                                          /*7*/" & vbNewLine &
                                          "KASHARNETTUTAR,KASHARVADETAR)                                         /*8*/" & vbNewLine &
                                          "VALUES(                                                              " & vbNewLine &
                                          "@P0,@P1,@P2,@P3,    /*1*/" & vbNewLine &
                                          "@P4,'3',@P5,            /*2*/" & vbNewLine &
                                          "@P6,@P7,@P8,                                                /*3*/" & vbNewLine &
                                          "@P9,@P10,@P11,                                                                     /*4*/" & vbNewLine &
                                          "@P12,@P13,                                                                  /*5*/" & vbNewLine &
                                          "@P14,@P15,@P16,@P17,                               /*6*/" & vbNewLine &
                                          "@P18,@P19,                                                                        /*7*/" & vbNewLine &
                                          "@P20,@P21)                                                      /*8*/"
                        ' The invoice's account code and name go on every line. The net amount
                        ' equals the amount, and the direction is the same flipped value the
                        ' header uses.
                        SetValueParameters(Con.DateToSting(Fatura.FATFISTAR), KasaRefNo, ParamFat.FATFTKASFTNO, Fatura.FATFISKAYONC,
                                          Fatura.FATFISOZELFIS, (If(Fatura.FATFISGCFLAG = 1, "2", "1")),
                                          Fatura.FATFISMUHREFNO, KasaCari, KasaAdi,
                                          k, FatTipNo, EvrakAciklama,
                                          Fatura.FATFISCARKOD, Fatura.FATFISCARUNVAN,
                                          EvrakNo1, Aciklama, Con.DecimalToSting(Tutar), DovKod,
                                          DovTur, Con.DecimalToSting(DovTutar),
                                          Con.DecimalToSting(Tutar), Con.DateToSting(VadeTar))
                        Command.ExecuteNonQuery()
                        Command.Parameters.Clear()

                    Next

                    Dim MizManage As New Mizan(Command)
                    ' Each distinct box among the totals rows is refreshed once, after all lines
                    ' are written.
                    For Each Kod As String In Toplam.AsEnumerable().Select(Function(r) r("KASKOD").ToString).Distinct()
                        MizManage.Kasa(Kod)
                    Next

                    ' Only the cash number and document number are set; the other numbers are 0.
                    Return New IResult With {.RefNo = KasaRefNo, .KarRefNo = 0, .MuhRefNo = 0, .CarRefNo = 0, .EvrakNo = EvrakNo}

                Else
                    Return New IResult
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Writes one cash voucher per distinct BANHARKARKOD among bank lines with BANHARISTIPNO
        ''' above 0 and BANHARKARTIP 2. All vouchers share one document number and store the first
        ''' voucher's number as their top number. Each box's balance is refreshed after its voucher
        ''' is written. Banka.BANFISTOPCARREFNO is overwritten on the caller's object.
        ''' </summary>
        Public Function BankaToKasa(ByVal Banka As ModelBankaGrup.BANKAFIS) As IResult
            Try
                Dim ToplamBankaHareket As IEnumerable(Of IGrouping(Of String, ModelBankaGrup.BANKAHAR)), TopAna As Integer = 0
                ' Grouping by box code is what gives one voucher per box; the groups are
                ' enumerated in the loop below.
                ToplamBankaHareket = Banka.BANKAHAREKET.Where(Function(x) x.BANHARISTIPNO > 0 And x.BANHARKARTIP = 2).GroupBy(Function(x) x.BANHARKARKOD)

                ' KasaRefNo is held as text and bound as text. The number plus 1 is what is handed
                ' to SetEtaRefNo after each voucher.
                Dim KasaRefNo As String = 0, Fis As New Genel(Command), EvrakNo As String = "", MizManage As New Mizan(Command)

                Dim ParamFisMan As New ManageFisTip(Command, Banka.BANFISTIPI, Moduller.Banka, MasterName)

                Dim ParamFatGen As MdlFisTip.BankaGenel = ParamFisMan.ParamFisTip.BankaGenel,
                            ParamFat As MdlFisTip.Banka = ParamFisMan.ParamFisTip.Banka

                ' Fetched once before the loop, so every voucher written by this call carries the
                ' same document number.
                EvrakNo = Fis.GetEtaEvrakNo(Moduller.Kasa, ParamFat.BANFTKASFTNO)

                For Each FB As IGrouping(Of String, ModelBankaGrup.BANKAHAR) In ToplamBankaHareket
                    ' Takes every bank line with the group's code, not only the lines that passed
                    ' the filter above. The list is never empty, since it contains the group's own
                    ' lines.
                    Dim ToplamCekSenet As List(Of ModelBankaGrup.BANKAHAR) = Banka.BANKAHAREKET.Where(Function(x) x.BANHARKARKOD = FB.Key).ToList
                    KasaRefNo = Fis.GetEtaRefNo(Moduller.Kasa)

                    ' TopAna is 0 on the first pass and takes that pass's cash number. Later
                    ' vouchers keep it. For example, boxes K1 and K2 numbered 700 and 701 both
                    ' store top number 700.
                    Banka.BANFISTOPCARREFNO = TopAna
                    If Banka.BANFISTOPCARREFNO = 0 Then
                        If TopAna = 0 Then TopAna = KasaRefNo
                    End If

                    ' These sums feed the crossed header totals. For example, bank debits of 200
                    ' on flag-1 lines and credits of 50 on flag-2 lines give a cash debit of 50
                    ' and a cash credit of 200. Foreign-currency sums follow the same rule.
                    Dim ToplamTahsilBorc As Decimal = ToplamCekSenet.Where(Function(x) x.BANHARGCFLAG = 1).Sum(Function(x) x.BANHARBORC),
                        ToplamTahsilAlacak As Decimal = ToplamCekSenet.Where(Function(x) x.BANHARGCFLAG = 2).Sum(Function(x) x.BANHARALACAK),
                        ToplamOdemeBorc As Decimal = ToplamCekSenet.Where(Function(x) x.BANHARGCFLAG = 1).Sum(Function(x) x.BANHARDOVBORC),
                        ToplamOdemeAlacak As Decimal = ToplamCekSenet.Where(Function(x) x.BANHARGCFLAG = 2).Sum(Function(x) x.BANHARDOVALACAK)


                    ' The header's box code and name come from the group's first line. The
                    ' direction is the bank voucher's own flag, unflipped.
                    Dim ilkkayit As ModelBankaGrup.BANKAHAR = ToplamCekSenet.FirstOrDefault

                    'Ana Fis Aktatılıyor ----------------------------------
                    Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..KASAFIS(" & vbNewLine &
                                          "KASFISTAR,KASFISREFNO,KASFISTIPI,KASFISKAYONC," & vbNewLine &
                                          "KASFISOZELFIS,KASFISKAYNAK,KASFISGCFLAG," & vbNewLine &
                                          "KASFISMUHREFNO,KASFISKASKOD,KASFISKASADI,KASFISEVRAKNO1," & vbNewLine &
                                          "KASFISEVRAKNO2,KASFISEVRAKNO3,KASFISDOVTAR," & vbNewLine &
                                          "KASFISBORCTOP," & vbNewLine &
                                          "KASFISALACAKTOP," & vbNewLine &
                                          "KASFISDOVBORCTOP," & vbNewLine &
                                          "KASFISDOVALACAKTOP," & vbNewLine &
                                          "KASFISHAZTAR,KASFISHAZNOT,KASFISKONTKOD,KASFISKONTTAR," & vbNewLine &
                                          "KASFISKONTNOT,KASFISONAYKOD,KASFISONAYTAR,KASFISONAYNOT," & vbNewLine &
                                          "KASFISMASMER,KASFISSEVNO," & vbNewLine &
                                          "KASFISISYKOD,KASFISDOVKOD,KASFISDOVTUR,KASFISDOVKUR," & vbNewLine &
                                          "KASFISTRNTAR,KASFISTRNREFNO,KASFISTRNTIPI,KASFISTOPREFNO) " & vbNewLine &
                                          "VALUES(" & vbNewLine &
                                          "@P0,@P1,@P2,@P3," & vbNewLine &
                                          "@P4,'39',@P5," & vbNewLine &
                                          "@P6,@P7,@P8,@P9," & vbNewLine &
                                          "@P10,@P11,@P12," & vbNewLine &
                                          "@P13," & vbNewLine &
                                          "@P14," & vbNewLine &
                                          "@P15," & vbNewLine &
                                          "@P16," & vbNewLine &
                                          "@P17,@P18,@P19,@P20," & vbNewLine &
                                          "@P21,@P22,@P23,@P24," & vbNewLine &
                                          "@P25,@P26," & vbNewLine &
                                          "@P27,@P28,@P29,@P30," & vbNewLine &
                                          "@P31,@P32,@P33,@P34)"
                    ' 35 values, @P0 to @P34. The last value is the shared top number, so
                    ' DeleteKasaTopRefFis can remove all vouchers from one bank voucher together.
                    SetValueParameters(Con.DateToSting(Banka.BANFISTAR), KasaRefNo, ParamFat.BANFTKASFTNO, Banka.BANFISKAYONC,
                                          Banka.BANFISOZELFIS, Banka.BANFISGCFLAG,
                                          Banka.BANFISMUHREFNO, ilkkayit.BANHARKARKOD, ilkkayit.BANHARKARUNVAN, EvrakNo,
                                          Banka.BANFISEVRAKNO1, Banka.BANFISEVRAKNO3, Con.DateToSting(Banka.BANFISDOVTAR),
                                          Con.DecimalToSting(ToplamTahsilAlacak),
                                          Con.DecimalToSting(ToplamTahsilBorc),
                                          Con.DecimalToSting(ToplamOdemeAlacak),
                                          Con.DecimalToSting(ToplamOdemeBorc),
                                          Con.DateToSting(Banka.BANFISHAZTAR), Banka.BANFISHAZNOT, Banka.BANFISKONTKOD, Con.DateToSting(Banka.BANFISKONTTAR),
                                          Banka.BANFISKONTNOT, Banka.BANFISONAYKOD, Con.DateToSting(Banka.BANFISONAYTAR), Banka.BANFISONAYNOT,
                                          Banka.BANFISMASMER, Banka.BANFISSEVNO,
                                          Banka.BANFISISYKOD, Banka.BANFISDOVKOD, Banka.BANFISDOVTUR, Con.DecimalToSting(Banka.BANFISDOVKUR),
                                          Con.DateToSting(Banka.BANFISTRNTAR), Banka.BANFISTRNREFNO, Banka.BANFISTRNTIPI, TopAna)
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()

                    Dim k As Integer = 0
                    For Each cs As ModelBankaGrup.BANKAHAR In ToplamCekSenet
                        ' k restarts at 1 for each voucher, numbering its lines in list order.
                        k = k + 1
                        ' The description joins the bank type code and the line's business type
                        ' code.
                        Dim EvrakAciklama As String = ParamFatGen.BANGENFTKOD + "," + cs.BANHARISTIPKOD + " EVRAK İLE"

                        Command.CommandText = "INSERT INTO " + Islemler.SirketName + "..KASAHAR(" & vbNewLine &
                                          "KASHARTAR,KASHARREFNO,KASHARTIPI,KASHARKAYONC,                        /*1*/" & vbNewLine &
                                          "KASHAROZELFIS,KASHARKAYNAK,KASHARGCFLAG,                              /*2*/" & vbNewLine &
                                          "KASHARMUHREFNO,KASHARKASKOD,KASHARKASADI,                             /*3*/" & vbNewLine &
                                          "KASHARSIRANO,KASHARISTIPNO,KASHARISTIPKOD,                            /*4*/                                     " & vbNewLine &
                                          "KASHAREVRAKNO,KASHARACIKLAMA,KASHARTUTAR,KASHARDOVKOD,                /*6*/" & vbNewLine &
                                          "KASHARDOVTUR,KASHARDOVTUTAR,                                          /*7*/" & vbNewLine &
                                          "KASHARTOPREFNO,KASHARNETTUTAR,KASHARVADETAR)                          /*8*/" & vbNewLine &
                                          "VALUES(                                                              " & vbNewLine &
                                          "@P0,@P1,@P2,@P3,                      /*1*/" & vbNewLine &
                                          "@P4,'39',@P5,                              /*2*/" & vbNewLine &
                                          "@P6,@P7,@P8,                                                 /*3*/" & vbNewLine &
                                          "@P9,@P10,@P11,                                                 /*4*/" & vbNewLine &
                                          "@P12,@P13,@P14,@P15,      /*6*/" & vbNewLine &
                                          "@P16,@P17,                                                           /*7*/" & vbNewLine &
                                          "@P18,@P19,@P20)                        /*8*/"
                        ' Each line's direction is the bank line's flipped, with 1 becoming 2 and
                        ' anything else 1. Its amount is the debit when positive, otherwise the
                        ' credit. For example, debit 0 and credit 150 gives 150, which is also
                        ' stored as the net amount.
                        SetValueParameters(Con.DateToSting(cs.BANHARTAR), KasaRefNo, ParamFat.BANFTKASFTNO, cs.BANHARKAYONC,
                                          cs.BANHAROZELFIS, If(cs.BANHARGCFLAG = 1, "2", "1"),
                                          cs.BANHARMUHREFNO, cs.BANHARKARKOD, cs.BANHARKARUNVAN,
                                          k, cs.BANHARISTIPNO, cs.BANHARISTIPKOD,
                                          Banka.BANFISEVRAKNO1, EvrakAciklama, Con.DecimalToSting(If(cs.BANHARBORC > 0, cs.BANHARBORC, cs.BANHARALACAK)), cs.BANHARDOVKOD,
                                          cs.BANHARDOVTUR, Con.DecimalToSting(If(cs.BANHARDOVBORC > 0, cs.BANHARDOVBORC, cs.BANHARDOVALACAK)),
                                          TopAna, Con.DecimalToSting(If(cs.BANHARBORC > 0, cs.BANHARBORC, cs.BANHARALACAK)), Con.DateToSting(cs.BANHARVADETAR))
                        Command.ExecuteNonQuery()
                        Command.Parameters.Clear()
                    Next

                    ' Each voucher advances the counter by one, so the next group's GetEtaRefNo
                    ' gets a new number.
                    Fis.SetEtaRefNo(Moduller.Kasa, KasaRefNo + 1)
                    ' Refreshes the group's box right after its voucher is written.
                    MizManage.Kasa(FB.Key)
                Next

                ' RefNo is the first voucher's number, which is also the shared top number. If no
                ' line qualified, RefNo is 0, though a document number was still fetched. An
                ' exception is passed on to the caller.
                Return New IResult With {.RefNo = TopAna, .EvrakNo = EvrakNo, .KarRefNo = 0, .MuhRefNo = 0}
            Catch ex As Exception
                Throw ex

            End Try
        End Function

        ''' <summary>
        ''' Result of one written voucher. Fields a method does not set keep their defaults, 0 or
        ''' Nothing, so callers tell an empty result by RefNo 0.
        ''' </summary>
        Public Class IResult
            Public RefNo As Integer
            Public KarRefNo As Integer
            Public MuhRefNo As Integer
            Public CarRefNo As Integer
            Public EvrakNo As String
        End Class
        ''' <summary>
        ''' Returns the invoice totals rows with FFTTAMSAYI2 equal to 2, plus the KASKOD and KASADI
        ''' of the card whose code matches FFTKARTKOD. Both are empty strings when no card matches.
        ''' It returns Nothing if the query throws, and clears the parameters on every path.
        ''' </summary>
        Public Function FatfisToplamGetir(ByVal FatRefNo As String) As DataTable
            Try
                ' FATFISTOPLAM is read without the company prefix, unlike the KASAKART lookups in
                ' the same query.
                Command.CommandText = "SELECT FFTTAMSAYI2,FFTTUTAR,  ISNULL((SELECT TOP 1 KASKOD FROM " + Islemler.SirketName + "..KASAKART WITH(NOLOCK) WHERE KASKOD=FTOP.FFTKARTKOD ),'') AS KASKOD,
                                             ISNULL((SELECT TOP 1 KASADI FROM " + Islemler.SirketName + "..KASAKART WITH(NOLOCK) WHERE KASKOD=FTOP.FFTKARTKOD ),'') AS KASADI,
                                            * FROM FATFISTOPLAM FTOP WHERE FFTREFNO=@FFTREFNO and FFTTAMSAYI2='2'  /*2 Ödeme tiplerinde kasa*/"
                Command.Parameters.Clear()
                ' A Nothing number is bound as an empty string.
                Command.Parameters.AddWithValue("@FFTREFNO", If(FatRefNo, ""))
                Dim da As New SqlDataAdapter(Command)
                Dim dt As New DataTable
                da.Fill(dt)
                Return dt
            Catch x As Exception
                Return Nothing
            Finally
                Command.Parameters.Clear()
            End Try
        End Function

    End Class

End Namespace
