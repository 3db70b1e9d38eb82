' Writes invoices into a company database as a FATFIS header, FATHAR lines and FATFISTOPLAM total
' rows, and ties each invoice to stock, current-account, ledger, cash and bank records made by the
' other Manage classes. CreateFatura drives the whole path for each invoice: it reads the invoice
' type settings, removes a replaced invoice with its linked records, inserts the lines through
' CreateHareket while collecting ledger pairs, inserts the header and the totals rows through
' CreateFatfisToplam, creates the linked records and finally updates the header with their
' numbers. Every statement runs on the one SqlCommand given to the constructor, and each call
' overwrites its CommandText, so calls on one instance must run one after another.
' SelectFatFisToplam reads the address and shipping rows back by their topic codes.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Models.ModelFaturaGrup
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Enums.Eta
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.Eta.Models.ModelCariGrup
Imports ElleVel.Obredex.Data.Eta.Models.ModelMuhasebeGrup
Imports ElleVel.Obredex.Enums
Imports DevExpress.XtraReports
Imports ElleVel.Obredex.Data.Eta
Imports ElleVel.Obredex.Enums.Eta.Gcflag
Imports ElleVel.Obredex.Enums.Eta.FatFisTopKonu
Imports ElleVel.Obredex.Enums.Eta.FaturaTip

Namespace Data.Eta.Manage
''' <summary>
''' The constructors open the shared connection when it is not already open and build the helper
''' objects on it; the methods below never open or close it themselves.
''' </summary>
Public Class ManageFatura
    Inherits Models.ModelFaturaGrup

    ''' <summary>
    ''' Shared by every statement of this class and by the Genel, Mizan, Controls and Manage objects
    ''' created with it, so all of them run on one connection. Each statement replaces the previous
    ''' CommandText, and a reader opened on it must be closed before the next statement runs.
    ''' </summary>
    Dim Command As SqlCommand
    ''' <summary>
    ''' MasterName is handed unchanged to every ManageFisTip and Manage object built here. KulKod
    ''' goes to every Manage object and is also the user written to the company log after each
    ''' invoice.
    ''' </summary>
    Dim MasterName, KulKod As String
    Dim Msg As New Editors.Messages
    ''' <summary>
    ''' Con turns dates and decimals into the text placed inside the quoted SQL literals, and gives
    ''' the heading text stored with each address and shipping row of the totals table.
    ''' </summary>
    Dim Con As New Obredex.Convert
    ''' <summary>
    ''' Built on the same Command in Hazirla. Inside CreateFatura it supplies the ledger ref number,
    ''' while a separate local Genel instance supplies the invoice and document numbers.
    ''' </summary>
    Dim General As Genel
    Dim Mizan As Mizan
    ''' <summary>
    ''' One entry per invoice returned by CreateFatura. RefNo is the invoice number and EvrakNo the
    ''' document number used. The other numbers are the linked record numbers exactly as they were
    ''' written into the header by the final UPDATE.
    ''' </summary>
    Public Class IResult
        Public RefNo As Integer = 0
        Public CarRefNo As Integer = 0
        Public MuhRefNo As Integer = 0
        Public KasRefNo As Integer = 0
        Public BanRefNo As Integer = 0
        Public StkRefNo As Integer = 0
        Public EvrakNo As String = ""
    End Class
    ''' <summary>
    ''' Filled by SelectFatFisToplam, one field per totals topic code. A field whose topic row is
    ''' absent keeps the default shown here, so an invoice with no address rows gives empty strings,
    ''' 0 and the 1900 date.
    ''' </summary>
    Public Class FatFisTopResult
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
        ''' <summary>
        ''' This is the same text sentinel that CreateFatura compares the address date against
        ''' before writing topic 95. The text is converted to a Date when the object is created.
        ''' </summary>
        Public AdrTarih As Date = "01.01.1900"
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
    ''' Public switch read in CreateFatura. When it is False, no stock record is created and the
    ''' header gets stock number 0. The old stock record of a replaced invoice is still deleted,
    ''' because that step depends only on StokTekrarBaglanti.
    ''' </summary>
    Public StokBaglantisiKurma As Boolean = True
    ''' <summary>
    ''' Gates two steps together: deleting the stock record of a replaced invoice and creating the
    ''' new stock record. Keeping both under one flag keeps the header's stock number in step with
    ''' what exists.
    ''' </summary>
    Dim StokTekrarBaglanti As Boolean = True
    ''' <summary>
    ''' Leaves Islemler.SirketName as it stands, so the line, totals and delete statements use
    ''' whatever database name it already holds.
    ''' </summary>
    Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String)
        Hazirla(_Command, _MasterName, _KulKod)
    End Sub
    ''' <summary>
    ''' Sets Islemler.SirketName after Hazirla has run. From then on, CreateHareket,
    ''' CreateFatfisToplam, the delete methods and SelectFatFisToplam qualify their tables with this
    ''' database name.
    ''' </summary>
    Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String, _SirketName As String)
        Hazirla(_Command, _MasterName, _KulKod)
        Islemler.SirketName = _SirketName
    End Sub
    ''' <summary>
    ''' Takes over the caller's command and opens its connection if needed. The Genel and Mizan
    ''' helpers are built only after that, so they receive a command whose connection is ready.
    ''' </summary>
    Private Sub Hazirla(_Command As SqlCommand, _MasterName As String, _KulKod As String)
        Command = _Command
        ' An empty connection string is rejected before any Open call is tried. The exception goes
        ' straight to the constructor's caller, because nothing here catches it.
        If Command.Connection.ConnectionString = "" Then
            Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
        End If
        ' Any state other than Open leads to an Open call; an already open connection is reused as
        ' it is.
        If Command.Connection.State = ConnectionState.Open Then

        Else
            Command.Connection.Open()
        End If
        MasterName = _MasterName
        KulKod = _KulKod
        ' Both helpers get the same Command, so their statements share this connection and any
        ' transaction the caller attached to the command.
        General = New Genel(Command)
        Mizan = New Mizan(Command)
    End Sub
    ''' <summary>
    ''' Doubles single quotes so that a value can sit inside a '...' literal; for example a'b
    ''' becomes a''b. Nothing is returned unchanged, and concatenating Nothing yields empty text, so
    ''' the literal becomes ''.
    ''' </summary>
    Private Function SqlStr(Deger As String) As String
        If Deger Is Nothing Then
            Return Deger
        End If
        Return Deger.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Brackets a database name for the "name..TABLE" prefix and doubles any closing bracket inside
    ''' it; for example Co]1 becomes [Co]]1]. An empty or Nothing name comes back unchanged, so no
    ''' name appears before the dots.
    ''' </summary>
    Private Function SqlDb(Ad As String) As String
        If String.IsNullOrEmpty(Ad) Then
            Return Ad
        End If
        Return "[" & Ad.Replace("]", "]]") & "]"
    End Function
    ''' <summary>
    ''' Processes the invoices in list order and returns one IResult per invoice. Any exception is
    ''' rethrown as a plain Exception carrying the message and stack text. The failed account-code
    ''' check leaves through Exit Try without reaching Return, so the function then returns Nothing.
    ''' </summary>
    Public Function CreateFatura(sirketname As String, fatura As List(Of FATFIS)) As List(Of IResult)
        Try
            ' A company name given becomes Islemler.SirketName, also when an earlier call or
            ' constructor set another one. The header SELECT, INSERT and UPDATE here use the
            ' sirketname parameter, while the line, totals and delete statements and the linked
            ' records use Islemler.SirketName, so both must name the same database.
            If sirketname <> "" Then
                Islemler.SirketName = sirketname
            End If
            ' Mm is rebuilt three times per invoice: first for the invoice type itself, then for
            ' the ledger type and the account type that the invoice type's settings point to.
            Dim Mm As ManageFisTip
            Dim MuhasebeFis As New ManageMuhasebe(Command, MasterName, KulKod)
            Dim MuhFis As MdlFisTip.Muhasebe
            Dim MuhGenel As MdlFisTip.MuhasebeGenel
            Dim CariFis As New ManageMuhasebe(Command, MasterName, KulKod)
            Dim car As MdlFisTip.Cari
            Dim carGenel As MdlFisTip.CariGenel
            ' Columns.Muhasebe checks each line's account code before a ledger pair is built from
            ' that line.
            Dim Columns As New Controls(Command)
            ' A separate Genel instance on the same Command, used for new invoice ref numbers, for
            ' document numbers and for the company log.
            Dim GEN = New Genel(Command)
            ' Reset from the invoice type for every invoice. They repeat the module switch and the
            ' linked type number, and are used by the ledger check inside the line loop and by the
            ' account check further down.
            Dim MuhHesKullan As Integer = 0
            Dim MuhHesTipNo As Integer = 0
            Dim CarHesKullan As Integer = 0
            Dim CarHesTipNo As Integer = 0
            ' Gets one result per invoice that completes, in the same order as the input list.
            Dim Cevap As New List(Of IResult)
            ' Each invoice is finished completely before the next one starts: old records removed,
            ' lines, header, totals and linked records written, and the header updated.
            For Each fat As FATFIS In fatura
                ' Collects the discount, KDV, currency, general-discount and shipping rows of this
                ' invoice. CreateFatfisToplam sorts them by topic code when it writes them.
                Dim listtoplam As New List(Of FATFISTOPLAM)
                ' A missing invoice type stops the whole call. The message comes out wrapped by
                ' the Catch at the end of the method, and invoices earlier in the list have
                ' already been written.
                If fat.FATFISTIPI = 0 Then
                    Throw New Exception("Fatura Fiş Tipi Belirtiniz ...")
                End If
                Dim TarihStr As String = If(fat.FATFISTAR.Year = 1, Now.ToString("yyyyMMdd"), fat.FATFISTAR.ToString("yyyyMMdd"))
                ' A source of 0 becomes 3, the value the ledger branch in the line loop requires.
                ' For example, source 0 becomes 3 and ledger pairs can be built, while source 5
                ' stays 5, no pair is built and the ledger number ends up 0.
                Dim FatKaynak As Integer = If(fat.FATFISKAYNAK = 0, 3, fat.FATFISKAYNAK)
                'Filtreleme durumunda Fis olin içindeği kaynak 0 oluyor. Çünkü bir sql kullanılmıyor.
                fat.FATFISKAYNAK = FatKaynak
                ' The invoice type supplies two parts. FaturaGenel holds the module switches
                ' (FATGENFTSTK, FATGENFTCAR and the rest), the in/out flag and the record order.
                ' Fatura holds the linked type numbers and the document numbering used below.
                Mm = New ManageFisTip(Command, fat.FATFISTIPI, Moduller.Fatura, MasterName)
                Dim FATGENEL As MdlFisTip.FaturaGenel = Mm.ParamFisTip.FaturaGenel
                Dim FatParam As MdlFisTip.Fatura = Mm.ParamFisTip.Fatura
                Mm = New ManageFisTip(Command, FatParam.FATFTMUHFTNO, Moduller.Muhasebe, MasterName)
                MuhFis = Mm.ParamFisTip.Muhasebe
                MuhGenel = Mm.ParamFisTip.MuhasebeGenel
                Mm = New ManageFisTip(Command, FatParam.FATFTCARFTNO, Moduller.Cari, MasterName)
                car = Mm.ParamFisTip.Cari
                carGenel = Mm.ParamFisTip.CariGenel
                ' The type's in/out flag is copied onto the header and onto every line. It also
                ' sets the direction of the ledger pairs and, reversed, of the account line.
                Dim Gcflag As Gcflag = FATGENEL.FATGENFTTIP
                Dim CarKod As String = fat.FATFISCARKOD
                Dim RefNo As Integer = fat.FATFISREFNO
                Dim EvrakNo As String = fat.FATFISEVRAKNO1
                fat.FATFISKAYONC = FATGENEL.FATGENFTKAYONC
                fat.FATFISGCFLAG = Gcflag
                ' Nothing also counts as empty in this comparison. The new document number is
                ' written back into fat, so the header, the ledger lines and the account record
                ' all carry it.
                If EvrakNo = "" Then
                    EvrakNo = GEN.GetEtaEvrakNo(Moduller.Fatura, FatParam.FATFTEVRAKNO)
                    fat.FATFISEVRAKNO1 = EvrakNo
                End If
                ' A ref number of 0 means a new invoice. Any other value means the stored invoice
                ' with that number is replaced: its linked records and its own rows are deleted,
                ' and the same number is reused for the new rows.
                If RefNo = 0 Then
                    RefNo = GEN.GetEtaRefNo(Moduller.Fatura)
                    fat.FATFISREFNO = RefNo
                Else
                    Dim Rf As SqlDataReader
                    ' This read uses the sirketname parameter and NOLOCK. The reader is closed in
                    ' both branches because the same Command runs the deletes next.
                    Command.CommandText = "select top 1 * from " & SqlDb(sirketname) & "..FATFIS WITH(NOLOCK) WHERE FATFISREFNO='" & RefNo & "'"
                    Rf = Command.ExecuteReader
                    ' When no stored header exists, the linked numbers the caller put on fat stay
                    ' in place, and the records they name are still deleted below.
                    If Rf.Read Then
                        ' The stored header's linked numbers replace the caller's values, so the
                        ' deletions below remove exactly what the stored invoice points to.
                        fat.FATFISCARREFNO = Rf("FATFISCARREFNO").ToString.Trim
                        fat.FATFISSTKREFNO = Rf("FATFISSTKREFNO").ToString.Trim
                        fat.FATFISBANREFNO = Rf("FATFISBANREFNO").ToString.Trim
                        fat.FATFISKASREFNO = Rf("FATFISKASREFNO").ToString.Trim
                        fat.FATFISMUHREFNO = Rf("FATFISMUHREFNO").ToString.Trim
                        Rf.Close()
                    Else
                        Rf.Close()
                    End If

                    ' Each linked record is deleted only when its number is not 0. The account,
                    ' bank, cash and ledger numbers stay on fat after deletion and become the
                    ' starting values below.
                    If fat.FATFISCARREFNO <> 0 Then
                        Dim CariDelete As New ManageCari(Command, MasterName, KulKod)
                        CariDelete.DeleteCariFis(fat.FATFISCARREFNO)
                    End If
                    If fat.FATFISSTKREFNO <> 0 Then
                        ' The old stock record is only deleted under the same flag that allows a
                        ' new one to be created, and its number goes with it.
                        If StokTekrarBaglanti = True Then
                            Dim StokDelete As New ManageStok(Command, MasterName, KulKod)
                            StokDelete.DeleteStokFis(fat.FATFISSTKREFNO, sirketname)
                            fat.FATFISSTKREFNO = 0
                        End If
                    End If
                    If fat.FATFISBANREFNO <> 0 Then
                        Dim BankaDelete As New ManageBanka(Command, MasterName, KulKod)
                        BankaDelete.DeleteBankaFis(fat.FATFISBANREFNO)
                    End If
                    If fat.FATFISKASREFNO <> 0 Then
                        Dim KasaDelete As New ManageKasa(Command, MasterName, KulKod)
                        KasaDelete.DeleteKasaFis(fat.FATFISKASREFNO, True)
                    End If
                    If fat.FATFISMUHREFNO <> 0 Then
                        Dim MuhasebeDelete As New ManageMuhasebe(Command, MasterName, KulKod)
                        MuhasebeDelete.DeleteMuhasebeFis(fat.FATFISMUHREFNO)
                    End If
                    ' Removes the old header, lines and totals rows under this ref number, so the
                    ' inserts below can reuse it without duplicates.
                    DeleteFatFis(RefNo)
                End If
                ' These start from the header values, which are the replaced version's numbers or
                ' the caller's. Each creation step below overwrites its own number. The account,
                ' ledger, cash and bank numbers are set to 0 when the invoice type makes no such link.
                Dim StokRefNo As Integer = fat.FATFISSTKREFNO
                Dim CarRefNo As Integer = fat.FATFISCARREFNO
                Dim MuhRefNo As Integer = fat.FATFISMUHREFNO
                Dim KasRefNo As Integer = fat.FATFISKASREFNO
                Dim BanRefNo As Integer = fat.FATFISBANREFNO
                ' A linked record is created only when the type's module switch is 1 and its
                ' linked type number is not 0; the account record also needs a customer code. For
                ' example, with FATGENFTCAR 1, FATFTCARFTNO 5 and an empty FATFISCARKOD,
                ' CarFiisFlag stays False and the account number becomes 0.
                Dim StokFiisFlag As Boolean = False
                Dim CarFiisFlag As Boolean = False
                Dim KasFiisFlag As Boolean = False
                Dim MuhFiisFlag As Boolean = False
                Dim BanFiisFlag As Boolean = False
                If FATGENEL.FATGENFTSTK = 1 Then
                    StokFiisFlag = True
                    If FatParam.FATFTSTKFTNO = 0 Then
                        StokFiisFlag = False
                    Else
                        StokFiisFlag = True
                    End If
                End If

                If FATGENEL.FATGENFTCAR = 1 Then
                    CarFiisFlag = True
                    If FatParam.FATFTCARFTNO = 0 Then
                        CarFiisFlag = False
                    Else
                        If fat.FATFISCARKOD <> "" Then
                            CarFiisFlag = True
                        Else
                            CarFiisFlag = False
                        End If
                    End If
                End If
                If FATGENEL.FATGENFTMUH = 1 Then
                    MuhFiisFlag = True
                    If FatParam.FATFTMUHFTNO = 0 Then
                        MuhFiisFlag = False
                    Else
                        MuhFiisFlag = True
                    End If
                End If
                If FATGENEL.FATGENFTBAN = 1 Then
                    BanFiisFlag = True
                    If FatParam.FATFTBANFTNO = 0 Then
                        BanFiisFlag = False
                    Else
                        BanFiisFlag = True
                    End If
                End If
                If FATGENEL.FATGENFTKAS = 1 Then
                    KasFiisFlag = True
                    If FatParam.FATFTKASFTNO = 0 Then
                        KasFiisFlag = False
                    Else
                        KasFiisFlag = True
                    End If
                End If
                MuhHesKullan = FATGENEL.FATGENFTMUH
                MuhHesTipNo = FatParam.FATFTMUHFTNO
                CarHesKullan = FATGENEL.FATGENFTCAR
                CarHesTipNo = FatParam.FATFTCARFTNO
                ' Numbers both the invoice lines and their ledger pairs, starting at 1 for each
                ' invoice.
                Dim Sira As Integer = 1
                Dim SmrBrutToplam As Decimal = 0
                Dim SmrKdvMatrah As Decimal = 0
                Dim SmrKdvTutar As Decimal = 0
                Dim SmrGenelTplm As Decimal = 0
                ' Counts lines whose FATHARKODTIP is 1. When no line has that kind, the stock
                ' record is not created even if the type allows one.
                Dim Muhodemit As Integer = 0
                Dim Muhfislist As New List(Of MUHFIS)
                Dim Muhharlist As New List(Of MUHHAR)
                ' Each line receives the header's date, ref number, type, in/out flag, source,
                ' record order and customer code before it is inserted. The lines therefore always
                ' match the header, whatever the caller set on them.
                For Each dr As FATHAR In fat.FATHAREKET
                    ' A line with no depot code takes the header's main depot.
                    dr.FATHARDEPOKOD = If(dr.FATHARDEPOKOD = "", fat.FATFISANADEPO, dr.FATHARDEPOKOD)
                    dr.FATHARTAR = fat.FATFISTAR
                    dr.FATHARREFNO = RefNo
                    dr.FATHARSIRANO = Sira
                    dr.FATHARGCFLAG = Gcflag
                    dr.FATHARTIPI = FatParam.FATFTNO
                    dr.FATHARKAYNAK = fat.FATFISKAYNAK
                    dr.FATHARKAYONC = fat.FATFISKAYONC
                    dr.FATHARCARKOD = fat.FATFISCARKOD
                    SmrBrutToplam += dr.FATHARTUTAR
                    SmrKdvTutar += dr.FATHARKDVTUTAR
                    SmrKdvMatrah += dr.FATHARKDVMATRAH
                    SmrGenelTplm += dr.FATHARTOPLAMIND
                    ' Each line is inserted at once, before the header exists. A later failed
                    ' account check deletes these rows through DeleteFatHar.
                    CreateHareket(dr)
                    If dr.FATHARKODTIP = 1 Then
                        Muhodemit += 1
                    End If
                    ' A ledger pair is built only when all of these hold: the ledger flag is set,
                    ' the source is 3, the module switch is 1, the ledger type number is not 0,
                    ' and Islemler.Config(0).MdlMuhasebe is on.
                    If MuhFiisFlag = True Then
                        Dim Mhfs As New ManageMuhasebe(Command, MasterName, KulKod)
                        If fat.FATFISKAYNAK = 3 Then 'Fatura Tip
                            If MuhHesKullan = 1 And MuhHesTipNo <> 0 And Islemler.Config(0).MdlMuhasebe Then
                                If MuhRefNo = 0 Then
                                    ' Takes a ledger number only once per invoice, for the first
                                    ' qualifying line, and only when the header did not already
                                    ' carry one. The number is replaced later by the one
                                    ' InsertMuhasebeFis returns.
                                    MuhRefNo = General.GetEtaRefNo(Moduller.Muhasebe, Command)
                                End If
                                ' A line with a customer code and no account code is accepted as
                                ' it is. Otherwise the account code must pass Columns.Muhasebe. A
                                ' failed check removes the lines already inserted by CreateHareket
                                ' and leaves through Exit Try, so the function returns Nothing.
                                If dr.FATHARCARKOD <> "" And dr.FATHARMUHKOD = "" Then
                                    CarKod = dr.FATHARCARKOD
                                Else
                                    If Columns.Muhasebe(dr.FATHARMUHKOD) Then
                                    Else
                                        DeleteFatHar(RefNo)
                                        Exit Try
                                    End If
                                End If
                                Dim Btur As String = ""
                                ' The document kind is looked up again for every line with the
                                ' same arguments, so every pair of the invoice gets the same
                                ' value.
                                Btur = MuhasebeFis.BelgeTur(1, FATGENEL.FATGENFTNO, Moduller.Fatura)
                                ' Only lines with an account code produce a pair, so a line with a
                                ' customer code and no account code passes the check above but
                                ' adds nothing. The first row posts the line amount to the
                                ' customer code in the line's in/out direction.
                                If dr.FATHARMUHKOD <> "" Then
                                    Muhharlist.Add(New MUHHAR With {.MUHHARBATIPI = dr.FATHARGCFLAG,
                                                                    .MUHHARCINSI = MuhFis.MUHFTNO,
                                                                    .MUHHARSIRANO = Sira,
                                                                    .MUHHARACIKLAMA = dr.FATHARACIKLAMA,
                                                                    .MUHHARACIKLAMA1 = dr.FATHARACIKLAMA1,
                                                                    .MUHHARACIKLAMA2 = dr.FATHARACIKLAMA2,
                                                                    .MUHHARACIKLAMA3 = dr.FATHARACIKLAMA3,
                                                                    .MUHHARMASMER = dr.FATHARMASMER,
                                                                    .MUHHAREVRAKNO = fat.FATFISEVRAKNO1,
                                                                    .MUHHAREVRAKTAR = fat.FATFISTAR,
                                                                    .MUHHARKAYNAK = fat.FATFISKAYNAK,
                                                                    .MUHHARKAYITONC = MuhGenel.MUHGENFTKAYONC,
                                                                    .MUHHAROZELFLAG = MuhGenel.MUHGENFTOZELFIS,
                                                                    .MUHHARNO = fat.FATFISEVRAKNO1,
                                                                    .MUHHARTUTAR = dr.FATHARTUTAR,
                                                                    .MUHHAROZELKOD = dr.FATHAROZKOD,
                                                                    .MUHHARMUHKOD = dr.FATHARCARKOD,
                                                                    .MUHHARTAR = fat.FATFISTAR,
                                                                    .MUHHARREFNO = MuhRefNo,
                                                                    .MUHHARBELTUR = Btur})
                                    ' The second row posts the same amount to the line's account
                                    ' code in the opposite direction (1 gives 2, any other value
                                    ' gives 1), so each pair balances. For example, flag 1 and
                                    ' amount 100 give 100 on side 1 for the customer and 100 on
                                    ' side 2 for the account.
                                    Muhharlist.Add(New MUHHAR With {.MUHHARBATIPI = If(dr.FATHARGCFLAG = 1, 2, 1),
                                                                    .MUHHARCINSI = MuhFis.MUHFTNO,
                                                                    .MUHHARSIRANO = Sira,
                                                                    .MUHHARACIKLAMA = dr.FATHARACIKLAMA,
                                                                    .MUHHARACIKLAMA1 = dr.FATHARACIKLAMA1,
                                                                    .MUHHARACIKLAMA2 = dr.FATHARACIKLAMA2,
                                                                    .MUHHARACIKLAMA3 = dr.FATHARACIKLAMA3,
                                                                    .MUHHARMASMER = dr.FATHARMASMER,
                                                                    .MUHHAREVRAKNO = fat.FATFISEVRAKNO1,
                                                                    .MUHHAREVRAKTAR = fat.FATFISTAR,
                                                                    .MUHHARKAYNAK = fat.FATFISKAYNAK,
                                                                    .MUHHARKAYITONC = MuhGenel.MUHGENFTKAYONC,
                                                                    .MUHHAROZELFLAG = MuhGenel.MUHGENFTOZELFIS,
                                                                    .MUHHARNO = fat.FATFISEVRAKNO1,
                                                                    .MUHHARTUTAR = dr.FATHARTUTAR,
                                                                    .MUHHAROZELKOD = dr.FATHAROZKOD,
                                                                    .MUHHARMUHKOD = dr.FATHARMUHKOD,
                                                                    .MUHHARTAR = fat.FATFISTAR,
                                                                    .MUHHARREFNO = MuhRefNo,
                                                                    .MUHHARBELTUR = Btur})
                                End If
                            End If
                        End If
                    End If
                    ' Advances for every line, whether or not it produced a ledger pair.
                    Sira += 1
                Next
                ' All pairs of the invoice go into one ledger voucher, and it is only written when
                ' at least one pair exists. MUHFISNO is left empty. The ref number returned by
                ' InsertMuhasebeFis replaces the one reserved above; without a pair the invoice
                ' keeps no ledger number.
                If MuhFiisFlag = True Then
                    If Muhharlist.Count <> 0 Then
                        Muhfislist.Add(New MUHFIS With {.MUHFISBELTUR = MuhasebeFis.BelgeTur(1, FATGENEL.FATGENFTNO, Moduller.Cari),
                                                        .MUHFISCINSI = MuhHesTipNo,
                                                        .MUHFISHAZKOD = fat.FATFISHAZKOD,
                                                        .MUHFISKONTKOD = fat.FATFISKONTKOD,
                                                        .MUHFISHAZNOT = fat.FATFISHAZNOT,
                                                        .MUHFISHAZTAR = fat.FATFISHAZTAR,
                                                        .MUHFISKONTTAR = fat.FATFISKONTTAR,
                                                        .MUHFISONAYNOT = fat.FATFISONAYNOT,
                                                        .MUHFISISYKOD = fat.FATFISISYKOD,
                                                        .MUHFISKAYNAK = fat.FATFISKAYNAK,
                                                        .MUHFISOZELKOD1 = fat.FATFISOZKOD1,
                                                        .MUHFISOZELKOD2 = fat.FATFISOZKOD2,
                                                        .MUHFISOZELKOD3 = fat.FATFISOZKOD3,
                                                        .MUHFISBASFLAG = 0,
                                                        .MUHFISREFNO = MuhRefNo,
                                                        .MUHFISKAYITONC = MuhGenel.MUHGENFTKAYONC,
                                                        .MUHFISMASMER = fat.FATFISMASMER,
                                                        .MUHFISSEVNO = fat.FATFISSEVNO,
                                                        .MUHHARLIST = Muhharlist,
                                                        .MUHFISKONTNOT = fat.FATFISKONTNOT,
                                                        .MUHFISONAYKOD = fat.FATFISONAYKOD,
                                                        .MUHFISNO = "",
                                                        .MUHFISTAR = fat.FATFISTAR,
                                                        .MUHFISMATATEFLAG = MuhGenel.MUHGENFTTIP,
                                                        .MUHFISONAYTAR = fat.FATFISONAYTAR,
                                                        .MUHFISSAAT = Now.ToString("HH:mm"),
                                                        .MUHFISOZELFLAG = MuhGenel.MUHGENFTOZELFIS})
                        MuhRefNo = MuhasebeFis.InsertMuhasebeFis(Muhfislist)(0).RefNo
                    Else
                        MuhRefNo = 0
                    End If
                Else
                    MuhRefNo = 0
                End If
                ' Disables the stock record when no line counted above has FATHARKODTIP 1.
                If Muhodemit = 0 Then
                    StokFiisFlag = False
                End If
                ' One totals row per line-discount slot whose sum over all lines is positive, with
                ' topics 1 to 5 and both amount and base set to that sum. For example, slot-1
                ' discounts of 10 and 5 give a topic 1 row with 15 and 15.
                If fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT1) > 0 Then
                    Dim TplmIsk As New FATFISTOPLAM
                    TplmIsk.FFTKONU = 1
                    TplmIsk.FFTBASLIK = "Kal.İnd.1 (%)"
                    TplmIsk.FFTTUTAR = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT1)
                    TplmIsk.FFTMATRAH = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT1)
                    listtoplam.Add(TplmIsk)
                End If
                If fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT2) > 0 Then
                    Dim TplmIsk As New FATFISTOPLAM
                    TplmIsk.FFTKONU = 2
                    TplmIsk.FFTBASLIK = "Kal.İnd.2 (%)"
                    TplmIsk.FFTTUTAR = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT2)
                    TplmIsk.FFTMATRAH = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT2)
                    listtoplam.Add(TplmIsk)
                End If
                If fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT3) > 0 Then
                    Dim TplmIsk As New FATFISTOPLAM
                    TplmIsk.FFTKONU = 3
                    TplmIsk.FFTBASLIK = "Kal.İnd.3 (%)"
                    TplmIsk.FFTTUTAR = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT3)
                    TplmIsk.FFTMATRAH = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT3)
                    listtoplam.Add(TplmIsk)
                End If
                If fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT4) > 0 Then
                    Dim TplmIsk As New FATFISTOPLAM
                    TplmIsk.FFTKONU = 4
                    TplmIsk.FFTBASLIK = "Kal.İnd.4 (%)"
                    TplmIsk.FFTTUTAR = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT4)
                    TplmIsk.FFTMATRAH = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT4)
                    listtoplam.Add(TplmIsk)
                End If
                If fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT5) > 0 Then
                    Dim TplmIsk As New FATFISTOPLAM
                    TplmIsk.FFTKONU = 5
                    TplmIsk.FFTBASLIK = "Kal.İnd.5 (%)"
                    TplmIsk.FFTTUTAR = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT5)
                    TplmIsk.FFTMATRAH = fat.FATHAREKET.Sum(Function(x) x.FATHARISKYTUT5)
                    listtoplam.Add(TplmIsk)
                End If
                ' One KDV row per distinct rate, in the order the rates first appear. The topics
                ' are built as text, 101, 102 and so on. For example, rates 18, 8, 18 give 101 for
                ' 18, summing both 18 lines, and 102 for 8; a tenth rate would get 1010.
                Dim Grp1 = fat.FATHAREKET.GroupBy(Function(x) x.FATHARKDVYUZ)
                Dim i As Integer = 1
                For Each g In Grp1
                    Dim h = fat.FATHAREKET.Where(Function(k) k.FATHARKDVYUZ = g.Key).ToList
                    ' The heading shows the rate rounded to an integer by Convert.ToInt32, while
                    ' FFTKDVORAN keeps the exact rate.
                    listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = "10" & i, .FFTBASLIK = "KDV(%" & System.Convert.ToInt32(g.Key) & ")", .FFTTUTAR = h.Sum(Function(x) x.FATHARKDVTUTAR), .FFTMATRAH = h.Sum(Function(x) x.FATHARKDVMATRAH), .FFTKDVORAN = g.Key})
                    i += 1
                Next
                ' One currency row per non-empty currency code; a Nothing code is also skipped by
                ' the <> "" test. The topics run 201, 202 and so on, counting only the non-empty
                ' groups.
                Dim Grp = fat.FATHAREKET.GroupBy(Function(x) x.FATHARDOVKOD)
                Dim J As Integer = 1
                Dim Toplam As Decimal = 0
                For Each g In Grp.Where(Function(x) x.Key <> "")
                    Dim h = fat.FATHAREKET.Where(Function(k) k.FATHARDOVKOD = g.Key).ToList
                    Dim GrupToplam As Decimal = 0
                    For Each d In h
                        ' Each line starts from its currency amount and applies every positive
                        ' discount percent in turn to what remains. For example, 100 with 10% and
                        ' then 5% gives 90 and then 85.5. Lines whose currency amount is 0 add
                        ' nothing.
                        Toplam = d.FATHARDOVTUTAR
                        If Toplam = 0 Then

                        Else
                            If d.FATHARISKYUZ1 > 0 Then
                                Toplam -= ((Toplam * d.FATHARISKYUZ1) / 100)
                            End If
                            If d.FATHARISKYUZ2 > 0 Then
                                Toplam -= ((Toplam * d.FATHARISKYUZ2) / 100)
                            End If
                            If d.FATHARISKYUZ3 > 0 Then
                                Toplam -= ((Toplam * d.FATHARISKYUZ3) / 100)
                            End If
                            If d.FATHARISKYUZ4 > 0 Then
                                Toplam -= ((Toplam * d.FATHARISKYUZ4) / 100)
                            End If
                            If d.FATHARISKYUZ5 > 0 Then
                                Toplam -= ((Toplam * d.FATHARISKYUZ5) / 100)
                            End If
                            GrupToplam += Toplam
                        End If
                    Next
                    ' A group whose discounted sum is not positive writes no row, but J still
                    ' advances. For example, if USD sums to 0 and EUR to 50, only topic 202 is
                    ' written, for EUR.
                    If GrupToplam > 0 Then
                        listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = "20" & J, .FFTBASLIK = "DÖVİZ(" & g.Key & ")", .FFTTUTAR = GrupToplam, .FFTDOVKOD = g.Key})
                    End If
                    J += 1
                Next
                ' Topic 31 is written only when a general discount exists. Its base is the goods
                ' total minus the line-discount total, and its rate is the discount as a
                ' percentage of that base. For example, goods 1000, line discounts 100 and general
                ' discount 90 give base 900 and rate 10.00.
                If fat.FATFISGENINDTOP > 0 Then
                    Dim TplmIsk As New FATFISTOPLAM
                    TplmIsk.FFTKONU = "31"
                    TplmIsk.FFTBASLIK = "Genel İndirim 1"
                    TplmIsk.FFTTUTAR = fat.FATFISGENINDTOP.ToString("n2")
                    TplmIsk.FFTMATRAH = fat.FATFISMALTOP - fat.FATFISKALINDYTOP
                    ' With a base of 0, the rate is left unset instead of dividing by zero.
                    If TplmIsk.FFTMATRAH <> 0 Then
                        TplmIsk.FFTORAN = ((fat.FATFISGENINDTOP / TplmIsk.FFTMATRAH) * 100).ToString("n2")
                    End If
                    listtoplam.Add(TplmIsk)
                End If
                ' These three header totals are always recalculated from the lines, replacing
                ' whatever the caller set. For example, bases 100 and 50 with KDV 18 and 9 give
                ' base 150, KDV 27 and a general total of 177.
                fat.FATFISGENTOPLAM = SmrKdvMatrah + SmrKdvTutar
                fat.FATFISKDVMATRAHI = SmrKdvMatrah
                fat.FATFISKDVTUTARI = SmrKdvTutar
                ' The header is written with the linked numbers it has at this point: the replaced
                ' invoice's values, the caller's values, or 0 for a deleted stock record. The
                ' UPDATE at the end overwrites them. Text values are quoted through SqlStr, dates
                ' and decimals go through Con, and flags and integers are inserted as they are.
                Command.CommandText = "INSERT INTO " & SqlDb(sirketname) & "..FATFIS" &
                    "(FATFISTAR,FATFISREFNO,FATFISTIPI,FATFISGCFLAG,FATFISKAYONC,FATFISIPTALFLAG,FATFISKAYNAK,
FATFISSTKREFNO,FATFISCARREFNO,FATFISMUHREFNO,FATFISKASREFNO,FATFISBANREFNO,FATFISKAPFLAG,FATFISBASFLAG,FATFISOZELFIS,FATFISDEPOFLAG,FATFISIADEFLAG,
FATFISKDVDAHILFLAG,FATFISTEVKIFATFLAG,FATFISANADEPO,FATFISPARTIKOD,FATFISODEMEKOD,FATFISSATKOD,FATFISMASMER,FATFISCARKOD,FATFISCARUNVAN,FATFISADRESNO,
FATFISADRES1,FATFISADRES2,FATFISADRES3,FATFISPOSTAKOD,FATFISULKE,FATFISIL,FATFISILCE,FATFISVERDAIRE,FATFISVERHESNO,FATFISSAAT,FATFISVADETAR,FATFISKDVVADETAR,
FATFISIRSTAR,FATFISIRSNO,FATFISEVRAKNO1,FATFISEVRAKNO2,FATFISEVRAKNO3,FATFISOZKOD1,FATFISOZKOD2,FATFISOZKOD3,FATFISACIKLAMA1,FATFISACIKLAMA2,FATFISACIKLAMA3,
FATFISHAZKOD,FATFISHAZTAR,FATFISHAZNOT,FATFISKONTKOD,FATFISKONTTAR,FATFISKONTNOT,FATFISONAYKOD,FATFISONAYTAR,FATFISONAYNOT,FATFISKDVORANI,FATFISMALTOP,
FATFISKALINDYTOP,FATFISKALINDTTOP,FATFISSATINDTOP,FATFISGENINDTOP,FATFISSATMASTOP,FATFISGENMASTOP,FATFISBRUTTOPLAM,FATFISKDVMATRAHI,FATFISKDVTUTARI,FATFISARATOPLAM,
FATFISKDVALTIINDTOP,FATFISKDVALTIEKTOP,FATFISGENTOPLAM,FATFISTEVTUTAR,FATFISDOVTAR,FATFISDOVKOD,FATFISDOVTUR,FATFISDOVKUR,FATFISGENDOVTOP,FATFISTEVNO,FATFISTEVORAN,
FATFISSEVNO,FATFISISYKOD,FATFISOTVFLAG,FATFISOTVKDVBLOKAJ,FATFISTOPOTV,FATFISTOPOTUT,FATFISTCKIMLIKNO,FATFISTRNTAR,FATFISTRNREFNO,FATFISTRNTIPI,FATFISEFATFLAG,
FATFISEKVERGIINDTOP,FATFISEKVERGIILVTOP,FATFISEKVERGITOP,FATFISDISTIP,FATFISDISKOD,FATFISKASKOD,FATFISKSYKOD) VALUES('" & Con.DateToSting(fat.FATFISTAR) & "',
'" & RefNo & "','" & fat.FATFISTIPI & "','" & fat.FATFISGCFLAG & "','" & fat.FATFISKAYONC & "','" & fat.FATFISIPTALFLAG & "','" & fat.FATFISKAYNAK & "',
'" & fat.FATFISSTKREFNO & "','" & fat.FATFISCARREFNO & "','" & fat.FATFISMUHREFNO & "','" & fat.FATFISKASREFNO & "','" & fat.FATFISBANREFNO & "','" & fat.FATFISKAPFLAG & "',
'" & fat.FATFISBASFLAG & "','" & fat.FATFISOZELFIS & "','" & fat.FATFISDEPOFLAG & "','" & fat.FATFISIADEFLAG & "','" & fat.FATFISKDVDAHILFLAG & "',
'" & fat.FATFISTEVKIFATFLAG & "','" & SqlStr(fat.FATFISANADEPO) & "','" & SqlStr(fat.FATFISPARTIKOD) & "','" & SqlStr(fat.FATFISODEMEKOD) & "','" & SqlStr(fat.FATFISSATKOD) & "',
'" & SqlStr(fat.FATFISMASMER) & "','" & SqlStr(fat.FATFISCARKOD) & "','" & SqlStr(fat.FATFISCARUNVAN) & "','" & fat.FATFISADRESNO & "','" & SqlStr(fat.FATFISADRES1) & "','" & SqlStr(fat.FATFISADRES2) & "',
'" & SqlStr(fat.FATFISADRES3) & "','" & SqlStr(fat.FATFISPOSTAKOD) & "','" & SqlStr(fat.FATFISULKE) & "','" & SqlStr(fat.FATFISIL) & "','" & SqlStr(fat.FATFISILCE) & "','" & SqlStr(fat.FATFISVERDAIRE) & "',
'" & SqlStr(fat.FATFISVERHESNO) & "','" & SqlStr(fat.FATFISSAAT) & "','" & Con.DateToSting(fat.FATFISVADETAR) & "','" & Con.DateToSting(fat.FATFISKDVVADETAR) & "',
'" & Con.DateToSting(fat.FATFISIRSTAR) & "','" & SqlStr(fat.FATFISIRSNO) & "','" & SqlStr(fat.FATFISEVRAKNO1) & "','" & SqlStr(fat.FATFISEVRAKNO2) & "','" & SqlStr(fat.FATFISEVRAKNO3) & "',
'" & SqlStr(fat.FATFISOZKOD1) & "','" & SqlStr(fat.FATFISOZKOD2) & "','" & SqlStr(fat.FATFISOZKOD3) & "','" & SqlStr(fat.FATFISACIKLAMA1) & "','" & SqlStr(fat.FATFISACIKLAMA2) & "','" & SqlStr(fat.FATFISACIKLAMA3) & "',
'" & SqlStr(fat.FATFISHAZKOD) & "','" & Con.DateToSting(fat.FATFISHAZTAR) & "','" & SqlStr(fat.FATFISHAZNOT) & "','" & SqlStr(fat.FATFISKONTKOD) & "','" & Con.DateToSting(fat.FATFISKONTTAR) & "',
'" & SqlStr(fat.FATFISKONTNOT) & "','" & SqlStr(fat.FATFISONAYKOD) & "','" & Con.DateToSting(fat.FATFISONAYTAR) & "','" & SqlStr(fat.FATFISONAYNOT) & "',
'" & Con.DecimalToSting(fat.FATFISKDVORANI) & "','" & Con.DecimalToSting(fat.FATFISMALTOP) & "','" & Con.DecimalToSting(fat.FATFISKALINDYTOP) & "',
'" & Con.DecimalToSting(fat.FATFISKALINDTTOP) & "','" & Con.DecimalToSting(fat.FATFISSATINDTOP) & "','" & Con.DecimalToSting(fat.FATFISGENINDTOP) & "',
'" & Con.DecimalToSting(fat.FATFISSATMASTOP) & "','" & Con.DecimalToSting(fat.FATFISGENMASTOP) & "','" & Con.DecimalToSting(fat.FATFISBRUTTOPLAM) & "',
'" & Con.DecimalToSting(fat.FATFISKDVMATRAHI) & "','" & Con.DecimalToSting(fat.FATFISKDVTUTARI) & "','" & Con.DecimalToSting(fat.FATFISARATOPLAM) & "',
'" & Con.DecimalToSting(fat.FATFISKDVALTIINDTOP) & "','" & Con.DecimalToSting(fat.FATFISKDVALTIEKTOP) & "','" & Con.DecimalToSting(fat.FATFISGENTOPLAM) & "',
'" & Con.DecimalToSting(fat.FATFISTEVTUTAR) & "','" & Con.DateToSting(fat.FATFISDOVTAR) & "','" & SqlStr(fat.FATFISDOVKOD) & "','" & SqlStr(fat.FATFISDOVTUR) & "',
'" & Con.DecimalToSting(fat.FATFISDOVKUR) & "','" & Con.DecimalToSting(fat.FATFISGENDOVTOP) & "','" & fat.FATFISTEVNO & "','" & Con.DecimalToSting(fat.FATFISTEVORAN) & "',
'" & fat.FATFISSEVNO & "','" & SqlStr(fat.FATFISISYKOD) & "','" & fat.FATFISOTVFLAG & "','" & fat.FATFISOTVKDVBLOKAJ & "','" & Con.DecimalToSting(fat.FATFISTOPOTV) & "',
'" & Con.DecimalToSting(fat.FATFISTOPOTUT) & "','" & SqlStr(fat.FATFISTCKIMLIKNO) & "','" & Con.DateToSting(fat.FATFISTRNTAR) & "','" & fat.FATFISTRNREFNO & "',
'" & fat.FATFISTRNTIPI & "','" & fat.FATFISEFATFLAG & "','" & Con.DecimalToSting(fat.FATFISEKVERGIINDTOP) & "','" & Con.DecimalToSting(fat.FATFISEKVERGIILVTOP) & "',
'" & Con.DecimalToSting(fat.FATFISEKVERGITOP) & "','" & fat.FATFISDISTIP & "','" & SqlStr(fat.FATFISDISKOD) & "','" & SqlStr(fat.FATFISKASKOD) & "','" & SqlStr(fat.FATFISKSYKOD) & "')"
                Command.ExecuteNonQuery()
                ' Address rows are kept in their own list so they are written before the totals
                ' list. Each topic code 80 to 91 matches a Select Case branch in
                ' SelectFatFisToplam.
                Dim ToplamAdres As New List(Of FATFISTOPLAM)
                ' Only Nothing skips a row; an empty string still writes one with empty text.
                If fat.FATFISSEVKADR1 IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 85, .FFTACIKLAMA1 = fat.FATFISSEVKADR1,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatAdres1)})
                End If
                If fat.FATFISSEVKADR2 IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 86, .FFTACIKLAMA1 = fat.FATFISSEVKADR2,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatAdres2)})
                End If
                If fat.FATFISSEVKADR3 IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 87, .FFTACIKLAMA1 = fat.FATFISSEVKADR3,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatAdres3)})
                End If
                If fat.FATFISSEVKADRIL IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 89, .FFTACIKLAMA1 = fat.FATFISSEVKADRIL,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatIl)})
                End If
                If fat.FATFISSEVKADRILCE IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 90, .FFTACIKLAMA1 = fat.FATFISSEVKADRILCE,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatIlce)})
                End If
                If fat.FATFISSEVKADRULKE IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 88, .FFTACIKLAMA1 = fat.FATFISSEVKADRULKE,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatUlke)})
                End If
                If fat.FATFISSEVKADRPOSTA IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 91, .FFTACIKLAMA1 = fat.FATFISSEVKADRPOSTA,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatPosta)})
                End If
                If fat.FATFISSEVKADRTELEFON IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 84, .FFTACIKLAMA1 = fat.FATFISSEVKADRTELEFON,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatTelefon)})
                End If
                If fat.FATFISSEVKADRYETKILI IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 83, .FFTACIKLAMA1 = fat.FATFISSEVKADRYETKILI,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrFatYetkili)})
                End If
                If fat.FATFISADRFATTELEFON IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 82, .FFTACIKLAMA1 = fat.FATFISADRFATTELEFON,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrTelefon)})
                End If
                If fat.FATFISADRFATYETKILI IsNot Nothing Then
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 81, .FFTACIKLAMA1 = fat.FATFISADRFATYETKILI,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrYetkili)})
                End If
                ' Topic 80 keeps the address number in FFTTAMSAYI1 and is skipped only when the
                ' value is DBNull.
                If IsDBNull(fat.FATFISSEVKADRNO) Then
                Else
                    ToplamAdres.Add(New FATFISTOPLAM With {.FFTKONU = 80, .FFTTAMSAYI1 = fat.FATFISSEVKADRNO,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrTipNo)})
                End If
                ' Carrier, tax-number, date, tracking, e-mail and sending-way rows go into the
                ' totals list, so they are written and sorted together with the amount rows.
                If fat.FATFISADRTASKOD IsNot Nothing Then
                    listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = 92, .FFTACIKLAMA1 = fat.FATFISADRTASKOD,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrTasKod)})
                End If
                If fat.FATFISADRTASYETKILI IsNot Nothing Then
                    listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = 93, .FFTACIKLAMA1 = fat.FATFISADRTASYETKILI,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrTasYetkili)})
                End If
                If fat.FATFISADRVERHESNO IsNot Nothing Then
                    listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = 94, .FFTACIKLAMA1 = fat.FATFISADRVERHESNO,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrVerHesNo)})
                End If
                ' Only a date equal to the 01.01.1900 sentinel skips topic 95; the date is stored
                ' in FFTVADETAR, where SelectFatFisToplam reads it.
                If fat.FATFISADRTARIH <> "01.01.1900" Then
                    listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = 95, .FFTVADETAR = fat.FATFISADRTARIH,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrTarih)})
                End If
                If fat.FATFISADRTAKIPNO IsNot Nothing Then
                    listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = 96, .FFTACIKLAMA1 = fat.FATFISADRTAKIPNO,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(AdrTakipno)})
                End If
                If fat.FATFISEPOSTA IsNot Nothing Then
                    listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = 6755, .FFTACIKLAMA1 = fat.FATFISEPOSTA,
                                    .FFTBASLIK = Con.EnumToDescriptionStr(Eposta)})
                End If
                If fat.FATFISGONDERIMSEKLI IsNot Nothing Then
                    ' Numeric text is stored as an integer and anything else as 0. For example,
                    ' "2" stores 2 and "mail" stores 0.
                    listtoplam.Add(New FATFISTOPLAM With {.FFTKONU = 6754, .FFTTAMSAYI1 = If(IsNumeric(fat.FATFISGONDERIMSEKLI), fat.FATFISGONDERIMSEKLI, 0),
                                    .FFTBASLIK = Con.EnumToDescriptionStr(EGonderimSekli)})
                End If
                ' Each list is sorted by topic inside CreateFatfisToplam, so all address rows are
                ' inserted before the totals rows. The rows take their ref number and header
                ' fields from fat.
                CreateFatfisToplam(ToplamAdres, fat)
                CreateFatfisToplam(listtoplam, fat)
                ' The stock number is set here only when a stock record is made. With the switch
                ' on but the flag off, the number keeps its starting value; with the switch off,
                ' it becomes 0.
                If StokBaglantisiKurma Then
                    If StokFiisFlag Then
                        If StokTekrarBaglanti = True Then
                            ' The converter receives only the database name, the invoice ref
                            ' number and the stock type, so the header and lines written above
                            ' must already be in place. StokFis returns the new stock record
                            ' number, and StokHareket adds its lines.
                            Dim Ical As New Convert.Fatura(Command, Islemler.SirketName, fat.FATFISREFNO, Islemler.SirketName, 0, FatParam.FATFTSTKFTNO, Moduller.Fatura)
                            StokRefNo = Ical.StokFis()
                            Ical.StokHareket()
                        End If
                    End If
                Else
                    StokRefNo = 0
                End If
                ' The account record summarises the whole invoice in one header and at most one
                ' line. InsertCariFis returns the number that is stored for it.
                If CarFiisFlag Then
                    Dim Ccrr As New ManageCari(Command, MasterName, KulKod)
                    ' This check always passes when CarFiisFlag is set, because both values come
                    ' from the same type settings that set the flag.
                    If CarHesKullan = 1 And CarHesTipNo <> 0 Then
                        Dim CarrFis As New CARFIS With {.CARFISTAR = fat.FATFISTAR,
                                                    .CARFISREFNO = 0,
                                                    .CARFISTIPI = CarHesTipNo,
                                                    .CARFISKAYNAK = 3,
                                                    .CARFISKARREFNO = 0,
                                                    .CARFISMUHREFNO = 0,
                                                    .CARFISCARKOD = fat.FATFISCARKOD,
                                                    .CARFISCARUNVAN = fat.FATFISCARUNVAN,
                                                    .CARFISOZKOD1 = fat.FATFISOZKOD1,
                                                    .CARFISOZKOD2 = fat.FATFISOZKOD2,
                                                    .CARFISOZKOD3 = fat.FATFISOZKOD3,
                                                    .CARFISACIKLAMA1 = fat.FATFISACIKLAMA1,
                                                    .CARFISACIKLAMA2 = fat.FATFISACIKLAMA2,
                                                    .CARFISACIKLAMA3 = fat.FATFISACIKLAMA3,
                                                    .CARFISEVRAKNO1 = fat.FATFISEVRAKNO1,
                                                    .CARFISEVRAKNO2 = fat.FATFISEVRAKNO2,
                                                    .CARFISEVRAKNO3 = fat.FATFISEVRAKNO3,
                                                    .CARFISDOVTAR = fat.FATFISDOVTAR,
                                                    .CARFISHAZKOD = fat.FATFISHAZKOD,
                                                    .CARFISHAZTAR = fat.FATFISHAZTAR,
                                                    .CARFISHAZNOT = fat.FATFISHAZNOT,
                                                    .CARFISKONTKOD = fat.FATFISKONTKOD,
                                                    .CARFISKONTTAR = fat.FATFISKONTTAR,
                                                    .CARFISKONTNOT = fat.FATFISKONTNOT,
                                                    .CARFISONAYKOD = fat.FATFISONAYKOD,
                                                    .CARFISONAYTAR = fat.FATFISONAYTAR,
                                                    .CARFISONAYNOT = fat.FATFISONAYNOT,
                                                    .CARFISMASMER = fat.FATFISMASMER,
                                                    .CARFISSEVNO = fat.FATFISSEVNO,
                                                    .CARFISISYKOD = fat.FATFISISYKOD,
                                                    .CARFISDOVKOD = fat.FATFISDOVKOD,
                                                    .CARFISDOVTUR = fat.FATFISDOVTUR,
                                                    .CARFISDOVKUR = fat.FATFISDOVKUR,
                                                    .CARFISTRNTAR = fat.FATFISTRNTAR,
                                                    .CARFISTRNREFNO = fat.FATFISTRNREFNO,
                                                    .CARFISTRNTIPI = fat.FATFISTRNTIPI,
                                                    .CARFISTOPREFNO = 0}
                        Dim CarrHar As New List(Of CARHAR)
                        ' An invoice without lines still gets an account header, with an empty
                        ' line list.
                        If fat.FATHAREKET.Count > 0 Then
                            Dim hr As FATHAR = fat.FATHAREKET(0)
                            CarrHar.Add(New CARHAR With {
                                        .CARHARTAR = fat.FATFISTAR,
                                           .CARHARREFNO = 0,
                                           .CARHARTIPI = FatParam.FATFTCARFTNO,
                                           .CARHARKAYONC = fat.FATFISKAYONC,
                                           .CARHAROZELFIS = fat.FATFISOZELFIS,
                                           .CARHARKAYNAK = 3,
                                           .CARHARKARREFNO = 0,
                                           .CARHARMUHREFNO = 0,
                                           .CARHARCARKOD = fat.FATFISCARKOD,
                                           .CARHARCARUNVAN = fat.FATFISCARUNVAN,
                                           .CARHARCARKARSIKOD = "",
                                           .CARHARCARKARSIUNVAN = "",
                                           .CARHARSIRANO = 1,
                                           .CARHARISTIPNO = 1,
                                           .CARHARISTIPKOD = "FATURA",
                                           .CARHAREVRAKNO = fat.FATFISEVRAKNO1,
                                           .CARHARACIKLAMA = ""})
                            ' The account line runs opposite to the invoice: in/out flag 1 gives
                            ' "2", and any other value gives "1".
                            CarrHar(0).CARHARGCFLAG = If(fat.FATFISGCFLAG = 1, "2", "1")
                            ' The amount is the goods total, not the general total, and the whole
                            ' of it is open: the remaining amount equals it and the paid amount is
                            ' 0.
                            CarrHar(0).CARHARTUTAR = fat.FATFISMALTOP
                            CarrHar(0).CARHARDOVKOD = fat.FATFISDOVKOD
                            CarrHar(0).CARHARDOVTUR = fat.FATFISDOVTUR
                            ' The currency amount and the return flag come from the first invoice
                            ' line only, while the local amount is the header total.
                            CarrHar(0).CARHARDOVTUTAR = hr.FATHARDOVTUTAR
                            CarrHar(0).CARHARVADETAR = fat.FATFISVADETAR
                            CarrHar(0).CARHARVALORTAR = Date.MinValue
                            CarrHar(0).CARHAROZKOD = ""
                            CarrHar(0).CARHARCSKENDI = 0
                            CarrHar(0).CARHARODENDI = 0
                            CarrHar(0).CARHARACIKLAMA1 = ""
                            CarrHar(0).CARHARACIKLAMA2 = ""
                            CarrHar(0).CARHARACIKLAMA3 = ""
                            CarrHar(0).CARHARMUHKOD = ""
                            CarrHar(0).CARHARMASMER = fat.FATFISMASMER
                            CarrHar(0).CARHARIADEFLAG = hr.FATHARIADE
                            CarrHar(0).CARHARKDVVADESI = fat.FATFISKDVVADETAR
                            CarrHar(0).CARHARKDVTUTAR = fat.FATFISKDVTUTARI
                            CarrHar(0).CARHARTOPREFNO = 0
                            CarrHar(0).CARHARDOVKUR = fat.FATFISDOVKUR
                            CarrHar(0).CARHARODENEN = 0
                            CarrHar(0).CARHARKALAN = fat.FATFISMALTOP
                            CarrHar(0).CARHARODEREFNO = 0
                            CarrHar(0).CARHARODESIRANO = 0
                            CarrHar(0).CARHARDISTIP = fat.FATFISDISTIP
                            CarrHar(0).CARHARDISKOD = fat.FATFISDISKOD
                        End If
                        CarrFis.CARHARLIST = CarrHar
                        Dim CarList As New List(Of CARFIS)
                        CarList.Add(CarrFis)
                        ' The fully qualified IResult is the namespace-level result type returned
                        ' by ManageCari, not the nested IResult class declared here.
                        Dim Res As List(Of Global.ElleVel.Obredex.Data.Eta.Manage.IResult) = Ccrr.InsertCariFis(CarList)
                        CarRefNo = Res(0).RefNo
                    End If
                Else
                    CarRefNo = 0
                End If
                ' The cash and bank records are built from the whole fat object after its header
                ' totals were recalculated; each returns its own ref number, which is stored.
                If KasFiisFlag Then
                    Dim Ccrr As New ManageKasa(Command, MasterName, KulKod)
                    KasRefNo = Ccrr.FaturaToKasa(fat).RefNo
                Else
                    KasRefNo = 0
                End If
                If BanFiisFlag Then
                    Dim Ccrr As New ManageBanka(Command, MasterName, KulKod)
                    BanRefNo = Ccrr.FaturatoBanka(fat).RefNo
                Else
                    BanRefNo = 0
                End If
                ' Writes the final five linked numbers into the header by its ref number; these
                ' are the same values returned in the result. This UPDATE uses the sirketname
                ' parameter for the database.
                Command.CommandText = "update " & SqlDb(sirketname) & "..FATFIS 
SET FATFISCARREFNO='" & CarRefNo & "',FATFISSTKREFNO='" & StokRefNo & "',
FATFISMUHREFNO='" & MuhRefNo & "',FATFISBANREFNO='" & BanRefNo & "',
FATFISKASREFNO='" & KasRefNo & "' WHERE FATFISREFNO='" & fat.FATFISREFNO & "'"
                Command.ExecuteNonQuery()
                ' One company log entry per invoice, written under KulKod only after the header
                ' update has succeeded.
                GEN.SetSirketLog(Moduller.Fatura, KulKod, RefNo, "", SirlogKytTipi.Fis, SirlogKonu.Fis)
                Cevap.Add(New IResult With {.RefNo = RefNo, .BanRefNo = BanRefNo, .CarRefNo = CarRefNo, .KasRefNo = KasRefNo, .MuhRefNo = MuhRefNo, .StkRefNo = StokRefNo, .EvrakNo = EvrakNo})
            Next
            Return Cevap
        Catch ex As Exception
            ' Every failure comes out as a plain Exception whose message also carries the original
            ' stack text; the original exception type is not kept.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Inserts one FATHAR row into the Islemler.SirketName database exactly as given. The ref
    ''' number, sequence, type and flags must already be set, as CreateFatura does before calling
    ''' it.
    ''' </summary>
    Public Sub CreateHareket(hareket As ModelFaturaGrup.FATHAR)
        Try
            Dim Stok As String = hareket.FATHARDEPOKOD
            ' Text columns are quoted through SqlStr, dates and decimals go through Con, and
            ' integer and flag columns are placed as they are.
            Command.CommandText = "INSERT INTO " & SqlDb(Islemler.SirketName) & "..FATHAR" &
                "(FATHARTAR,FATHARREFNO,FATHARTIPI,FATHARGCFLAG,FATHARKAYONC,FATHARIPTALFLAG,FATHARKAYNAK,
FATHARIADE,FATHARCARKOD,FATHARSIRANO,FATHARKODTIP,FATHARSTKKOD,FATHARSTKCINS,FATHARSTKBRM,FATHARDEPOKOD,FATHARBARKOD,FATHAROZDESKOD,FATHARBENZERKOD,
FATHARMIKTAR,FATHARMIKTAR2,FATHARMIKTAR3,FATHARMIKTAR4,FATHARMIKTAR5,FATHARFIYTIP,FATHARFIYAT,FATHARTUTAR,FATHARDOVKOD,FATHARDOVTUR,FATHARDOVTUTAR,
FATHAROZKOD,FATHARACIKLAMA,FATHARKDVYUZ,FATHARISKYUZ1,FATHARISKYUZ2,FATHARISKYUZ3,FATHARISKYUZ4,FATHARISKYUZ5,FATHARISKYTUT1,FATHARISKYTUT2,FATHARISKYTUT3,
FATHARISKYTUT4,FATHARISKYTUT5,FATHARISKGTUT1,FATHARISKGTUT2,FATHARISKGTUT3,FATHARISKGTUT4,FATHARISKGTUT5,FATHARDIGERIND,FATHARTOPLAMIND,FATHARKDVMATRAH,
FATHARKDVTUTAR,FATHARTOPLAMTUT,FATHARVADETAR,FATHARACIKLAMA1,FATHARACIKLAMA2,FATHARACIKLAMA3,FATHARPARTINO,FATHARMASMER,FATHARSERINO1,FATHARSERINO2,FATHARRB1,
FATHARRB2,FATHARRB3,FATHARRB4,FATHARRB5,FATHARSATKOD,FATHARODEMEKOD,FATHARTOPLAMMAS,FATHARNETTUTAR,FATHARNETFIYAT,FATHARMALIYET,FATHAROTVMATRAH,FATHAROTVORAN,
FATHAROTVFIYAT,FATHARTOPOTV,FATHAROTVTUTAR,FATHARMUHKOD,FATHARMUHYANIND,FATHARMUHYANMAS,FATHARDOVFIYAT,FATHAREBTEN,FATHAREBTBOY,FATHAREBTYUK,FATHAREBTHCM,
FATHAREBTAGR,FATHAREKCHAR1,FATHAREKCHAR2,FATHAREKINT1,FATHAREKINT2,FATHAREKDATE1,FATHAREKDATE2,FATHAREKTUT1,FATHAREKTUT2,FATHAREKMIK1,FATHAREKMIK2,FATHAREKDOVTUT1,
FATHAREKDOVTUT2,FATHAREKORAN1,FATHAREKORAN2,FATHARDOVKUR,FATHAREFATFLAG,FATHAROTVVERKOD,FATHAREKVERGI,FATHARDISTIP,FATHARDISKOD) VALUES('" & Con.DateToSting(hareket.FATHARTAR) & "',
'" & hareket.FATHARREFNO & "','" & hareket.FATHARTIPI & "','" & hareket.FATHARGCFLAG & "','" & hareket.FATHARKAYONC & "','" & hareket.FATHARIPTALFLAG & "',
'" & hareket.FATHARKAYNAK & "','" & hareket.FATHARIADE & "','" & SqlStr(hareket.FATHARCARKOD) & "','" & hareket.FATHARSIRANO & "','" & hareket.FATHARKODTIP & "',
'" & SqlStr(hareket.FATHARSTKKOD) & "','" & SqlStr(hareket.FATHARSTKCINS) & "','" & SqlStr(hareket.FATHARSTKBRM) & "','" & SqlStr(hareket.FATHARDEPOKOD) & "','" & SqlStr(hareket.FATHARBARKOD) & "',
'" & SqlStr(hareket.FATHAROZDESKOD) & "','" & SqlStr(hareket.FATHARBENZERKOD) & "','" & Con.DecimalToSting(hareket.FATHARMIKTAR) & "','" & Con.DecimalToSting(hareket.FATHARMIKTAR2) & "',
'" & Con.DecimalToSting(hareket.FATHARMIKTAR3) & "','" & Con.DecimalToSting(hareket.FATHARMIKTAR4) & "','" & Con.DecimalToSting(hareket.FATHARMIKTAR5) & "',
'" & SqlStr(hareket.FATHARFIYTIP) & "','" & Con.DecimalToSting(hareket.FATHARFIYAT) & "','" & Con.DecimalToSting(hareket.FATHARTUTAR) & "','" & SqlStr(hareket.FATHARDOVKOD) & "',
'" & SqlStr(hareket.FATHARDOVTUR) & "','" & Con.DecimalToSting(hareket.FATHARDOVTUTAR) & "','" & SqlStr(hareket.FATHAROZKOD) & "','" & SqlStr(hareket.FATHARACIKLAMA) & "',
'" & Con.DecimalToSting(hareket.FATHARKDVYUZ) & "','" & Con.DecimalToSting(hareket.FATHARISKYUZ1) & "','" & Con.DecimalToSting(hareket.FATHARISKYUZ2) & "',
'" & Con.DecimalToSting(hareket.FATHARISKYUZ3) & "','" & Con.DecimalToSting(hareket.FATHARISKYUZ4) & "','" & Con.DecimalToSting(hareket.FATHARISKYUZ5) & "',
'" & Con.DecimalToSting(hareket.FATHARISKYTUT1) & "','" & Con.DecimalToSting(hareket.FATHARISKYTUT2) & "','" & Con.DecimalToSting(hareket.FATHARISKYTUT3) & "',
'" & Con.DecimalToSting(hareket.FATHARISKYTUT4) & "','" & Con.DecimalToSting(hareket.FATHARISKYTUT5) & "','" & Con.DecimalToSting(hareket.FATHARISKGTUT1) & "',
'" & Con.DecimalToSting(hareket.FATHARISKGTUT2) & "','" & Con.DecimalToSting(hareket.FATHARISKGTUT3) & "','" & Con.DecimalToSting(hareket.FATHARISKGTUT4) & "',
'" & Con.DecimalToSting(hareket.FATHARISKGTUT5) & "','" & Con.DecimalToSting(hareket.FATHARDIGERIND) & "','" & Con.DecimalToSting(hareket.FATHARTOPLAMIND) & "',
'" & Con.DecimalToSting(hareket.FATHARKDVMATRAH) & "','" & Con.DecimalToSting(hareket.FATHARKDVTUTAR) & "','" & Con.DecimalToSting(hareket.FATHARTOPLAMTUT) & "',
'" & Con.DateToSting(hareket.FATHARVADETAR) & "','" & SqlStr(hareket.FATHARACIKLAMA1) & "','" & SqlStr(hareket.FATHARACIKLAMA2) & "','" & SqlStr(hareket.FATHARACIKLAMA3) & "',
'" & SqlStr(hareket.FATHARPARTINO) & "','" & SqlStr(hareket.FATHARMASMER) & "','" & SqlStr(hareket.FATHARSERINO1) & "','" & SqlStr(hareket.FATHARSERINO2) & "','" & hareket.FATHARRB1 & "',
'" & hareket.FATHARRB2 & "','" & hareket.FATHARRB3 & "','" & hareket.FATHARRB4 & "','" & hareket.FATHARRB5 & "','" & SqlStr(hareket.FATHARSATKOD) & "','" & SqlStr(hareket.FATHARODEMEKOD) & "',
'" & Con.DecimalToSting(hareket.FATHARTOPLAMMAS) & "','" & Con.DecimalToSting(hareket.FATHARNETTUTAR) & "','" & Con.DecimalToSting(hareket.FATHARNETFIYAT) & "',
'" & Con.DecimalToSting(hareket.FATHARMALIYET) & "','" & Con.DecimalToSting(hareket.FATHAROTVMATRAH) & "','" & Con.DecimalToSting(hareket.FATHAROTVORAN) & "',
'" & Con.DecimalToSting(hareket.FATHAROTVFIYAT) & "','" & Con.DecimalToSting(hareket.FATHARTOPOTV) & "','" & Con.DecimalToSting(hareket.FATHAROTVTUTAR) & "',
'" & SqlStr(hareket.FATHARMUHKOD) & "','" & Con.DecimalToSting(hareket.FATHARMUHYANIND) & "','" & Con.DecimalToSting(hareket.FATHARMUHYANMAS) & "',
'" & Con.DecimalToSting(hareket.FATHARDOVFIYAT) & "','" & Con.DecimalToSting(hareket.FATHAREBTEN) & "','" & Con.DecimalToSting(hareket.FATHAREBTBOY) & "',
'" & Con.DecimalToSting(hareket.FATHAREBTYUK) & "','" & Con.DecimalToSting(hareket.FATHAREBTHCM) & "','" & Con.DecimalToSting(hareket.FATHAREBTAGR) & "',
'" & SqlStr(hareket.FATHAREKCHAR1) & "','" & SqlStr(hareket.FATHAREKCHAR2) & "','" & hareket.FATHAREKINT1 & "','" & hareket.FATHAREKINT2 & "','" & Con.DateToSting(hareket.FATHAREKDATE1) & "',
'" & Con.DateToSting(hareket.FATHAREKDATE2) & "','" & Con.DecimalToSting(hareket.FATHAREKTUT1) & "','" & Con.DecimalToSting(hareket.FATHAREKTUT2) & "',
'" & Con.DecimalToSting(hareket.FATHAREKMIK1) & "','" & Con.DecimalToSting(hareket.FATHAREKMIK2) & "','" & Con.DecimalToSting(hareket.FATHAREKDOVTUT1) & "',
'" & Con.DecimalToSting(hareket.FATHAREKDOVTUT2) & "','" & Con.DecimalToSting(hareket.FATHAREKORAN1) & "','" & Con.DecimalToSting(hareket.FATHAREKORAN2) & "',
'" & Con.DecimalToSting(hareket.FATHARDOVKUR) & "','" & hareket.FATHAREFATFLAG & "','" & SqlStr(hareket.FATHAROTVVERKOD) & "','" & SqlStr(hareket.FATHAREKVERGI) & "',
'" & hareket.FATHARDISTIP & "','" & SqlStr(hareket.FATHARDISKOD) & "')"
            Command.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts one FATFISTOPLAM row per entry. The date, ref number, type, flags, customer code and
    ''' document numbers are copied from Fis, so Fis must already carry its final values. An empty
    ''' list writes nothing.
    ''' </summary>
    Public Sub CreateFatfisToplam(_Toplam As List(Of FATFISTOPLAM), Fis As FATFIS)
        Try
            ' The rows are written in ascending topic order within this list only; separate calls
            ' are not merged.
            For Each TplmLst As FATFISTOPLAM In _Toplam.OrderBy(Function(x) x.FFTKONU)
                Command.CommandText = "INSERT INTO " & SqlDb(Islemler.SirketName) & "..FATFISTOPLAM(
                FFTTAR,FFTREFNO,FFTTIPI,
                FFTGCFLAG,FFTKAYONC,FFTIPTALFLAG,
                FFTKAYNAK,FFTIADEFLAG,FFTKDVDAHILFLAG,
                FFTCARKOD,FFTEVRAKNO1,FFTEVRAKNO2,
                FFTEVRAKNO3,FFTKONU,FFTBASLIK,
                FFTTUTAR,FFTONCELIK,FFTFORMUL,
                FFTMATRAH,FFTORAN,FFTKDVORAN,
                FFTDOVKOD,FFTDOVTUR,FFTDOVTUTAR,
                FFTVADETAR,FFTTAMSAYI1,FFTTAMSAYI2,
                FFTTAMSAYI3,FFTKOSUL,FFTACIKLAMA1,
                FFTSAYI1,FFTVADESAYI,FFTKARTKOD,FFTEFATFLAG) 
                VALUES('" & Con.DateToSting(Fis.FATFISTAR) & "','" & Fis.FATFISREFNO & "','" & Fis.FATFISTIPI & "',    
                '" & Fis.FATFISGCFLAG & "','" & Fis.FATFISKAYONC & "','" & Fis.FATFISIPTALFLAG & "',
                '" & Fis.FATFISKAYNAK & "','" & Fis.FATFISIADEFLAG & "','" & Fis.FATFISKDVDAHILFLAG & "',
                '" & SqlStr(Fis.FATFISCARKOD) & "','" & SqlStr(Fis.FATFISEVRAKNO1) & "','" & SqlStr(Fis.FATFISEVRAKNO2) & "',
                '" & SqlStr(Fis.FATFISEVRAKNO3) & "','" & TplmLst.FFTKONU & "','" & SqlStr(TplmLst.FFTBASLIK) & "',
                '" & Con.DecimalToSting(TplmLst.FFTTUTAR) & "','" & TplmLst.FFTONCELIK & "','" & SqlStr(TplmLst.FFTFORMUL) & "',
                '" & Con.DecimalToSting(TplmLst.FFTMATRAH) & "','" & Con.DecimalToSting(TplmLst.FFTORAN) & "','" & Con.DecimalToSting(TplmLst.FFTKDVORAN) & "',
                '" & SqlStr(TplmLst.FFTDOVKOD) & "','" & SqlStr(TplmLst.FFTDOVTUR) & "','" & Con.DecimalToSting(TplmLst.FFTDOVTUTAR) & "',
                '" & Con.DateToSting(TplmLst.FFTVADETAR) & "','" & TplmLst.FFTTAMSAYI1 & "','" & TplmLst.FFTTAMSAYI2 & "',
                '" & TplmLst.FFTTAMSAYI3 & "','" & SqlStr(TplmLst.FFTKOSUL) & "','" & SqlStr(TplmLst.FFTACIKLAMA1) & "',
                '" & Con.DecimalToSting(TplmLst.FFTSAYI1) & "','" & TplmLst.FFTVADESAYI & "','" & SqlStr(TplmLst.FFTKARTKOD) & "',
                '" & TplmLst.FFTEFATFLAG & "')"
                Command.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the header, then its lines, then its totals rows, all by the same ref number in the
    ''' Islemler.SirketName database. Linked records are left alone; CreateFatura deletes them
    ''' before calling this. A missing invoice deletes nothing and raises no error.
    ''' </summary>
    Public Sub DeleteFatFis(RefNo As Integer)
        Try
            Command.CommandText = "DELETE FROM " & SqlDb(Islemler.SirketName) & "..FATFIS WHERE FATFISREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()
            DeleteFatHar(RefNo)
            DeleteFatFisToplam(RefNo)
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Only sets the cancel flag to 1 on the header. Lines, totals rows and linked records stay as
    ''' they are.
    ''' </summary>
    Public Sub IptalFatFis(RefNo As Integer)
        Try
            Command.CommandText = "UPDATE " & SqlDb(Islemler.SirketName) & "..FATFIS SET FATFISIPTALFLAG=1 WHERE FATFISREFNO=@RefNo"
            ' Parameters are cleared before and after because the shared Command runs the other
            ' statements with inline values, and a leftover @RefNo must not travel with them.
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@RefNo", RefNo)
            Command.ExecuteNonQuery()
            Command.Parameters.Clear()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Also called by CreateFatura to remove lines that were already inserted when an account code
    ''' fails its check.
    ''' </summary>
    Public Sub DeleteFatHar(RefNo As Integer)
        Try
            Command.CommandText = "DELETE FROM " & SqlDb(Islemler.SirketName) & "..FATHAR WHERE FATHARREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the address, shipping and amount rows stored under the ref number in the
    ''' Islemler.SirketName database.
    ''' </summary>
    Public Sub DeleteFatFisToplam(RefNo As Integer)
        Try
            Command.CommandText = "delete FROM " & SqlDb(Islemler.SirketName) & "..FATFISTOPLAM WHERE FFTREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Reads every totals row of the invoice and copies the address and shipping values into one
    ''' result by topic code. Amount rows match no case and are ignored. No rows give a result with
    ''' all defaults.
    ''' </summary>
    Public Function SelectFatFisToplam(RefNo As Integer) As FatFisTopResult
        Try
            Dim sonuc As New FatFisTopResult
            ' NOLOCK reads without waiting for locks, so rows of an invoice that is still being
            ' written can be seen.
            Command.CommandText = "SELECT * FROM " & SqlDb(Islemler.SirketName) & "..FATFISTOPLAM WITH(NOLOCK) WHERE FFTREFNO ='" & RefNo & "'"
            Dim adapter As SqlDataAdapter = New SqlDataAdapter(Command)
            Dim GenelToplamlar As New DataTable
            adapter.Fill(GenelToplamlar)
            For i As Integer = 0 To GenelToplamlar.Rows.Count - 1
                ' When two rows share a topic code, the one read later wins; without an ORDER BY,
                ' that order is not fixed.
                Dim konu As Integer = GenelToplamlar(i)("FFTKONU").ToString
                Dim Aciklama As String = GenelToplamlar(i)("FFTACIKLAMA1").ToString
                Dim Tamsayi As String = GenelToplamlar(i)("FFTTAMSAYI1").ToString
                Dim Tutar As Decimal = If(GenelToplamlar(i)("FFTTUTAR").ToString = "", 0, CDec(GenelToplamlar(i)("FFTTUTAR").ToString))
                Dim Oran As Decimal = If(GenelToplamlar(i)("FFTORAN").ToString = "", 0, CDec(GenelToplamlar(i)("FFTORAN").ToString))
                ' Topics 6417 to 6424, 6753, 6757 and 6758 are read here, but CreateFatura writes
                ' none of them, so they are filled only when such rows exist in the table.
                Select Case konu
                    Case 6420
                        Continue For
                    Case 6756
                        Continue For
                    ' Read from FFTTAMSAYI1, where CreateFatura stores the address number.
                    Case 80
                        sonuc.AdrTipNo = (Tamsayi.ToString)
                    Case 81
                        sonuc.AdrYetkili = Aciklama.ToString
                    Case 82
                        sonuc.AdrTelefon = Aciklama.ToString
                    Case 83
                        sonuc.AdrFatYetkili = Aciklama.ToString
                    Case 84
                        sonuc.AdrFatTelefon = Aciklama.ToString
                    Case 85
                        sonuc.AdrFatAdres1 = Aciklama.ToString
                    Case 86
                        sonuc.AdrFatAdres2 = Aciklama.ToString
                    Case 87
                        sonuc.AdrFatAdres3 = Aciklama.ToString
                    Case 88
                        sonuc.AdrFatUlke = Aciklama.ToString
                    Case 89
                        sonuc.AdrFatIl = Aciklama.ToString
                    Case 90
                        sonuc.AdrFatIlce = Aciklama.ToString
                    Case 91
                        sonuc.AdrFatPosta = Aciklama.ToString
                    Case 92
                        sonuc.AdrTasKod = Aciklama.ToString
                    Case 93
                        sonuc.AdrTasYetkili = Aciklama.ToString
                    Case 94
                        sonuc.AdrVerHesNo = Aciklama.ToString
                    Case 95
                        ' Topic 95 keeps its value in FFTVADETAR, not in the text column.
                        sonuc.AdrTarih = CType(GenelToplamlar(i)("FFTVADETAR"), Date)
                    Case 96
                        sonuc.AdrTakipno = Aciklama.ToString
                    Case 6754
                        ' The sending way was stored as an integer, so it comes back as its
                        ' digits; for example, 2 becomes "2", and a non-numeric value saved
                        ' earlier comes back as "0".
                        sonuc.EGonderimSekli = Tamsayi.ToString
                    Case 6755
                        sonuc.Eposta = Aciklama.ToString
                    Case 6417
                        sonuc.TasUnvan = Aciklama.ToString
                    Case 6418
                        sonuc.KimlikTip = Aciklama.ToString
                    Case 6419
                        sonuc.TcKimlikNoTasiyici = Aciklama.ToString
                    Case 6421
                        sonuc.SurucuAdi = Aciklama.ToString
                    Case 6422
                        sonuc.SurucuSoyadi = Aciklama.ToString
                    Case 6423
                        sonuc.TCKimlikNo = Aciklama.ToString
                    Case 6424
                        sonuc.AracPlaka = Aciklama.ToString
                    Case 6753
                        sonuc.TeslimEden = Aciklama.ToString
                    Case 6757
                        sonuc.TasKod = Aciklama.ToString
                    Case 6758
                        sonuc.SurucuKodu = Aciklama.ToString
                End Select
            Next
            Return sonuc
        Catch ex As Exception
            Throw ex
        End Try

    End Function
End Class
End Namespace
