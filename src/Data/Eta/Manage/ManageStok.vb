Imports System.Data.SqlClient
Imports System.IO
Imports EPDM.Interop.epdm

Namespace Data.Eta.Manage
''' <summary>
''' Writes stock master data and stock slips into the tables of the company database named by
''' Islemler.SirketName, all through one SqlCommand supplied by the caller. Card methods delete a
''' stock code's card and child rows and then reinsert them. Slip methods allocate reference
''' numbers, compute line totals, write STKHAR lines before the STKFIS header, and mirror warehouse
''' transfers into a paired slip. The class also imports invoice, waybill and goods-receipt
''' documents, and fetches technical-drawing PDFs from a PDM vault.
''' </summary>
Public Class ManageStok
    Inherits Models.ModelStokGrup

    ''' <summary>
    ''' Shared by nearly every method: each one calls Parameters.Clear and then replaces CommandText
    ''' before executing. Because of that, calls on one instance must run one after another, and a
    ''' method must not be called while another still needs the Command's parameters. The
    ''' goods-receipt methods copy its Connection, Transaction and CommandTimeout into private
    ''' commands, so they run inside the same transaction.
    ''' </summary>
    Private Command As SqlClient.SqlCommand
    ''' <summary>
    ''' Database name that qualifies STKGENFISTIP in GetFisTipList. It is also passed to every
    ''' ManageFisTip that loads slip-type parameters, so it must name the database that holds the
    ''' general slip-type tables.
    ''' </summary>
    Private MasterName As String
    ''' <summary>
    ''' User code passed to GenelManage.SetSirketLog for every card and slip log entry written here.
    ''' </summary>
    Private KulKod As String

    Dim Msg As New Editors.Messages
    ''' <summary>
    ''' Formats decimals and dates into the text that the INSERT statements embed inside quotes
    ''' through DecimalToSting and DateToSting. InsertStokFis declares a local Con of the same type,
    ''' which hides this field inside that method.
    ''' </summary>
    Private Con As New Obredex.Convert

#Region "Sabit Özellikler"

    ''' <summary>
    ''' Leaves Islemler.SirketName as it is, so the caller must set the company database name before
    ''' any SQL method runs, unless InsertStokFis sets it from its own argument.
    ''' </summary>
    Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String)
        Call Hazirla(_Command, _MasterName, _KulKod)
    End Sub

    ''' <summary>
    ''' Sets Islemler.SirketName, which is the prefix every table name here is built from. The value
    ''' is stored on Islemler and not on this instance, so any other code that reads
    ''' Islemler.SirketName afterwards sees the new name too.
    ''' </summary>
    Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String, _SirketName As String)
        Call Hazirla(_Command, _MasterName, _KulKod)
        Islemler.SirketName = _SirketName
    End Sub

    ''' <summary>
    ''' Shared setup for both constructors. It stores the command, the master database name and the
    ''' user code, then makes sure the connection can be used. An empty connection string throws
    ''' with a Turkish message before any open is attempted. Nothing in this class closes the
    ''' connection, so that stays the caller's job.
    ''' </summary>
    Private Sub Hazirla(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String)
        Command = _Command
        MasterName = _MasterName
        KulKod = _KulKod

        If Command.Connection.ConnectionString = "" Then
            Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
        End If

        ' Any state other than Open, Closed included, leads to Open(). An already open connection
        ' is reused, which keeps any transaction the caller started on it.
        If Command.Connection.State = ConnectionState.Open Then
        Else
            Command.Connection.Open()
        End If
    End Sub

#End Region '-------- Sabit Özellikler İşaretleri ------

#Region "Stok Kart İşlemleri"

    ''' <summary>
    ''' Saves each card in the list by replacing it outright. An existing card with the same code is
    ''' deleted along with all its child rows, the supplied child lists are inserted, the text
    ''' fields are cleaned, the STKKART row is inserted, and then a log entry and the Mizan.Stok
    ''' call follow. The whole loop runs while the stock module lock is held. Cards handled before a
    ''' failing one stay written unless the caller rolls back a transaction on Command.
    ''' </summary>
    Public Sub CreateStok(_StkKart As List(Of STKKART))
        Dim GenelManage As New Genel(Command)
        ' Takes the stock module lock before the Try. Both the normal path and the Catch call
        ' SetLockTable, so the lock is released whether the loop finishes or throws.
        GenelManage.GetLockTable(Enums.Moduller.Stok)
        Try
            Dim Reader As SqlDataReader = Nothing

            ' One Mizan instance shares the same Command and is reused for every card in the loop.
            Dim MizManage As New Mizan(Command)

            For Each item As STKKART In _StkKart
                ' VB string comparison treats Nothing as equal to "". A missing code and an empty
                ' code both throw here, inside the Try, so the lock is still released.
                If item.STKKOD = "" Then Throw New Exception("Lütfen Ürün Kodu Belirtiniz ...")

                Dim DeleteFlag As Boolean = False

                ' Existence check for the code. The parameter is added before CommandText is set,
                ' which is fine because the two are independent. NOLOCK lets the read go ahead
                ' without waiting on other sessions' locks on STKKART.
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@pStkKod", item.STKKOD)
                Command.CommandText = "select top 1 STKKOD FROM " & Islemler.SirketName & "..STKKART WITH(NOLOCK) WHERE STKKOD=@pStkKod"
                Reader = Command.ExecuteReader
                ' The reader is closed in both branches before anything else runs. The same
                ' Command and connection are used again right away, and an open reader would make
                ' the next execution fail unless multiple active result sets are enabled.
                If Reader.Read Then
                    Reader.Close()
                    DeleteFlag = True
                Else
                    Reader.Close()
                    DeleteFlag = False
                End If

                ' Kontrol is False, so the movement count check in NewDeleteStok is skipped and a
                ' card with STKHAR rows is still replaced. The delete also removes barcode,
                ' detail, price, size, general-property and reserve rows. Child data missing from
                ' this item is therefore lost, not kept.
                If DeleteFlag Then Call DeleteStok(item.STKKOD, False)

                ' Each child list is inserted only when it is not Nothing and its Count is
                ' non-zero; VB turns Count into a Boolean, so 0 is False. An empty list still
                ' leaves that child table empty for this code, because the delete above has
                ' already cleared it.
                If item.LISTSTKBARKOD Is Nothing = False Then
                    If item.LISTSTKBARKOD.Count Then
                        Call InsertBarKod(item.STKKOD, item.LISTSTKBARKOD)
                    End If
                End If

                If item.LISTSTKDETAY Is Nothing = False Then
                    If item.LISTSTKDETAY.Count Then
                        Call InsertDetay(item.STKKOD, item.LISTSTKDETAY)
                    End If
                End If

                If item.LISTSTKFIYAT Is Nothing = False Then
                    If item.LISTSTKFIYAT.Count Then
                        Call InsertFiyat(item.STKKOD, item.LISTSTKFIYAT)
                    End If
                End If

                If item.LISTSTKEBAT Is Nothing = False Then
                    If item.LISTSTKEBAT.Count Then
                        Call InsertEbat(item.STKKOD, item.LISTSTKEBAT)
                    End If
                End If

                ' Unlike the other child inserts, this call gets no stock code. GENSTKKOD is taken
                ' from each TSTKGENEL row, so the caller must fill it with the card's code, or the
                ' rows will not be found by DeleteGenelOzellikler for this card.
                If item.LISTGENEL Is Nothing = False Then
                    If item.LISTGENEL.Count Then
                        Call InsertGenelOzellikler(item.LISTGENEL)
                    End If
                End If

                ' Reserve rows are bound with parameters that are not null-guarded, so every
                ' string property of each STKREZERV must be set (see InsertStkRezerv).
                If item.LISTREZERV Is Nothing = False Then
                    If item.LISTREZERV.Count Then
                        Call InsertStkRezerv(item.STKKOD, item.LISTREZERV)
                    End If
                End If

                ' Removes single quotes from the code, the names, the special codes and the
                ' descriptions before the STKKART insert. Replace is called on each field
                ' directly, so none of these fourteen fields may be Nothing, or a
                ' NullReferenceException is raised, caught below, and the lock is released.
                item.STKKOD = item.STKKOD.Replace("'", "")
                item.STKCINSI = item.STKCINSI.Replace("'", "")
                item.STKCINSI2 = item.STKCINSI2.Replace("'", "")
                item.STKCINSI3 = item.STKCINSI3.Replace("'", "")
                item.STKOZKOD1 = item.STKOZKOD1.Replace("'", "")
                item.STKOZKOD2 = item.STKOZKOD2.Replace("'", "")
                item.STKOZKOD3 = item.STKOZKOD3.Replace("'", "")
                item.STKOZKOD4 = item.STKOZKOD4.Replace("'", "")
                item.STKOZKOD5 = item.STKOZKOD5.Replace("'", "")
                item.STKACIK1 = item.STKACIK1.Replace("'", "")
                item.STKACIK2 = item.STKACIK2.Replace("'", "")
                item.STKACIK3 = item.STKACIK3.Replace("'", "")
                item.STKACIK4 = item.STKACIK4.Replace("'", "")
                item.STKACIK5 = item.STKACIK5.Replace("'", "")

                ' Truncates fields to fixed lengths: 40 characters for the code and the special
                ' codes, 80 for names and descriptions. A 45-character code keeps its first 40
                ' characters. That shortened code is what goes into STKKART, the log entry and
                ' Mizan.Stok.
                If item.STKKOD.Length > 40 Then item.STKKOD = item.STKKOD.Substring(0, 40)

                If item.STKCINSI.Length > 80 Then item.STKCINSI = item.STKCINSI.Substring(0, 80)

                If item.STKCINSI2.Length > 80 Then item.STKCINSI2 = item.STKCINSI2.Substring(0, 80)

                If item.STKCINSI3.Length > 80 Then item.STKCINSI3 = item.STKCINSI3.Substring(0, 80)

                If item.STKACIK1.Length > 80 Then item.STKACIK1 = item.STKACIK1.Substring(0, 80)
                If item.STKACIK2.Length > 80 Then item.STKACIK2 = item.STKACIK2.Substring(0, 80)
                If item.STKACIK3.Length > 80 Then item.STKACIK3 = item.STKACIK3.Substring(0, 80)
                If item.STKACIK4.Length > 80 Then item.STKACIK4 = item.STKACIK4.Substring(0, 80)
                If item.STKACIK5.Length > 80 Then item.STKACIK5 = item.STKACIK5.Substring(0, 80)

                If item.STKOZKOD1.Length > 40 Then item.STKOZKOD1 = item.STKOZKOD1.Substring(0, 40)
                If item.STKOZKOD2.Length > 40 Then item.STKOZKOD2 = item.STKOZKOD2.Substring(0, 40)
                If item.STKOZKOD3.Length > 40 Then item.STKOZKOD3 = item.STKOZKOD3.Substring(0, 40)
                If item.STKOZKOD4.Length > 40 Then item.STKOZKOD4 = item.STKOZKOD4.Substring(0, 40)
                If item.STKOZKOD5.Length > 40 Then item.STKOZKOD5 = item.STKOZKOD5.Substring(0, 40)

                ' The column list and the VALUES list are positional. Text columns go through
                ' @parameters, while numbers, flags and dates are embedded as quoted literals from
                ' Con conversions or direct concatenation. A new column must be added at the same
                ' position in both lists, either as a @name with a matching AddWithValue below or
                ' as a literal.
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKKART(STKKOD,STKCINSI,STKCINSI2,STKCINSI3,STKBIRIM,STKBIRIM2,STKBRM2CAR,STKBRM2BOL,STKBIRIM3,STKBRM3CAR,STKBRM3BOL,STKBIRIM4," &
                                      vbCrLf & "STKBRM4CAR,STKBRM4BOL,STKBIRIM5,STKBRM5CAR,STKBRM5BOL,STKOZKOD1,STKOZKOD2,STKOZKOD3,STKOZKOD4,STKOZKOD5,STKKARTTIP1,STKKARTTIP2,STKKARTTIP3,STKKARTTIP4,STKKARTTIP5," &
                                      vbCrLf & "STKKARTTIP6,STKKARTTIP7,STKKARTTIP8,STKKARTTIP9,STKKARTTIP10,STKKARTTIP11,STKKARTTIP12,STKKARTTIP13,STKKARTTIP14,STKBAKIYE,STKBAKIYE2,STKBAKIYE3,STKBAKIYE4,STKBAKIYE5," &
                                      vbCrLf & "STKYAOFIYAT,STKACIK1,STKACIK2,STKACIK3,STKACIK4,STKACIK5,STKGENKDVNO,STKGENISK1,STKGENISK2,STKGENISK3,STKGENISK4,STKGENISK5,STKKRITIKSEVIYE,STKOPTIMALSEVIYE,STKODEGUN," &
                                      vbCrLf & "STKPROKOD,STKSYFTARIHI,STKSYFSAATI,STKBOZULMASURESI,STKKULLANIMSURESI,STKEKSAHA1,STKEKSAHA2,STKEUAFIYAT,STKEPAFIYAT,STKEUSFIYAT,STKEPSFIYAT,STKURTSNKOD,STKURTBRTIP," &
                                      vbCrLf & "STKBOLKODU,STKREYKODU,STKRAFKODU,STKCALFLAG,STKINDKONT,STKFIYDEGALFLAG,STKFIYDEGSATFLAG,STKIADEALFLAG,STKIADESATFLAG,STKMIKKONTALFLAG,STKMIKKONTALMIN,STKMIKKONTALMAX," &
                                      vbCrLf & "STKMIKKONTSATFLAG,STKMIKKONTSATMIN,STKMIKKONTSATMAX,STKFIYKONTALFLAG,STKFIYKONTALMIN,STKFIYKONTALMAX,STKFIYKONTSATFLAG,STKFIYKONTSATMIN,STKFIYKONTSATMAX,STKOTOGIRFIY," &
                                      vbCrLf & "STKOTOCIKFIY,STKDOVKOD1,STKDOVTUR1,STKDOVKOD2,STKDOVTUR2,STKDOVKOD3,STKDOVTUR3,STKDOVKOD4,STKDOVTUR4,STKDOVKOD5,STKDOVTUR5,STKURUNSOR,STKURETKOD,STKURETADI,STKTEDARIKKOD," &
                                      vbCrLf & "STKTEDARIKADI,STKKALKONTKOD,STKSN1EVRAKNO,STKSN2EVRAKNO,STKGRUPKOD,STKSEVNO,STKOZELBAKIYE,STKOZELBAKIYE2,STKOZELBAKIYE3,STKOZELBAKIYE4,STKOZELBAKIYE5,STKREZGIRSIPMIK," &
                                      vbCrLf & "STKREZGIRSIPTUT,STKREZCIKSIPMIK,STKREZCIKSIPTUT,STKREZGIRURTMIK,STKREZGIRURTTUT,STKREZCIKURTMIK,STKREZCIKURTTUT,STKOTVORAN,STKOTVTUTAR,STKFIREORAN,STKKARORAN,STKPARTIEVRAKNO," &
                                      vbCrLf & "STKOTVVERGIKOD,STKEKVERGIKOD,STKURESTKKOD,STKTEDSTKKOD,STKEKCHAR1,STKEKCHAR2,STKEKINT1,STKEKINT2,STKEKDATE1,STKEKDATE2,STKEKDBL1,STKEKDBL2,STKDISGTIPKOD,STKDISMENSEI,STKDISREJIM," &
                                      vbCrLf & "STKDISMARKATIP,STKDISMARKATUR,STKDISTESCILNO,STKDISMARKAADI,STKDISMARKAREFNO,STKDISKABBRM,STKDISKABNO,STKDISKABADET,STKOKCTARTFLAG,STKOKCPLUNO,STKOKCDEPNO,STKOKCGONFLAG) " &
                                      vbCrLf & "VALUES(@STKKOD,@STKCINSI,@STKCINSI2,@STKCINSI3," &
                                      vbCrLf & "@STKBIRIM,@STKBIRIM2,'" & Con.DecimalToSting(item.STKBRM2CAR) & "','" & Con.DecimalToSting(item.STKBRM2BOL) & "'," &
                                      vbCrLf & "@STKBIRIM3,'" & Con.DecimalToSting(item.STKBRM3CAR) & "','" & Con.DecimalToSting(item.STKBRM3BOL) & "',@STKBIRIM4," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKBRM4CAR) & "','" & Con.DecimalToSting(item.STKBRM4BOL) & "',@STKBIRIM5,'" & Con.DecimalToSting(item.STKBRM5CAR) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKBRM5BOL) & "',@STKOZKOD1,@STKOZKOD2,@STKOZKOD3,@STKOZKOD4," &
                                      vbCrLf & "@STKOZKOD5,'" & item.STKKARTTIP1 & "','" & item.STKKARTTIP2 & "','" & item.STKKARTTIP3 & "','" & item.STKKARTTIP4 & "'," &
                                      vbCrLf & "'" & item.STKKARTTIP5 & "','" & item.STKKARTTIP6 & "','" & item.STKKARTTIP7 & "','" & item.STKKARTTIP8 & "','" & item.STKKARTTIP9 & "','" & item.STKKARTTIP10 & "'," &
                                      vbCrLf & "'" & item.STKKARTTIP11 & "','" & item.STKKARTTIP12 & "','" & item.STKKARTTIP13 & "','" & item.STKKARTTIP14 & "','" & Con.DecimalToSting(item.STKBAKIYE) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKBAKIYE2) & "','" & Con.DecimalToSting(item.STKBAKIYE3) & "','" & Con.DecimalToSting(item.STKBAKIYE4) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKBAKIYE5) & "','" & Con.DecimalToSting(item.STKYAOFIYAT) & "',@STKACIK1,@STKACIK2,@STKACIK3," &
                                      vbCrLf & "@STKACIK4,@STKACIK5,'" & item.STKGENKDVNO & "','" & Con.DecimalToSting(item.STKGENISK1) & "','" & Con.DecimalToSting(item.STKGENISK2) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKGENISK3) & "','" & Con.DecimalToSting(item.STKGENISK4) & "','" & Con.DecimalToSting(item.STKGENISK5) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKKRITIKSEVIYE) & "','" & Con.DecimalToSting(item.STKOPTIMALSEVIYE) & "','" & item.STKODEGUN & "',@STKPROKOD," &
                                      vbCrLf & "'" & Con.DateToSting(item.STKSYFTARIHI) & "',@STKSYFSAATI,'" & item.STKBOZULMASURESI & "','" & item.STKKULLANIMSURESI & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKEKSAHA1) & "','" & Con.DecimalToSting(item.STKEKSAHA2) & "','" & Con.DecimalToSting(item.STKEUAFIYAT) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKEPAFIYAT) & "','" & Con.DecimalToSting(item.STKEUSFIYAT) & "','" & Con.DecimalToSting(item.STKEPSFIYAT) & "'," &
                                      vbCrLf & "@STKURTSNKOD,'" & item.STKURTBRTIP & "',@STKBOLKODU,@STKREYKODU,@STKRAFKODU,'" & item.STKCALFLAG & "'," &
                                      vbCrLf & "'" & item.STKINDKONT & "','" & item.STKFIYDEGALFLAG & "','" & item.STKFIYDEGSATFLAG & "','" & item.STKIADEALFLAG & "','" & item.STKIADESATFLAG & "'," &
                                      vbCrLf & "'" & item.STKMIKKONTALFLAG & "','" & Con.DecimalToSting(item.STKMIKKONTALMIN) & "','" & Con.DecimalToSting(item.STKMIKKONTALMAX) & "','" & item.STKMIKKONTSATFLAG & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKMIKKONTSATMIN) & "','" & Con.DecimalToSting(item.STKMIKKONTSATMAX) & "','" & item.STKFIYKONTALFLAG & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKFIYKONTALMIN) & "','" & Con.DecimalToSting(item.STKFIYKONTALMAX) & "','" & item.STKFIYKONTSATFLAG & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKFIYKONTSATMIN) & "','" & Con.DecimalToSting(item.STKFIYKONTSATMAX) & "',@STKOTOGIRFIY," &
                                      vbCrLf & "@STKOTOCIKFIY,@STKDOVKOD1,@STKDOVTUR1,@STKDOVKOD2,@STKDOVTUR2," &
                                      vbCrLf & "@STKDOVKOD3,@STKDOVTUR3,@STKDOVKOD4,@STKDOVTUR4,@STKDOVKOD5," &
                                      vbCrLf & "@STKDOVTUR5,@STKURUNSOR,@STKURETKOD,@STKURETADI,@STKTEDARIKKOD," &
                                      vbCrLf & "@STKTEDARIKADI,@STKKALKONTKOD,'" & item.STKSN1EVRAKNO & "','" & item.STKSN2EVRAKNO & "',@STKGRUPKOD," &
                                      vbCrLf & "'" & item.STKSEVNO & "','" & Con.DecimalToSting(item.STKOZELBAKIYE) & "','" & Con.DecimalToSting(item.STKOZELBAKIYE2) & "','" & Con.DecimalToSting(item.STKOZELBAKIYE3) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKOZELBAKIYE4) & "','" & Con.DecimalToSting(item.STKOZELBAKIYE5) & "','" & Con.DecimalToSting(item.STKREZGIRSIPMIK) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKREZGIRSIPTUT) & "','" & Con.DecimalToSting(item.STKREZCIKSIPMIK) & "','" & Con.DecimalToSting(item.STKREZCIKSIPTUT) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKREZGIRURTMIK) & "','" & Con.DecimalToSting(item.STKREZGIRURTTUT) & "','" & Con.DecimalToSting(item.STKREZCIKURTMIK) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKREZCIKURTTUT) & "','" & Con.DecimalToSting(item.STKOTVORAN) & "','" & Con.DecimalToSting(item.STKOTVTUTAR) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKFIREORAN) & "','" & Con.DecimalToSting(item.STKKARORAN) & "','" & item.STKPARTIEVRAKNO & "',@STKOTVVERGIKOD," &
                                      vbCrLf & "@STKEKVERGIKOD,@STKURESTKKOD,@STKTEDSTKKOD,@STKEKCHAR1,@STKEKCHAR2,'" & item.STKEKINT1 & "'," &
                                      vbCrLf & "'" & item.STKEKINT2 & "','" & Con.DateToSting(item.STKEKDATE1) & "','" & Con.DateToSting(item.STKEKDATE2) & "','" & Con.DecimalToSting(item.STKEKDBL1) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKEKDBL2) & "',@STKDISGTIPKOD,@STKDISMENSEI,@STKDISREJIM,'" & item.STKDISMARKATIP & "'," &
                                      vbCrLf & "'" & item.STKDISMARKATUR & "',@STKDISTESCILNO,@STKDISMARKAADI,'" & item.STKDISMARKAREFNO & "',@STKDISKABBRM," &
                                      vbCrLf & "@STKDISKABNO,'" & item.STKDISKABADET & "','" & item.STKOKCTARTFLAG & "','" & item.STKOKCPLUNO & "','" & item.STKOKCDEPNO & "','" & item.STKOKCGONFLAG & "')"

                ' If(x, "") turns Nothing into an empty string, because SqlClient treats a
                ' parameter whose Value is Nothing as not supplied and fails the command. Every
                ' @name in the VALUES list must be added here exactly once.
                Command.Parameters.AddWithValue("@STKKOD", If(item.STKKOD, ""))
                Command.Parameters.AddWithValue("@STKCINSI", If(item.STKCINSI, ""))
                Command.Parameters.AddWithValue("@STKCINSI2", If(item.STKCINSI2, ""))
                Command.Parameters.AddWithValue("@STKCINSI3", If(item.STKCINSI3, ""))
                Command.Parameters.AddWithValue("@STKBIRIM", If(item.STKBIRIM, ""))
                Command.Parameters.AddWithValue("@STKBIRIM2", If(item.STKBIRIM2, ""))
                Command.Parameters.AddWithValue("@STKBIRIM3", If(item.STKBIRIM3, ""))
                Command.Parameters.AddWithValue("@STKBIRIM4", If(item.STKBIRIM4, ""))
                Command.Parameters.AddWithValue("@STKBIRIM5", If(item.STKBIRIM5, ""))
                Command.Parameters.AddWithValue("@STKOZKOD1", If(item.STKOZKOD1, ""))
                Command.Parameters.AddWithValue("@STKOZKOD2", If(item.STKOZKOD2, ""))
                Command.Parameters.AddWithValue("@STKOZKOD3", If(item.STKOZKOD3, ""))
                Command.Parameters.AddWithValue("@STKOZKOD4", If(item.STKOZKOD4, ""))
                Command.Parameters.AddWithValue("@STKOZKOD5", If(item.STKOZKOD5, ""))
                Command.Parameters.AddWithValue("@STKACIK1", If(item.STKACIK1, ""))
                Command.Parameters.AddWithValue("@STKACIK2", If(item.STKACIK2, ""))
                Command.Parameters.AddWithValue("@STKACIK3", If(item.STKACIK3, ""))
                Command.Parameters.AddWithValue("@STKACIK4", If(item.STKACIK4, ""))
                Command.Parameters.AddWithValue("@STKACIK5", If(item.STKACIK5, ""))
                Command.Parameters.AddWithValue("@STKPROKOD", If(item.STKPROKOD, ""))
                Command.Parameters.AddWithValue("@STKSYFSAATI", If(item.STKSYFSAATI, ""))
                Command.Parameters.AddWithValue("@STKURTSNKOD", If(item.STKURTSNKOD, ""))
                Command.Parameters.AddWithValue("@STKBOLKODU", If(item.STKBOLKODU, ""))
                Command.Parameters.AddWithValue("@STKREYKODU", If(item.STKREYKODU, ""))
                Command.Parameters.AddWithValue("@STKRAFKODU", If(item.STKRAFKODU, ""))
                Command.Parameters.AddWithValue("@STKOTOGIRFIY", If(item.STKOTOGIRFIY, ""))
                Command.Parameters.AddWithValue("@STKOTOCIKFIY", If(item.STKOTOCIKFIY, ""))
                Command.Parameters.AddWithValue("@STKDOVKOD1", If(item.STKDOVKOD1, ""))
                Command.Parameters.AddWithValue("@STKDOVTUR1", If(item.STKDOVTUR1, ""))
                Command.Parameters.AddWithValue("@STKDOVKOD2", If(item.STKDOVKOD2, ""))
                Command.Parameters.AddWithValue("@STKDOVTUR2", If(item.STKDOVTUR2, ""))
                Command.Parameters.AddWithValue("@STKDOVKOD3", If(item.STKDOVKOD3, ""))
                Command.Parameters.AddWithValue("@STKDOVTUR3", If(item.STKDOVTUR3, ""))
                Command.Parameters.AddWithValue("@STKDOVKOD4", If(item.STKDOVKOD4, ""))
                Command.Parameters.AddWithValue("@STKDOVTUR4", If(item.STKDOVTUR4, ""))
                Command.Parameters.AddWithValue("@STKDOVKOD5", If(item.STKDOVKOD5, ""))
                Command.Parameters.AddWithValue("@STKDOVTUR5", If(item.STKDOVTUR5, ""))
                Command.Parameters.AddWithValue("@STKURUNSOR", If(item.STKURUNSOR, ""))
                Command.Parameters.AddWithValue("@STKURETKOD", If(item.STKURETKOD, ""))
                Command.Parameters.AddWithValue("@STKURETADI", If(item.STKURETADI, ""))
                Command.Parameters.AddWithValue("@STKTEDARIKKOD", If(item.STKTEDARIKKOD, ""))
                Command.Parameters.AddWithValue("@STKTEDARIKADI", If(item.STKTEDARIKADI, ""))
                Command.Parameters.AddWithValue("@STKKALKONTKOD", If(item.STKKALKONTKOD, ""))
                Command.Parameters.AddWithValue("@STKGRUPKOD", If(item.STKGRUPKOD, ""))
                Command.Parameters.AddWithValue("@STKOTVVERGIKOD", If(item.STKOTVVERGIKOD, ""))
                Command.Parameters.AddWithValue("@STKEKVERGIKOD", If(item.STKEKVERGIKOD, ""))
                Command.Parameters.AddWithValue("@STKURESTKKOD", If(item.STKURESTKKOD, ""))
                Command.Parameters.AddWithValue("@STKTEDSTKKOD", If(item.STKTEDSTKKOD, ""))
                Command.Parameters.AddWithValue("@STKEKCHAR1", If(item.STKEKCHAR1, ""))
                Command.Parameters.AddWithValue("@STKEKCHAR2", If(item.STKEKCHAR2, ""))
                Command.Parameters.AddWithValue("@STKDISGTIPKOD", If(item.STKDISGTIPKOD, ""))
                Command.Parameters.AddWithValue("@STKDISMENSEI", If(item.STKDISMENSEI, ""))
                Command.Parameters.AddWithValue("@STKDISREJIM", If(item.STKDISREJIM, ""))
                Command.Parameters.AddWithValue("@STKDISTESCILNO", If(item.STKDISTESCILNO, ""))
                Command.Parameters.AddWithValue("@STKDISMARKAADI", If(item.STKDISMARKAADI, ""))
                Command.Parameters.AddWithValue("@STKDISKABBRM", If(item.STKDISKABBRM, ""))
                Command.Parameters.AddWithValue("@STKDISKABNO", If(item.STKDISKABNO, ""))
                Call Command.ExecuteNonQuery()

                ' Logs the card with reference number 0 and the stock code, after the insert has
                ' succeeded.
                Call GenelManage.SetSirketLog(Enums.Moduller.Stok, KulKod, 0, item.STKKOD,
                                           Enums.Eta.SirlogKytTipi.Kart,
                                           Enums.Eta.SirlogKonu.Kart)

                ' Called once per card with the truncated code, after its STKKART row exists.
                Call MizManage.Stok(item.STKKOD)

            Next

            ' Releases the stock module lock on the success path, after every card has been
            ' written.
            GenelManage.SetLockTable(Enums.Moduller.Stok)

        Catch ex As Exception
            ' Releases the lock before the exception reaches the caller, so a failed import does
            ' not leave the stock module locked.
            GenelManage.SetLockTable(Enums.Moduller.Stok)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one STKBARKOD row per barcode. Every row gets the passed stock code, not any code
    ''' stored on the barcode object. Unit number, multiplier, type, structure number and item
    ''' number are quoted literals, and the text fields are null-guarded parameters. Any failure is
    ''' rethrown unchanged to the caller.
    ''' </summary>
    Public Sub InsertBarKod(_StkKod As String, _Barkod As List(Of STKBARKOD))
        Try
            For Each item As STKBARKOD In _Barkod
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKBARKOD(STKBARKOD,STKBARSTKKOD,STKBARBRMNO,STKBARKATSAYI,STKBARTIP,STKBARYAPINO," &
                                     vbCrLf & "STKBARBOYUT1,STKBARBOYUT2,STKBARBOYUT3,STKBARBOYUT4,STKBARBOYUT5,STKBARFIYTIP,STKBARITEMNO) VALUES(@STKBARKOD,@STKBARSTKKOD," &
                                     vbCrLf & "'" & item.STKBARBRMNO & "','" & Con.DecimalToSting(item.STKBARKATSAYI) & "','" & item.STKBARTIP & "','" & item.STKBARYAPINO & "',@STKBARBOYUT1," &
                                     vbCrLf & "@STKBARBOYUT2,@STKBARBOYUT3," &
                                     vbCrLf & "@STKBARBOYUT4,@STKBARBOYUT5,@STKBARFIYTIP,'" & item.STKBARITEMNO & "')"
                Command.Parameters.AddWithValue("@STKBARKOD", If(item.STKBARKOD, ""))
                Command.Parameters.AddWithValue("@STKBARSTKKOD", If(_StkKod, ""))
                Command.Parameters.AddWithValue("@STKBARBOYUT1", If(item.STKBARBOYUT1, ""))
                Command.Parameters.AddWithValue("@STKBARBOYUT2", If(item.STKBARBOYUT2, ""))
                Command.Parameters.AddWithValue("@STKBARBOYUT3", If(item.STKBARBOYUT3, ""))
                Command.Parameters.AddWithValue("@STKBARBOYUT4", If(item.STKBARBOYUT4, ""))
                Command.Parameters.AddWithValue("@STKBARBOYUT5", If(item.STKBARBOYUT5, ""))
                Command.Parameters.AddWithValue("@STKBARFIYTIP", If(item.STKBARFIYTIP, ""))
                Command.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inserts detail rows for a stock code and numbers them itself. SiraNo starts at 1 and goes up
    ''' by one per row in list order, so three rows get STKDETITEMNO 1, 2 and 3 whatever the caller
    ''' set. STKDETTIP is converted with CInt and embedded as a literal.
    ''' </summary>
    Public Sub InsertDetay(_StkKod As String, _Detay As List(Of STKDETAY))
        Try
            Dim SiraNo = 1

            For Each item As STKDETAY In _Detay

                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKDETAY(STKDETBKOD,STKDETSKOD,STKDETTIP,STKDETITEMNO) " &
                                      vbCrLf & "VALUES(@STKDETBKOD,@STKDETSKOD,'" & CInt(item.STKDETTIP) & "','" & SiraNo & "')"
                Command.Parameters.AddWithValue("@STKDETBKOD", If(item.STKDETBKOD, ""))
                Command.Parameters.AddWithValue("@STKDETSKOD", If(_StkKod, ""))
                Command.ExecuteNonQuery()

                SiraNo += 1

            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one STKFIYAT row per price entry. Unlike InsertDetay and InsertEbat, the item number
    ''' comes from STKFIYITEMNO on the caller's object and is not generated here. Start and end
    ''' dates go through DateToSting. The start and end times, depot, price number, currency and
    ''' payment code are null-guarded parameters.
    ''' </summary>
    Public Sub InsertFiyat(_StkKod As String, _Fiyat As List(Of STKFIYAT))
        Try
            For Each item As STKFIYAT In _Fiyat
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKFIYAT(STKFIYSTKKOD,STKFIYDEPKOD,STKFIYNO,STKFIYITEMNO,STKFIYTUTAR,STKFIYDOVKOD,STKFIYDOVTUR," &
                                      vbCrLf & "STKFIYISKYUZ1,STKFIYISKYUZ2,STKFIYISKYUZ3,STKFIYISKYUZ4,STKFIYISKYUZ5,STKFIYISKTUT1,STKFIYISKTUT2,STKFIYISKTUT3,STKFIYISKTUT4,STKFIYISKTUT5,STKFIYKDVNO," &
                                      vbCrLf & "STKFIYKDVFLAG,STKFIYODEGUN,STKFIYBASTAR,STKFIYBASSAAT,STKFIYBITTAR,STKFIYBITSAAT,STKFIYKONTFLAG,STKFIYODEKOD) VALUES(@STKFIYSTKKOD,@STKFIYDEPKOD," &
                                      vbCrLf & "@STKFIYNO,'" & item.STKFIYITEMNO & "','" & Con.DecimalToSting(item.STKFIYTUTAR) & "',@STKFIYDOVKOD,@STKFIYDOVTUR," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKFIYISKYUZ1) & "','" & Con.DecimalToSting(item.STKFIYISKYUZ2) & "','" & Con.DecimalToSting(item.STKFIYISKYUZ3) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKFIYISKYUZ4) & "','" & Con.DecimalToSting(item.STKFIYISKYUZ5) & "','" & Con.DecimalToSting(item.STKFIYISKTUT1) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKFIYISKTUT2) & "','" & Con.DecimalToSting(item.STKFIYISKTUT3) & "','" & Con.DecimalToSting(item.STKFIYISKTUT4) & "'," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.STKFIYISKTUT5) & "','" & item.STKFIYKDVNO & "','" & item.STKFIYKDVFLAG & "','" & item.STKFIYODEGUN & "','" & Con.DateToSting(item.STKFIYBASTAR) & "'," &
                                      vbCrLf & "@STKFIYBASSAAT,'" & Con.DateToSting(item.STKFIYBITTAR) & "',@STKFIYBITSAAT,'" & item.STKFIYKONTFLAG & "',@STKFIYODEKOD)"
                Command.Parameters.AddWithValue("@STKFIYSTKKOD", If(_StkKod, ""))
                Command.Parameters.AddWithValue("@STKFIYDEPKOD", If(item.STKFIYDEPKOD, ""))
                Command.Parameters.AddWithValue("@STKFIYNO", If(item.STKFIYNO, ""))
                Command.Parameters.AddWithValue("@STKFIYDOVKOD", If(item.STKFIYDOVKOD, ""))
                Command.Parameters.AddWithValue("@STKFIYDOVTUR", If(item.STKFIYDOVTUR, ""))
                Command.Parameters.AddWithValue("@STKFIYBASSAAT", If(item.STKFIYBASSAAT, ""))
                Command.Parameters.AddWithValue("@STKFIYBITSAAT", If(item.STKFIYBITSAAT, ""))
                Command.Parameters.AddWithValue("@STKFIYODEKOD", If(item.STKFIYODEKOD, ""))
                Command.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inserts size rows for the stock code with EBATSIRANO numbered 1, 2, 3 in list order.
    ''' EBATMODUL and EBATKONU are both written as the literal 1. DeleteEbatlar removes rows by
    ''' EBATKOD and EBATMODUL = 1, so the two methods must keep the same module value.
    ''' </summary>
    Public Sub InsertEbat(_StkKod As String, _Ebatlar As List(Of EBATLAR))
        Try
            Dim SiraNo As Integer = 1

            For Each item As EBATLAR In _Ebatlar
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..EBATLAR(EBATMODUL,EBATKONU,EBATKOD,EBATSIRANO,EBATMIK1,EBATBIR1,EBATMIK2,EBATBIR2,EBATMIK3,EBATBIR3,EBATMIK4,EBATBIR4,EBATMIK5,EBATBIR5,EBATMIK6,EBATBIR6,EBATMIK7,EBATBIR7)" &
                                      vbCrLf & "VALUES('" & 1 & "','" & 1 & "',@EBATKOD,'" & SiraNo & "','" & Con.DecimalToSting(item.EBATMIK1) & "',@EBATBIR1," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.EBATMIK2) & "',@EBATBIR2,'" & Con.DecimalToSting(item.EBATMIK3) & "',@EBATBIR3,'" & Con.DecimalToSting(item.EBATMIK4) & "',@EBATBIR4," &
                                      vbCrLf & "'" & Con.DecimalToSting(item.EBATMIK5) & "',@EBATBIR5,'" & Con.DecimalToSting(item.EBATMIK6) & "',@EBATBIR6,'" & Con.DecimalToSting(item.EBATMIK7) & "',@EBATBIR7)"
                Command.Parameters.AddWithValue("@EBATKOD", If(_StkKod, ""))
                Command.Parameters.AddWithValue("@EBATBIR1", If(item.EBATBIR1, ""))
                Command.Parameters.AddWithValue("@EBATBIR2", If(item.EBATBIR2, ""))
                Command.Parameters.AddWithValue("@EBATBIR3", If(item.EBATBIR3, ""))
                Command.Parameters.AddWithValue("@EBATBIR4", If(item.EBATBIR4, ""))
                Command.Parameters.AddWithValue("@EBATBIR5", If(item.EBATBIR5, ""))
                Command.Parameters.AddWithValue("@EBATBIR6", If(item.EBATBIR6, ""))
                Command.Parameters.AddWithValue("@EBATBIR7", If(item.EBATBIR7, ""))
                Command.ExecuteNonQuery()
                SiraNo += 1
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inserts general-property rows with GENMODUL and GENKONU fixed at 1, which matches the
    ''' GENMODUL = 1 filter in DeleteGenelOzellikler. GENINT and GENDATE are concatenated as they
    ''' are, and GENDBL goes through DecimalToSting.
    ''' </summary>
    Public Sub InsertGenelOzellikler(_stkgenel As List(Of TSTKGENEL))
        Try
            For Each item As TSTKGENEL In _stkgenel
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TSTKGENEL(GENSTKKOD,GENMODUL,GENKONU,GENINT,GENSTR,GENDBL,GENDATE) " &
                                      vbCrLf & "VALUES(@GENSTKKOD,'" & 1 & "','" & 1 & "','" & item.GENINT & "',@GENSTR,'" & Con.DecimalToSting(item.GENDBL) & "','" & item.GENDATE & "')"
                Command.Parameters.AddWithValue("@GENSTKKOD", If(item.GENSTKKOD, ""))
                Command.Parameters.AddWithValue("@GENSTR", If(item.GENSTR, ""))
                Command.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one STKREZERV row per entry. Every column is a parameter, so no value is embedded in
    ''' the SQL text. AddWithValue infers each SQL type from the property's runtime type.
    ''' </summary>
    Public Sub InsertStkRezerv(_StkKod As String, _stkrezerv As List(Of STKREZERV))
        Try
            For Each item As STKREZERV In _stkrezerv
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKREZERV(STKREZSTKKOD,STKREZDEPKOD,STKREZGIRSIPTEMGUN,
                    STKREZGIRSIPTESGUN,STKREZGIRSIPMIKFLAG,STKREZGIRSIPMINMIK,STKREZGIRSIPMAXMIK,STKREZGIRSIPTUTFLAG,STKREZGIRSIPMINTUT,STKREZGIRSIPMAXTUT,
                    STKREZCIKSIPTEMGUN,STKREZCIKSIPTESGUN,STKREZCIKSIPMIKFLAG,STKREZCIKSIPMINMIK,STKREZCIKSIPMAXMIK,STKREZCIKSIPTUTFLAG,STKREZCIKSIPMINTUT,
                    STKREZCIKSIPMAXTUT,STKREZGIRURTTEMGUN,STKREZGIRURTTESGUN,STKREZGIRURTMIKFLAG,STKREZGIRURTMINMIK,STKREZGIRURTMAXMIK,STKREZGIRURTTUTFLAG,
                    STKREZGIRURTMINTUT,STKREZGIRURTMAXTUT,STKREZCIKURTTEMGUN,STKREZCIKURTTESGUN,STKREZCIKURTMIKFLAG,STKREZCIKURTMINMIK,STKREZCIKURTMAXMIK,
                    STKREZCIKURTTUTFLAG,STKREZCIKURTMINTUT,STKREZCIKURTMAXTUT) VALUES(@STKREZSTKKOD,@STKREZDEPKOD,@STKREZGIRSIPTEMGUN,@STKREZGIRSIPTESGUN,
                    @STKREZGIRSIPMIKFLAG,@STKREZGIRSIPMINMIK,@STKREZGIRSIPMAXMIK,@STKREZGIRSIPTUTFLAG,@STKREZGIRSIPMINTUT,@STKREZGIRSIPMAXTUT,
                    @STKREZCIKSIPTEMGUN,@STKREZCIKSIPTESGUN,@STKREZCIKSIPMIKFLAG,@STKREZCIKSIPMINMIK,@STKREZCIKSIPMAXMIK,@STKREZCIKSIPTUTFLAG,
                    @STKREZCIKSIPMINTUT,@STKREZCIKSIPMAXTUT,@STKREZGIRURTTEMGUN,@STKREZGIRURTTESGUN,@STKREZGIRURTMIKFLAG,@STKREZGIRURTMINMIK,
                    @STKREZGIRURTMAXMIK,@STKREZGIRURTTUTFLAG,@STKREZGIRURTMINTUT,@STKREZGIRURTMAXTUT,@STKREZCIKURTTEMGUN,@STKREZCIKURTTESGUN,
                    @STKREZCIKURTMIKFLAG,@STKREZCIKURTMINMIK,@STKREZCIKURTMAXMIK,@STKREZCIKURTTUTFLAG,@STKREZCIKURTMINTUT,@STKREZCIKURTMAXTUT)"

                ' These values are passed without an If(x, "") guard. A string property left as
                ' Nothing counts as an unsupplied parameter, and the insert fails for that row.
                Command.Parameters.AddWithValue("@STKREZSTKKOD", _StkKod)
                Command.Parameters.AddWithValue("@STKREZDEPKOD", item.STKREZDEPKOD)
                Command.Parameters.AddWithValue("@STKREZGIRSIPTEMGUN", item.STKREZGIRSIPTEMGUN)
                Command.Parameters.AddWithValue("@STKREZGIRSIPTESGUN", item.STKREZGIRSIPTESGUN)
                Command.Parameters.AddWithValue("@STKREZGIRSIPMIKFLAG", item.STKREZGIRSIPMIKFLAG)
                Command.Parameters.AddWithValue("@STKREZGIRSIPMINMIK", item.STKREZGIRSIPMINMIK)
                Command.Parameters.AddWithValue("@STKREZGIRSIPMAXMIK", item.STKREZGIRSIPMAXMIK)
                Command.Parameters.AddWithValue("@STKREZGIRSIPTUTFLAG", item.STKREZGIRSIPTUTFLAG)
                Command.Parameters.AddWithValue("@STKREZGIRSIPMINTUT", item.STKREZGIRSIPMINTUT)
                Command.Parameters.AddWithValue("@STKREZGIRSIPMAXTUT", item.STKREZGIRSIPMAXTUT)
                Command.Parameters.AddWithValue("@STKREZCIKSIPTEMGUN", item.STKREZCIKSIPTEMGUN)
                Command.Parameters.AddWithValue("@STKREZCIKSIPTESGUN", item.STKREZCIKSIPTESGUN)
                Command.Parameters.AddWithValue("@STKREZCIKSIPMIKFLAG", item.STKREZCIKSIPMIKFLAG)
                Command.Parameters.AddWithValue("@STKREZCIKSIPMINMIK", item.STKREZCIKSIPMINMIK)
                Command.Parameters.AddWithValue("@STKREZCIKSIPMAXMIK", item.STKREZCIKSIPMAXMIK)
                Command.Parameters.AddWithValue("@STKREZCIKSIPTUTFLAG", item.STKREZCIKSIPTUTFLAG)
                Command.Parameters.AddWithValue("@STKREZCIKSIPMINTUT", item.STKREZCIKSIPMINTUT)
                Command.Parameters.AddWithValue("@STKREZCIKSIPMAXTUT", item.STKREZCIKSIPMAXTUT)
                Command.Parameters.AddWithValue("@STKREZGIRURTTEMGUN", item.STKREZGIRURTTEMGUN)
                Command.Parameters.AddWithValue("@STKREZGIRURTTESGUN", item.STKREZGIRURTTESGUN)
                Command.Parameters.AddWithValue("@STKREZGIRURTMIKFLAG", item.STKREZGIRURTMIKFLAG)
                Command.Parameters.AddWithValue("@STKREZGIRURTMINMIK", item.STKREZGIRURTMINMIK)
                Command.Parameters.AddWithValue("@STKREZGIRURTMAXMIK", item.STKREZGIRURTMAXMIK)
                Command.Parameters.AddWithValue("@STKREZGIRURTTUTFLAG", item.STKREZGIRURTTUTFLAG)
                Command.Parameters.AddWithValue("@STKREZGIRURTMINTUT", item.STKREZGIRURTMINTUT)
                Command.Parameters.AddWithValue("@STKREZGIRURTMAXTUT", item.STKREZGIRURTMAXTUT)
                Command.Parameters.AddWithValue("@STKREZCIKURTTEMGUN", item.STKREZCIKURTTEMGUN)
                Command.Parameters.AddWithValue("@STKREZCIKURTTESGUN", item.STKREZCIKURTTESGUN)
                Command.Parameters.AddWithValue("@STKREZCIKURTMIKFLAG", item.STKREZCIKURTMIKFLAG)
                Command.Parameters.AddWithValue("@STKREZCIKURTMINMIK", item.STKREZCIKURTMINMIK)
                Command.Parameters.AddWithValue("@STKREZCIKURTMAXMIK", item.STKREZCIKURTMAXMIK)
                Command.Parameters.AddWithValue("@STKREZCIKURTTUTFLAG", item.STKREZCIKURTTUTFLAG)
                Command.Parameters.AddWithValue("@STKREZCIKURTMINTUT", item.STKREZCIKURTMINTUT)
                Command.Parameters.AddWithValue("@STKREZCIKURTMAXTUT", item.STKREZCIKURTMAXTUT)


                Command.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point for removing a card. NewDeleteStok either returns True or throws, so
    ''' callers get True or an exception, never False.
    ''' </summary>
    Public Function DeleteStok(_StkKod As String, Kontrol As Boolean) As Boolean
        Try
            Return NewDeleteStok(_StkKod, Kontrol)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' With Kontrol True, first counts STKHAR rows for the code. Any count above zero throws, so a
    ''' card that has movements cannot be deleted; for example, a count of 3 raises the Turkish
    ''' error. With Kontrol False, as CreateStok passes, the check is skipped. The card row is then
    ''' deleted, followed by its six child tables.
    ''' </summary>
    Function NewDeleteStok(_StkKod As String, Kontrol As Boolean) As Boolean
        Try
            If Kontrol Then
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@pStkKod", If(_StkKod, ""))
                Command.CommandText = "select count(*) from " & Islemler.SirketName & "..STKHAR WITH(NOLOCK) WHERE STKHARSTKKOD=@pStkKod"
                ' ExecuteScalar returns an Object that is converted to Integer implicitly;
                ' COUNT(*) returns 0 when no rows match. The If below treats any non-zero count as
                ' True.
                Dim HareketSayisi As Integer = Command.ExecuteScalar

                If HareketSayisi Then
                    Throw New Exception("Hareket Görmüş Ürün Kartı Silme İşlemi Yapılamaz ...")
                End If
            End If

            ' The STKKART row is deleted first, then each child delete clears and rebinds @pStkKod
            ' on the shared Command. A failure in a later delete leaves the earlier deletes done
            ' unless the caller's transaction is rolled back.
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@pStkKod", If(_StkKod, ""))
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..STKKART WHERE STKKOD=@pStkKod"
            Command.ExecuteNonQuery()

            Call DeleteBarkod(_StkKod)
            Call DeleteDetay(_StkKod)
            Call DeleteFiyat(_StkKod)
            Call DeleteEbatlar(_StkKod)
            Call DeleteGenelOzellikler(_StkKod)
            Call DeleteStkRezerv(_StkKod)

            Return True

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads every approved stock slip type joined to its general definition: company STKFISTIP
    ''' rows with STKFTONAY = 1, matched to master STKGENFISTIP rows on STKGENFTNO = STKFTNO. Each
    ''' joined row becomes one StokWithGenel pairing both halves. The query uses no parameters, so
    ''' whatever parameters are left on Command do not affect it.
    ''' </summary>
    Function GetFisTipList() As List(Of Models.MdlFisTip.StokWithGenel)
        Try
            Command.CommandText = "select * from " & Islemler.SirketName & "..STKFISTIP," & MasterName & "..STKGENFISTIP
                WHERE STKFTONAY=1 AND STKGENFTNO=STKFTNO"

            Dim dt As New DataTable
            ' The adapter runs the shared Command on the connection Hazirla opened, and the
            ' connection stays open after Fill.
            Dim da As New SqlDataAdapter(Command)

            da.Fill(dt)

            Dim _Result As New List(Of Models.MdlFisTip.StokWithGenel)

            For Each R As DataRow In dt.Rows
                ' Columns read with .ToString turn a NULL into an empty string. The other columns
                ' are assigned directly, so a NULL in one of them fails the implicit conversion
                ' and is rethrown by the Catch.
                Dim _Stok As New Models.MdlFisTip.Stok With {
                        .STKFTMODUL = R("STKFTMODUL"),
                        .STKFTNO = R("STKFTNO"),
                        .STKFTKOD = R("STKFTKOD").ToString,
                        .STKFTACIKLAMA = R("STKFTACIKLAMA").ToString,
                        .STKFTONAY = R("STKFTONAY"),
                        .STKFTEVRAKNO = R("STKFTEVRAKNO"),
                        .STKFTDIZDOS = R("STKFTDIZDOS").ToString,
                        .STKFTFIYTIP = R("STKFTFIYTIP").ToString,
                        .STKFTMAXSATIR = R("STKFTMAXSATIR"),
                        .STKFTOTVFLAG = R("STKFTOTVFLAG"),
                        .STKFTMUHFTNO = R("STKFTMUHFTNO"),
                        .STKFTMUHGRUP = R("STKFTMUHGRUP").ToString}

                Dim _Genel As New Models.MdlFisTip.StokGenel With {
                        .STKGENFTNO = R("STKGENFTNO"),
                        .STKGENFTKOD = R("STKGENFTKOD").ToString,
                        .STKGENFTACIKLAMA = R("STKGENFTACIKLAMA").ToString,
                        .STKGENFTKAYONC = R("STKGENFTKAYONC"),
                        .STKGENFTOZELFIS = R("STKGENFTOZELFIS"),
                        .STKGENFTDEPO = R("STKGENFTDEPO"),
                        .STKGENFTIADE = R("STKGENFTIADE"),
                        .STKGENFTTIP = R("STKGENFTTIP"),
                        .STKGENFTMUH = R("STKGENFTMUH")}

                _Result.Add(New Models.MdlFisTip.StokWithGenel With {
                            .Stok = _Stok,
                            .StokGenel = _Genel})
            Next

            Return _Result

        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region '-------- Stok Kart İşlemleri İşaretleri ------

#Region "Varyant Stok Silme İşlemleri"

    ''' <summary>
    ''' Removes every barcode row whose STKBARSTKKOD equals the code. A Nothing code is bound as an
    ''' empty string and so matches rows that have an empty code.
    ''' </summary>
    Public Sub DeleteBarkod(_StkKod As String)
        Try
            '!-- BARKOD SİLME --!
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@pStkKod", If(_StkKod, ""))
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..STKBARKOD WHERE STKBARSTKKOD=@pStkKod"
            Command.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Removes every STKDETAY row whose STKDETSKOD equals the code. It is called from NewDeleteStok
    ''' after the card row has been deleted.
    ''' </summary>
    Public Sub DeleteDetay(_Stkkod As String)
        Try
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@pStkKod", If(_Stkkod, ""))
            Command.CommandText = "delete from " & Islemler.SirketName & "..STKDETAY WHERE STKDETSKOD=@pStkKod"
            Command.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Removes every STKFIYAT row for the code, across all depots and price numbers.
    ''' </summary>
    Public Sub DeleteFiyat(_StkKod As String)
        Try
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@pStkKod", If(_StkKod, ""))
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..STKFIYAT WHERE STKFIYSTKKOD=@pStkKod"
            Command.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Only size rows with EBATMODUL = 1 are removed, which is the value InsertEbat writes. Size
    ''' rows for the same code under another module value stay in place.
    ''' </summary>
    Public Sub DeleteEbatlar(_StkKod As String)
        Try
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@pStkKod", If(_StkKod, ""))
            ' The concatenation `& 1 & "" & ""` produces the text "EBATMODUL=1"; the two empty
            ' strings add nothing to it.
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..EBATLAR WHERE EBATKOD=@pStkKod AND EBATMODUL=" & 1 & "" & ""
            Command.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Matches on GENSTKKOD and GENMODUL = 1, the module value InsertGenelOzellikler writes. Rows
    ''' with another GENMODUL are left in place.
    ''' </summary>
    Public Sub DeleteGenelOzellikler(_StkKod As String)
        Try
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@pStkKod", If(_StkKod, ""))
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TSTKGENEL WHERE GENSTKKOD=@pStkKod AND GENMODUL=" & 1 & "" & ""
            Command.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Removes every reserve row for the code, whatever its depot.
    ''' </summary>
    Public Sub DeleteStkRezerv(_StkKod As String)
        Try
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@pStkKod", If(_StkKod, ""))
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..STKREZERV WHERE STKREZSTKKOD=@pStkKod"
            Command.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region '-------- Varyant Stok Silme İşlemleri İşaretleri İşaretleri ------

#Region "Stok Fiş İşlemleri"

    ''' <summary>
    ''' Outcome of one saved stock slip. RefNo is the slip's reference number, and EvrakNo is the
    ''' document number used or generated. When DepoFlag is 1, KarRefNo holds the reference number
    ''' of the mirrored counter-warehouse slip; otherwise KarRefNo keeps whatever STKFISREFNO2 the
    ''' caller supplied.
    ''' </summary>
    Public Class IResultStk
        Public Property RefNo As Integer
        Public Property KarRefNo As Integer
        Public Property EvrakNo As String
        Public Property DepoFlag As Integer
    End Class

    ''' <summary>
    ''' Saves each slip under the stock module lock. For each slip it loads the slip-type
    ''' parameters, allocates or reuses reference numbers, deletes an older copy, builds the lines
    ''' with computed totals, and auto-creates missing lot cards. Then it inserts the STKHAR lines
    ''' and the STKFIS header, mirrors warehouse transfers into a second slip, calls Mizan.Stok per
    ''' line, advances the reference counter for new slips and logs. It returns one IResultStk per
    ''' slip, in input order.
    ''' </summary>
    Public Function InsertStokFis(sirketname As String, _StkFis As List(Of STKFIS)) As List(Of IResultStk)
        ' Uses the argument only when no company name has been set yet. Lines and headers are
        ' written to the sirketname argument, while the lot check, StkFisCopy and the card tables
        ' use Islemler.SirketName. Both must therefore name the same database for the mirror copy
        ' to find the new rows.
        If Islemler.SirketName Is Nothing Then
            Islemler.SirketName = sirketname
        End If
        Dim GenelManage As New Genel(Command)
        GenelManage.GetLockTable(Enums.Moduller.Stok)
        Try
            Dim Con As New Obredex.Convert

            Dim MizManage As New Mizan(Command)
            Dim Sonuc As New List(Of IResultStk)

            For Each item As STKFIS In _StkFis
                ' Zero is rejected for both the slip type and the source module, inside the Try,
                ' so the lock is released before the exception leaves the method.
                If item.STKFISTIPI = 0 Then Throw New Exception("Fiş Tipi Belirtilmemiş ...")
                If item.STKFISKAYNAK = 0 Then Throw New Exception("Lütfen Modül Belirtiniz ...")

                ' A RefNo of zero marks a new slip. A non-zero RefNo means the slip already exists
                ' and is rewritten under the same number.
                Dim RefNo As Integer = item.STKFISREFNO

                Dim KarRefNo As Integer = item.STKFISREFNO2

                Dim DepoFlag As Integer = 0

                Dim EvrakNo As String = item.STKFISEVRAKNO1

                ' Formats the slip date as eight digits, year, month and day, for the quoted
                ' STKHARTAR literal and the @STKFISTAR parameter.
                Dim Tarih As String = If(IsDBNull(item.STKFISTAR), Now.ToString("yyyyMMdd"), item.STKFISTAR.ToString("yyyyMMdd"))
                If Tarih = "" Then Throw New Exception("Lütfen Tarih Belirtiniz ...")

                ' An empty or Nothing workplace code falls back to Islemler.Ozellikler.IsyeriKodu.
                ' The fallback is written back onto the caller's STKFIS object.
                If item.STKFISISYKOD = "" Then item.STKFISISYKOD = Islemler.Ozellikler.IsyeriKodu

                ' Loads the stock slip-type definition for STKFISTIPI. The general part supplies
                ' the in/out flag (TIPI), the special-slip and KAYONC flags, the return flag and
                ' DepoFlag. The company part supplies the document-number series ENo and the
                ' STKFTNO written to the header.
                Dim manageFisTip As New ManageFisTip(Command, item.STKFISTIPI, Enums.Moduller.Stok, MasterName)

                Dim MdlFisTipGenel As Models.MdlFisTip.StokGenel = manageFisTip.ParamFisTip.StokGenel
                Dim MdlFisTip As Models.MdlFisTip.Stok = manageFisTip.ParamFisTip.Stok

                Dim TIPI As Integer = MdlFisTipGenel.STKGENFTTIP

                Dim OZELFIS As Integer = MdlFisTipGenel.STKGENFTOZELFIS

                Dim KAYONC As Integer = MdlFisTipGenel.STKGENFTKAYONC

                DepoFlag = MdlFisTipGenel.STKGENFTDEPO

                Dim FisTipi As Integer = item.STKFISTIPI

                Dim ENo As Integer = MdlFisTip.STKFTEVRAKNO

                ' For a new slip, the counter gives RefNo. When DepoFlag is 1, the mirrored slip
                ' takes the next number: RefNo 500 gives KarRefNo 501. That number is stored in
                ' item.STKFISREFNO2, so the header parameter below carries it.
                If RefNo = 0 Then
                    RefNo = GenelManage.GetEtaRefNo(Enums.Moduller.Stok)

                    If DepoFlag = 1 Then
                        KarRefNo = RefNo + 1

                        item.STKFISREFNO2 = KarRefNo
                    End If
                Else
                    ' For an existing slip, the old copy is deleted first. DeleteStokFis also
                    ' removes the slip named in the old header's STKFISREFNO2. When DepoFlag is 1,
                    ' the caller's KarRefNo is deleted explicitly as well, before the same numbers
                    ' are reused.
                    Call DeleteStokFis(RefNo, sirketname)

                    If DepoFlag = 1 Then
                        Call DeleteStokFis(KarRefNo, sirketname)

                        item.STKFISREFNO2 = KarRefNo
                    End If
                End If

                ' A missing document number is generated from the slip type's series ENo. A
                ' supplied number is kept as it is.
                If EvrakNo = "" Then EvrakNo = Genel.GetEtaEvrakNo(Enums.Moduller.Stok, ENo, Command)
                If Command.Parameters.Count Then Command.Parameters.Clear()
                ' Line counter written to STKHARSIRANO as 1, 2, 3 in STKHARLIST order. StkFisCopy
                ' later copies the lines ordered by this column.
                Dim StkSatirNo As Integer = 1

                ' Receives one entry per line, repeats included, so Mizan.Stok runs once per line,
                ' not once per distinct code.
                Dim StokKoduList As New List(Of String)

                ' Only the VAT, discount and excise totals are built up from the computed lines.
                ' The gross, net, total and currency totals on the header are taken from the
                ' caller's STKFIS as supplied.
                Dim _Toplamlar As New Calculate.Toplamlar

                Dim KdvTutari As Decimal = 0
                Dim ToplamIndirim As Decimal = 0
                Dim OtvTutari As Decimal = 0

                If Command.Parameters.Count Then Command.Parameters.Clear()

                For Each subItem As STKHAR In item.STKHARLIST
                    ' A line value that is empty or Nothing falls back to the slip header's value.
                    ' KARDEPO stays empty unless DepoFlag is 1, so only transfer slips carry a
                    ' counter warehouse on their lines.
                    Dim ANADEPO As String = If(subItem.STKHARANADEPO = "", item.STKFISANADEPO, subItem.STKHARANADEPO)
                    Dim KARDEPO As String = If(DepoFlag = 1, If(subItem.STKHARKARDEPO = "", item.STKFISKARDEPO, subItem.STKHARKARDEPO), "")
                    Dim MASMER As String = If(subItem.STKHARMASMER = "", item.STKFISMASMER, subItem.STKHARMASMER)
                    Dim DOVKOD As String = If(subItem.STKHARDOVKOD = "", item.STKFISDOVKOD, subItem.STKHARDOVKOD)
                    Dim CARKOD As String = If(subItem.STKHARCARKOD = "", item.STKFISCARKOD, subItem.STKHARCARKOD)

                    ' Every line is priced with VAT excluded and a withholding rate of 0. Price,
                    ' quantity, the five discount rates, the VAT rate and the excise rate come
                    ' from the line. The computed Tutar, ToplamIskonto, KdvMatrahi, KdvTutari,
                    ' ToplamTutar, NetTutar, NetFiyat, OtvMatrahi and OtvTutari replace any such
                    ' amounts the caller set on the line.
                    Dim _IGL = New Calculate.Toplamlar.Values With {
                        .Fiyat = subItem.STKHARFIYAT,
                        .IskYuz1 = subItem.STKHARISKYUZ1,
                        .IskYuz2 = subItem.STKHARISKYUZ2,
                        .IskYuz3 = subItem.STKHARISKYUZ3,
                        .IskYuz4 = subItem.STKHARISKYUZ4,
                        .IskYuz5 = subItem.STKHARISKYUZ5,
                        .KdvDahil = False,
                        .KdvYuz = subItem.STKHARKDVYUZ,
                        .Miktar = subItem.STKHARMIKTAR,
                        .OtvYuz = subItem.STKHAROTVORAN,
                        .TevkifatYuz = 0}

                    Dim Hesapla = _Toplamlar.Calculate(_IGL)

                    KdvTutari += Hesapla.KdvTutari

                    ToplamIndirim += Hesapla.ToplamIskonto

                    OtvTutari += Hesapla.OtvTutari

                    ' Lot handling applies only to lines with a lot number; in VB, Nothing <> ""
                    ' is False, so a Nothing lot is skipped too. If no PARTI row has that code, a
                    ' lot card is created before the line that refers to it is inserted.
                    If subItem.STKHARPARTINO <> "" Then
                        Command.Parameters.Clear()
                        Command.Parameters.AddWithValue("@pPartiKod", subItem.STKHARPARTINO)
                        Command.CommandText = "SELECT COUNT(*) FROM " & Islemler.SirketName & "..PARTI WHERE PARTIKOD=@pPartiKod"
                        Dim _PARTIVAR As Integer = Command.ExecuteScalar

                        If _PARTIVAR = 0 Then
                            'PARTI KARTI OLUŞTURULMALI

                            Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..PARTI(PARTIKOD,PARTIACIKLAMA,PARTIBASTAR,PARTIBITTAR,PARTIKAYPROG,PARTIKAYKOD,PARTIACIKLAMA1,PARTIACIKLAMA2,PARTIACIKLAMA3," &
                                                  vbCrLf & "PARTIACIKLAMA4,PARTIACIKLAMA5,PARTIOZKOD1,PARTIOZKOD2,PARTIOZKOD3,PARTIOZKOD4,PARTIOZKOD5,PARTIBAKIYE,PARTIBAKIYE2,PARTIBAKIYE3,PARTIBAKIYE4,PARTIBAKIYE5," &
                                                  vbCrLf & "PARTIRB1,PARTIRB2,PARTIRB3,PARTIRB4,PARTIRB5,PARTIEBTEN,PARTIEBTBOY,PARTIEBTYUK,PARTIEBTHCM,PARTIEBTAGR,PARTIDEPKOD,PARTISATFLAG,PARTICALFLAG,PARTINOT1," &
                                                  vbCrLf & "PARTINOT2,PARTINOT3,PARTINOT4,PARTINOT5,PARTINOT6,PARTINOT7,PARTINOT8,PARTINOT9,PARTINOT10,PARTINOT11,PARTINOT12,PARTINOT13,PARTINOT14,PARTINOT15,PARTINOT16," &
                                                  vbCrLf & "PARTINOT17,PARTINOT18,PARTINOT19,PARTINOT20,PARTINOT21,PARTINOT22,PARTINOT23,PARTINOT24,PARTINOT25,PARTINOT26,PARTINOT27,PARTINOT28,PARTINOT29,PARTINOT30) " &
                                                  vbCrLf & "VALUES(@PARTIKOD,@PARTIACIKLAMA,@PARTIBASTAR,@PARTIBITTAR,@PARTIKAYPROG,@PARTIKAYKOD,@PARTIACIKLAMA1,@PARTIACIKLAMA2,@PARTIACIKLAMA3," &
                                                  vbCrLf & "@PARTIACIKLAMA4,@PARTIACIKLAMA5,@PARTIOZKOD1,@PARTIOZKOD2,@PARTIOZKOD3,@PARTIOZKOD4,@PARTIOZKOD5,@PARTIBAKIYE,@PARTIBAKIYE2,@PARTIBAKIYE3,@PARTIBAKIYE4,@PARTIBAKIYE5," &
                                                  vbCrLf & "@PARTIRB1,@PARTIRB2,@PARTIRB3,@PARTIRB4,@PARTIRB5,@PARTIEBTEN,@PARTIEBTBOY,@PARTIEBTYUK,@PARTIEBTHCM,@PARTIEBTAGR,@PARTIDEPKOD,@PARTISATFLAG,@PARTICALFLAG,@PARTINOT1," &
                                                  vbCrLf & "@PARTINOT2,@PARTINOT3,@PARTINOT4,@PARTINOT5,@PARTINOT6,@PARTINOT7,@PARTINOT8,@PARTINOT9,@PARTINOT10,@PARTINOT11,@PARTINOT12,@PARTINOT13,@PARTINOT14,@PARTINOT15,@PARTINOT16," &
                                                  vbCrLf & "@PARTINOT17,@PARTINOT18,@PARTINOT19,@PARTINOT20,@PARTINOT21,@PARTINOT22,@PARTINOT23,@PARTINOT24,@PARTINOT25,@PARTINOT26,@PARTINOT27,@PARTINOT28,@PARTINOT29,@PARTINOT30)"

                            ' Clearing after CommandText is set is fine because the text holds no
                            ' parameters yet. The clear also drops @pPartiKod from the count
                            ' query. The new lot gets the current time as start date, the line's
                            ' stock code as PARTIKAYKOD and PARTICALFLAG 1; every other column is
                            ' an empty string or zero.
                            Command.Parameters.Clear()
                            Command.Parameters.AddWithValue("@PARTIKOD", subItem.STKHARPARTINO)
                            Command.Parameters.AddWithValue("@PARTIACIKLAMA", "")
                            Command.Parameters.AddWithValue("@PARTIBASTAR", Now)
                            Command.Parameters.AddWithValue("@PARTIBITTAR", 0)
                            Command.Parameters.AddWithValue("@PARTIKAYPROG", Enums.Moduller.Stok)
                            Command.Parameters.AddWithValue("@PARTIKAYKOD", subItem.STKHARSTKKOD)
                            Command.Parameters.AddWithValue("@PARTIACIKLAMA1", "")
                            Command.Parameters.AddWithValue("@PARTIACIKLAMA2", "")
                            Command.Parameters.AddWithValue("@PARTIACIKLAMA3", "")
                            Command.Parameters.AddWithValue("@PARTIACIKLAMA4", "")
                            Command.Parameters.AddWithValue("@PARTIACIKLAMA5", "")
                            Command.Parameters.AddWithValue("@PARTIOZKOD1", "")
                            Command.Parameters.AddWithValue("@PARTIOZKOD2", "")
                            Command.Parameters.AddWithValue("@PARTIOZKOD3", "")
                            Command.Parameters.AddWithValue("@PARTIOZKOD4", "")
                            Command.Parameters.AddWithValue("@PARTIOZKOD5", "")
                            Command.Parameters.AddWithValue("@PARTIBAKIYE", 0)
                            Command.Parameters.AddWithValue("@PARTIBAKIYE2", 0)
                            Command.Parameters.AddWithValue("@PARTIBAKIYE3", 0)
                            Command.Parameters.AddWithValue("@PARTIBAKIYE4", 0)
                            Command.Parameters.AddWithValue("@PARTIBAKIYE5", 0)
                            Command.Parameters.AddWithValue("@PARTIRB1", 0)
                            Command.Parameters.AddWithValue("@PARTIRB2", 0)
                            Command.Parameters.AddWithValue("@PARTIRB3", 0)
                            Command.Parameters.AddWithValue("@PARTIRB4", 0)
                            Command.Parameters.AddWithValue("@PARTIRB5", 0)
                            Command.Parameters.AddWithValue("@PARTIEBTEN", 0)
                            Command.Parameters.AddWithValue("@PARTIEBTBOY", 0)
                            Command.Parameters.AddWithValue("@PARTIEBTYUK", 0)
                            Command.Parameters.AddWithValue("@PARTIEBTHCM", 0)
                            Command.Parameters.AddWithValue("@PARTIEBTAGR", 0)
                            Command.Parameters.AddWithValue("@PARTIDEPKOD", "")
                            Command.Parameters.AddWithValue("@PARTISATFLAG", "")
                            Command.Parameters.AddWithValue("@PARTICALFLAG", 1)
                            Command.Parameters.AddWithValue("@PARTINOT1", "")
                            Command.Parameters.AddWithValue("@PARTINOT2", "")
                            Command.Parameters.AddWithValue("@PARTINOT3", "")
                            Command.Parameters.AddWithValue("@PARTINOT4", "")
                            Command.Parameters.AddWithValue("@PARTINOT5", "")
                            Command.Parameters.AddWithValue("@PARTINOT6", "")
                            Command.Parameters.AddWithValue("@PARTINOT7", "")
                            Command.Parameters.AddWithValue("@PARTINOT8", "")
                            Command.Parameters.AddWithValue("@PARTINOT9", "")
                            Command.Parameters.AddWithValue("@PARTINOT10", "")
                            Command.Parameters.AddWithValue("@PARTINOT11", "")
                            Command.Parameters.AddWithValue("@PARTINOT12", "")
                            Command.Parameters.AddWithValue("@PARTINOT13", "")
                            Command.Parameters.AddWithValue("@PARTINOT14", "")
                            Command.Parameters.AddWithValue("@PARTINOT15", "")
                            Command.Parameters.AddWithValue("@PARTINOT16", "")
                            Command.Parameters.AddWithValue("@PARTINOT17", "")
                            Command.Parameters.AddWithValue("@PARTINOT18", "")
                            Command.Parameters.AddWithValue("@PARTINOT19", "")
                            Command.Parameters.AddWithValue("@PARTINOT20", "")
                            Command.Parameters.AddWithValue("@PARTINOT21", "")
                            Command.Parameters.AddWithValue("@PARTINOT22", "")
                            Command.Parameters.AddWithValue("@PARTINOT23", "")
                            Command.Parameters.AddWithValue("@PARTINOT24", "")
                            Command.Parameters.AddWithValue("@PARTINOT25", "")
                            Command.Parameters.AddWithValue("@PARTINOT26", "")
                            Command.Parameters.AddWithValue("@PARTINOT27", "")
                            Command.Parameters.AddWithValue("@PARTINOT28", "")
                            Command.Parameters.AddWithValue("@PARTINOT29", "")
                            Command.Parameters.AddWithValue("@PARTINOT30", "")

                            Command.ExecuteNonQuery()


                        End If

                    End If


                    ' Fixed slip data is embedded as literals: date, RefNo, STKGENFTNO, in/out
                    ' flag, KAYONC, DepoFlag, special-slip flag, return flag, source and KarRefNo.
                    ' Line text goes through parameters. The calculator's ToplamIskonto fills both
                    ' STKHARDIGERIND and STKHARTOPLAMIND.
                    Command.Parameters.Clear()
                    Command.CommandText = "INSERT INTO " & sirketname & "..STKHAR(STKHARTAR,STKHARREFNO,STKHARTIPI,
STKHARGCFLAG,STKHARKAYONC,STKHARDEPO,STKHAROZELFIS,STKHARIADE,STKHARKAYNAK,STKHARCARKOD,STKHARREFNO2,
STKHARANADEPO,STKHARKARDEPO,STKHARSTKKOD,STKHARSTKCINS,STKHARSTKBRM,STKHARBARKOD,STKHAROZDESKOD,STKHARBENZERKOD,
STKHARMIKTAR,STKHARMIKTAR2,STKHARMIKTAR3,STKHARMIKTAR4,STKHARMIKTAR5,STKHARFIYAT,STKHARTUTAR,STKHARDOVKOD,STKHARDOVTUR,
STKHARDOVTUTAR,STKHAROZKOD,STKHARACIKLAMA,STKHARKDVYUZ,STKHARISKYUZ1,STKHARISKYUZ2,STKHARISKYUZ3,STKHARISKYUZ4,
STKHARISKYUZ5,STKHARISKYTUT1,STKHARISKYTUT2,STKHARISKYTUT3,STKHARISKYTUT4,STKHARISKYTUT5,STKHARISKGTUT1,STKHARISKGTUT2,
STKHARISKGTUT3,STKHARISKGTUT4,STKHARISKGTUT5,STKHARDIGERIND,STKHARTOPLAMIND,STKHARKDVMATRAH,STKHARKDVTUTAR,STKHARTOPLAMTUT,
STKHARVADETAR,STKHARACIKLAMA1,STKHARACIKLAMA2,STKHARACIKLAMA3,STKHARPARTINO,STKHARMASMER,STKHARSERINO1,STKHARSERINO2,
STKHARRB1,STKHARRB2,STKHARRB3,STKHARRB4,STKHARRB5,STKHARFIYTIP,STKHARSIRANO,STKHARTOPLAMMAS,STKHARNETTUTAR,STKHARNETFIYAT,
STKHARMALIYET,STKHAROTVMATRAH,STKHAROTVORAN,STKHAROTVFIYAT,STKHARTOPOTV,STKHAROTVTUTAR,STKHARDOVFIYAT,STKHAREBTEN,
STKHAREBTBOY,STKHAREBTYUK,STKHAREBTHCM,STKHAREBTAGR,STKHAREKCHAR1,STKHAREKCHAR2,STKHAREKINT1,STKHAREKINT2,STKHAREKDATE1,
STKHAREKDATE2,STKHAREKTUT1,STKHAREKTUT2,STKHAREKMIK1,STKHAREKMIK2,STKHAREKDOVTUT1,STKHAREKDOVTUT2,STKHAREKORAN1,
STKHAREKORAN2,STKHARDOVKUR,STKHARDISTIP,STKHARDISKOD) VALUES('" & Tarih & "',
'" & RefNo & "','" & MdlFisTipGenel.STKGENFTNO & "','" & TIPI & "',
'" & KAYONC & "','" & DepoFlag & "','" & OZELFIS & "',
'" & MdlFisTipGenel.STKGENFTIADE & "','" & item.STKFISKAYNAK & "',@STKHARCARKOD,'" & KarRefNo & "',
@STKHARANADEPO,@STKHARKARDEPO,@STKHARSTKKOD,
@STKHARSTKCINS,@STKHARSTKBRM,
@STKHARBARKOD,@STKHAROZDESKOD,
@STKHARBENZERKOD,'" & Con.DecimalToSting(subItem.STKHARMIKTAR) & "',
'" & Con.DecimalToSting(subItem.STKHARMIKTAR2) & "','" & Con.DecimalToSting(subItem.STKHARMIKTAR3) & "',
'" & Con.DecimalToSting(subItem.STKHARMIKTAR4) & "','" & Con.DecimalToSting(subItem.STKHARMIKTAR5) & "',
'" & Con.DecimalToSting(subItem.STKHARFIYAT) & "','" & Con.DecimalToSting(Hesapla.Tutar) & "',
@STKHARDOVKOD,@STKHARDOVTUR,'" & Con.DecimalToSting(subItem.STKHARDOVTUTAR) & "',
@STKHAROZKOD,@STKHARACIKLAMA,
'" & Con.DecimalToSting(subItem.STKHARKDVYUZ) & "','" & Con.DecimalToSting(subItem.STKHARISKYUZ1) & "',
'" & Con.DecimalToSting(subItem.STKHARISKYUZ2) & "',
'" & Con.DecimalToSting(subItem.STKHARISKYUZ3) & "','" & Con.DecimalToSting(subItem.STKHARISKYUZ4) & "',
'" & Con.DecimalToSting(subItem.STKHARISKYUZ5) & "','" & Con.DecimalToSting(subItem.STKHARISKYTUT1) & "',
'" & Con.DecimalToSting(subItem.STKHARISKYTUT2) & "','" & Con.DecimalToSting(subItem.STKHARISKYTUT3) & "',
'" & Con.DecimalToSting(subItem.STKHARISKYTUT4) & "','" & Con.DecimalToSting(subItem.STKHARISKYTUT5) & "',
'" & Con.DecimalToSting(subItem.STKHARISKGTUT1) & "','" & Con.DecimalToSting(subItem.STKHARISKGTUT2) & "',
'" & Con.DecimalToSting(subItem.STKHARISKGTUT3) & "','" & Con.DecimalToSting(subItem.STKHARISKGTUT4) & "',
'" & Con.DecimalToSting(subItem.STKHARISKGTUT5) & "','" & Con.DecimalToSting(Hesapla.ToplamIskonto) & "',
'" & Con.DecimalToSting(Hesapla.ToplamIskonto) & "',
'" & Con.DecimalToSting(Hesapla.KdvMatrahi) & "','" & Con.DecimalToSting(Hesapla.KdvTutari) & "',
'" & Con.DecimalToSting(Hesapla.ToplamTutar) & "','" & Con.DateToSting(subItem.STKHARVADETAR) & "',
@STKHARACIKLAMA1,@STKHARACIKLAMA2,@STKHARACIKLAMA3,
@STKHARPARTINO,@STKHARMASMER,@STKHARSERINO1,
@STKHARSERINO2,'" & subItem.STKHARRB1 & "','" & subItem.STKHARRB2 & "',
'" & subItem.STKHARRB3 & "','" & subItem.STKHARRB4 & "','" & subItem.STKHARRB5 & "',
@STKHARFIYTIP,'" & StkSatirNo & "','" & Con.DecimalToSting(subItem.STKHARTOPLAMMAS) & "',
'" & Con.DecimalToSting(Hesapla.NetTutar) & "','" & Con.DecimalToSting(Hesapla.NetFiyat) & "',
'" & Con.DecimalToSting(subItem.STKHARMALIYET) & "','" & Con.DecimalToSting(Hesapla.OtvMatrahi) & "',
'" & Con.DecimalToSting(subItem.STKHAROTVORAN) & "','" & Con.DecimalToSting(subItem.STKHAROTVFIYAT) & "',
'" & Con.DecimalToSting(subItem.STKHARTOPOTV) & "','" & Con.DecimalToSting(Hesapla.OtvTutari) & "',
'" & Con.DecimalToSting(subItem.STKHARDOVFIYAT) & "','" & Con.DecimalToSting(subItem.STKHAREBTEN) & "',
'" & Con.DecimalToSting(subItem.STKHAREBTBOY) & "','" & Con.DecimalToSting(subItem.STKHAREBTYUK) & "',
'" & Con.DecimalToSting(subItem.STKHAREBTHCM) & "','" & Con.DecimalToSting(subItem.STKHAREBTAGR) & "',
@STKHAREKCHAR1,@STKHAREKCHAR2,
'" & Con.DecimalToSting(subItem.STKHAREKINT1) & "','" & Con.DecimalToSting(subItem.STKHAREKINT2) & "',
'" & Con.DateToSting(subItem.STKHAREKDATE1) & "','" & Con.DateToSting(subItem.STKHAREKDATE2) & "',
'" & Con.DecimalToSting(subItem.STKHAREKTUT1) & "','" & Con.DecimalToSting(subItem.STKHAREKTUT2) & "',
'" & Con.DecimalToSting(subItem.STKHAREKMIK1) & "','" & Con.DecimalToSting(subItem.STKHAREKMIK2) & "',
'" & Con.DecimalToSting(subItem.STKHAREKDOVTUT1) & "','" & Con.DecimalToSting(subItem.STKHAREKDOVTUT2) & "',
'" & Con.DecimalToSting(subItem.STKHAREKORAN1) & "','" & Con.DecimalToSting(subItem.STKHAREKORAN2) & "',
'" & Con.DecimalToSting(subItem.STKHARDOVKUR) & "','" & subItem.STKHARDISTIP & "',@STKHARDISKOD)"
                    ' Binds the resolved fallback values (CARKOD, ANADEPO, KARDEPO, DOVKOD,
                    ' MASMER), not the raw line fields, with Nothing turned into empty strings.
                    Command.Parameters.AddWithValue("@STKHARCARKOD", If(CARKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARANADEPO", If(ANADEPO, ""))
                    Command.Parameters.AddWithValue("@STKHARKARDEPO", If(KARDEPO, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKKOD", If(subItem.STKHARSTKKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKCINS", If(subItem.STKHARSTKCINS, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKBRM", If(subItem.STKHARSTKBRM, ""))
                    Command.Parameters.AddWithValue("@STKHARBARKOD", If(subItem.STKHARBARKOD, ""))
                    Command.Parameters.AddWithValue("@STKHAROZDESKOD", If(subItem.STKHAROZDESKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARBENZERKOD", If(subItem.STKHARBENZERKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARDOVKOD", If(DOVKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARDOVTUR", If(subItem.STKHARDOVTUR, ""))
                    Command.Parameters.AddWithValue("@STKHAROZKOD", If(subItem.STKHAROZKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA", If(subItem.STKHARACIKLAMA, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA1", If(subItem.STKHARACIKLAMA1, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA2", If(subItem.STKHARACIKLAMA2, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA3", If(subItem.STKHARACIKLAMA3, ""))
                    Command.Parameters.AddWithValue("@STKHARPARTINO", If(subItem.STKHARPARTINO, ""))
                    Command.Parameters.AddWithValue("@STKHARMASMER", If(MASMER, ""))
                    Command.Parameters.AddWithValue("@STKHARSERINO1", If(subItem.STKHARSERINO1, ""))
                    Command.Parameters.AddWithValue("@STKHARSERINO2", If(subItem.STKHARSERINO2, ""))
                    Command.Parameters.AddWithValue("@STKHARFIYTIP", If(subItem.STKHARFIYTIP, ""))
                    Command.Parameters.AddWithValue("@STKHAREKCHAR1", If(subItem.STKHAREKCHAR1, ""))
                    Command.Parameters.AddWithValue("@STKHAREKCHAR2", If(subItem.STKHAREKCHAR2, ""))
                    Command.Parameters.AddWithValue("@STKHARDISKOD", If(subItem.STKHARDISKOD, ""))
                    Command.ExecuteNonQuery()

                    StkSatirNo += 1

                    StokKoduList.Add(subItem.STKHARSTKKOD)

                Next


                ' The header is inserted after all its lines, so the accumulated VAT, discount and
                ' excise totals are complete. STKFISTIPI takes MdlFisTip.STKFTNO, while the lines'
                ' STKHARTIPI takes STKGENFTNO. Header fields from item are bound without null
                ' guards, so any of them left as Nothing fails the insert.
                Command.CommandText = "INSERT INTO " & sirketname & "..STKFIS(STKFISTAR,STKFISREFNO,STKFISTIPI,STKFISGCFLAG,
STKFISKAYONC,STKFISDEPO,STKFISOZELFIS,STKFISIADE,STKFISKAYNAK,STKFISCARKOD,STKFISREFNO2,STKFISANADEPO,STKFISKARDEPO,
STKFISOZKOD1,STKFISOZKOD2,STKFISOZKOD3,STKFISACIKLAMA1,STKFISACIKLAMA2,STKFISACIKLAMA3,STKFISEVRAKNO1,STKFISEVRAKNO2,STKFISEVRAKNO3,STKFISDOVTAR,STKFISPARTIKOD,STKFISMASMER,STKFISTOPBTUT,STKFISTOPISK,STKFISTOPNTUT,STKFISTOPKDV,STKFISTOPKTUT,STKFISSEVNO,STKFISISYKOD,STKFISOTVFLAG,STKFISTOPOTV,STKFISTOPOTUT,STKFISDOVKOD,STKFISDOVTUR,STKFISDOVKUR,STKFISDOVTOP,STKFISTRNTAR,STKFISTRNREFNO,STKFISTRNTIPI,STKFISDISTIP,STKFISDISKOD,STKFISMUHREFNO) VALUES(@STKFISTAR,@STKFISREFNO,@STKFISTIPI,@STKFISGCFLAG,@STKFISKAYONC,@STKFISDEPO,@STKFISOZELFIS,@STKFISIADE,@STKFISKAYNAK,@STKFISCARKOD,@STKFISREFNO2,@STKFISANADEPO,@STKFISKARDEPO,@STKFISOZKOD1,@STKFISOZKOD2,@STKFISOZKOD3,@STKFISACIKLAMA1,@STKFISACIKLAMA2,@STKFISACIKLAMA3,@STKFISEVRAKNO1,@STKFISEVRAKNO2,@STKFISEVRAKNO3,@STKFISDOVTAR,@STKFISPARTIKOD,@STKFISMASMER,@STKFISTOPBTUT,@STKFISTOPISK,@STKFISTOPNTUT,@STKFISTOPKDV,@STKFISTOPKTUT,@STKFISSEVNO,@STKFISISYKOD,@STKFISOTVFLAG,@STKFISTOPOTV,@STKFISTOPOTUT,@STKFISDOVKOD,@STKFISDOVTUR,@STKFISDOVKUR,@STKFISDOVTOP,@STKFISTRNTAR,@STKFISTRNREFNO,@STKFISTRNTIPI,@STKFISDISTIP,@STKFISDISKOD,@STKFISMUHREFNO)"

                Command.Parameters.AddWithValue("@STKFISTAR", Tarih)
                Command.Parameters.AddWithValue("@STKFISREFNO", RefNo)
                Command.Parameters.AddWithValue("@STKFISTIPI", MdlFisTip.STKFTNO)
                Command.Parameters.AddWithValue("@STKFISGCFLAG", MdlFisTipGenel.STKGENFTTIP)
                Command.Parameters.AddWithValue("@STKFISKAYONC", KAYONC)
                Command.Parameters.AddWithValue("@STKFISDEPO", DepoFlag)
                Command.Parameters.AddWithValue("@STKFISOZELFIS", OZELFIS)
                Command.Parameters.AddWithValue("@STKFISIADE", MdlFisTipGenel.STKGENFTIADE)
                Command.Parameters.AddWithValue("@STKFISKAYNAK", item.STKFISKAYNAK)
                Command.Parameters.AddWithValue("@STKFISCARKOD", item.STKFISCARKOD)
                Command.Parameters.AddWithValue("@STKFISREFNO2", item.STKFISREFNO2)
                Command.Parameters.AddWithValue("@STKFISANADEPO", item.STKFISANADEPO)
                Command.Parameters.AddWithValue("@STKFISKARDEPO", item.STKFISKARDEPO)
                Command.Parameters.AddWithValue("@STKFISOZKOD1", item.STKFISOZKOD1)
                Command.Parameters.AddWithValue("@STKFISOZKOD2", item.STKFISOZKOD2)
                Command.Parameters.AddWithValue("@STKFISOZKOD3", item.STKFISOZKOD3)
                Command.Parameters.AddWithValue("@STKFISACIKLAMA1", item.STKFISACIKLAMA1)
                Command.Parameters.AddWithValue("@STKFISACIKLAMA2", item.STKFISACIKLAMA2)
                Command.Parameters.AddWithValue("@STKFISACIKLAMA3", item.STKFISACIKLAMA3)
                Command.Parameters.AddWithValue("@STKFISEVRAKNO1", EvrakNo)
                Command.Parameters.AddWithValue("@STKFISEVRAKNO2", item.STKFISEVRAKNO2)
                Command.Parameters.AddWithValue("@STKFISEVRAKNO3", item.STKFISEVRAKNO3)
                Command.Parameters.AddWithValue("@STKFISDOVTAR", Con.DateToSting(item.STKFISDOVTAR))
                Command.Parameters.AddWithValue("@STKFISPARTIKOD", item.STKFISPARTIKOD)
                Command.Parameters.AddWithValue("@STKFISMASMER", item.STKFISMASMER)
                Command.Parameters.AddWithValue("@STKFISTOPBTUT", Con.DecimalToSting(item.STKFISTOPBTUT))
                Command.Parameters.AddWithValue("@STKFISTOPISK", Con.DecimalToSting(ToplamIndirim))
                Command.Parameters.AddWithValue("@STKFISTOPNTUT", Con.DecimalToSting(item.STKFISTOPNTUT))
                Command.Parameters.AddWithValue("@STKFISTOPKDV", Con.DecimalToSting(KdvTutari))
                Command.Parameters.AddWithValue("@STKFISTOPKTUT", Con.DecimalToSting(item.STKFISTOPKTUT))
                Command.Parameters.AddWithValue("@STKFISSEVNO", item.STKFISSEVNO)
                Command.Parameters.AddWithValue("@STKFISISYKOD", item.STKFISISYKOD)
                Command.Parameters.AddWithValue("@STKFISOTVFLAG", item.STKFISOTVFLAG)
                Command.Parameters.AddWithValue("@STKFISTOPOTV", Con.DecimalToSting(item.STKFISTOPOTV))
                Command.Parameters.AddWithValue("@STKFISTOPOTUT", Con.DecimalToSting(OtvTutari))
                Command.Parameters.AddWithValue("@STKFISDOVKOD", item.STKFISDOVKOD)
                Command.Parameters.AddWithValue("@STKFISDOVTUR", item.STKFISDOVTUR)
                Command.Parameters.AddWithValue("@STKFISDOVKUR", Con.DecimalToSting(item.STKFISDOVKUR))
                Command.Parameters.AddWithValue("@STKFISDOVTOP", Con.DecimalToSting(item.STKFISDOVTOP))
                Command.Parameters.AddWithValue("@STKFISTRNTAR", Con.DateToSting(item.STKFISTRNTAR))
                Command.Parameters.AddWithValue("@STKFISTRNREFNO", item.STKFISTRNREFNO)
                Command.Parameters.AddWithValue("@STKFISTRNTIPI", item.STKFISTRNTIPI)
                Command.Parameters.AddWithValue("@STKFISDISTIP", item.STKFISDISTIP)
                Command.Parameters.AddWithValue("@STKFISDISKOD", item.STKFISDISKOD)
                Command.Parameters.AddWithValue("@STKFISMUHREFNO", item.STKFISMUHREFNO)

                Command.ExecuteNonQuery()

                ' DepoFlag is an Integer used as a Boolean, so any non-zero value copies the slip.
                ' StkFisCopy gets FisTipi, the caller's STKFISTIPI, as the mirrored slip's type,
                ' and a log entry is written for KarRefNo.
                If DepoFlag Then
                    Call StkFisCopy(RefNo, KarRefNo, FisTipi)

                    Call GenelManage.SetSirketLog(Enums.Moduller.Stok, KulKod, KarRefNo, "",
                                           Enums.Eta.SirlogKytTipi.Fis,
                                           Enums.Eta.SirlogKonu.Fis)
                End If

                ' Runs after the header and lines exist, so every stock code on the slip is
                ' processed with the new movements in place.
                For Each Stok As String In StokKoduList
                    Call MizManage.Stok(Stok)
                Next

                ' Runs only when the caller passed RefNo 0; that field is not changed above,
                ' unlike STKFISREFNO2. SetEtaRefNo receives the highest number this slip used:
                ' KarRefNo 501 for a transfer, or RefNo 500 otherwise.
                If item.STKFISREFNO = 0 Then GenelManage.SetEtaRefNo(Enums.Moduller.Stok, If(DepoFlag = 1, KarRefNo, RefNo))

                GenelManage.SetSirketLog(Enums.Moduller.Stok, KulKod, RefNo, "",
                                       Enums.Eta.SirlogKytTipi.Fis,
                                       Enums.Eta.SirlogKonu.Fis)

                ' Results are added in input order. EvrakNo is the generated number when the
                ' caller left it empty.
                Sonuc.Add(New IResultStk With {
                                    .RefNo = RefNo,
                                    .EvrakNo = EvrakNo,
                                    .KarRefNo = KarRefNo,
                                    .DepoFlag = DepoFlag})

            Next

            ' Releases the stock module lock after every slip has been saved.
            GenelManage.SetLockTable(Enums.Moduller.Stok)

            Return Sonuc

        Catch ex As Exception
            ' Releases the lock before rethrowing, so a failed slip does not leave the module
            ' locked.
            GenelManage.SetLockTable(Enums.Moduller.Stok)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Removes a stock slip and the slip linked to it. It reads STKFISREFNO2 from the header and
    ''' collects the slip's distinct stock codes, then deletes the header, lines and ACIKLAMALAR
    ''' rows for RefNo, and does the same for the linked number when it is non-zero. Finally it
    ''' calls Mizan.Stok for each collected code. A RefNo with no header still deletes any lines and
    ''' notes under that number.
    ''' </summary>
    Public Sub DeleteStokFis(RefNo As Integer, sirketname As String)
        Try
            Dim CheckRefNo As Integer = 0
            Command.CommandText = "SELECT top 1 * FROM " & sirketname & "..STKFIS WITH(NOLOCK) WHERE STKFISREFNO='" & RefNo & "'"
            Dim Reader As SqlDataReader = Command.ExecuteReader

            ' The linked number is read before the delete, because afterwards the header is gone.
            ' The reader is closed on both paths before the adapter reuses the Command.
            If Reader.Read Then
                CheckRefNo = Reader("STKFISREFNO2")
                Reader.Close()
            Else
                Reader.Close()
                CheckRefNo = 0
                Reader.Close()
            End If

            Dim dt As New DataTable
            ' GROUP BY returns each stock code once, for example three lines over two products
            ' give two rows. It must run before the delete, because afterwards no lines are left
            ' to read.
            Command.CommandText = "select STKHARSTKKOD FROM " & sirketname & "..STKHAR WITH(NOLOCK) WHERE STKHARREFNO='" & RefNo & "' GROUP BY STKHARSTKKOD "
            Dim da As New SqlDataAdapter(Command)
            da.Fill(dt)

            ' Header and lines are deleted in one batch sent by a single ExecuteNonQuery.
            Command.CommandText = "DELETE FROM " & sirketname & "..STKFIS WHERE STKFISREFNO='" & RefNo & "'
DELETE FROM " & sirketname & "..STKHAR WHERE STKHARREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()

            ' Notes are removed for ACIKMODUL 1 and this reference number, the same module value
            ' used for the linked slip below.
            Command.CommandText = "DELETE FROM " & sirketname & "..ACIKLAMALAR
WHERE ACIKMODUL='" & 1 & "' AND ACIKREFNO='" & RefNo & "'"
            Command.ExecuteNonQuery()

            ' Any non-zero linked number counts as True. Deleting slip 500 whose header points to
            ' 501 also removes 501's header, lines and notes. Stock codes are not collected for
            ' 501.
            If CheckRefNo Then
                Command.CommandText = "DELETE FROM " & sirketname & "..STKFIS WHERE STKFISREFNO='" & CheckRefNo & "'
                                            DELETE FROM " & sirketname & "..STKHAR WHERE STKHARREFNO='" & CheckRefNo & "'"
                Command.ExecuteNonQuery()

                Command.CommandText = "DELETE FROM " & sirketname & "..ACIKLAMALAR WHERE ACIKMODUL='" & 1 & "' AND ACIKREFNO='" & CheckRefNo & "'"
                Command.ExecuteNonQuery()
            End If

            Dim MizManage As New Mizan(Command)

            ' Runs after all deletes, so each affected stock code is processed without the removed
            ' movements. dt(index)(0) is the single STKHARSTKKOD column.
            For index = 0 To dt.Rows.Count - 1 Step 1
                MizManage.Stok(dt(index)(0).ToString)
            Next

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Duplicates a slip's header and lines under a new reference number and type in one SQL batch.
    ''' For rows with DEPO = 1 the copy flips the in/out flag (1 becomes 2, anything else becomes
    ''' 1), swaps ANADEPO and KARDEPO, and points REFNO2 back at the source. For example, slip 500
    ''' out of warehouse A into B yields 501 with the flag reversed, from B into A, and REFNO2 500.
    ''' Rows with another DEPO value keep their flag and depots and get REFNO2 0.
    ''' </summary>
    Public Sub StkFisCopy(EskiRefNo As Integer, YeniRefNo As Integer, YeniFisTip As Integer)
        Try
            ' The three numbers are set into T-SQL variables once and reused by both INSERT…SELECT
            ' statements. Lines are copied ordered by STKHARSIRANO, so the copy keeps the source's
            ' line order and line numbers.
            Command.CommandText = vbCrLf & "DECLARE @ESKIREF INT,@YENIREF INT,@YENITIP INT
 set @ESKIREF='" & EskiRefNo & "'
 set @YENIREF='" & YeniRefNo & "'
 set @YENITIP='" & YeniFisTip & "'

---- Stok Fişi Kopyalama --------
INSERT INTO " & Islemler.SirketName & "..STKFIS([STKFISTAR],[STKFISREFNO],[STKFISTIPI],[STKFISGCFLAG],
[STKFISKAYONC],[STKFISDEPO],[STKFISOZELFIS],[STKFISIADE],[STKFISKAYNAK],
[STKFISCARKOD],[STKFISREFNO2],[STKFISANADEPO],[STKFISKARDEPO],[STKFISOZKOD1],[STKFISOZKOD2],[STKFISOZKOD3],
[STKFISACIKLAMA1],[STKFISACIKLAMA2],[STKFISACIKLAMA3],[STKFISEVRAKNO1],[STKFISEVRAKNO2],[STKFISEVRAKNO3],
[STKFISDOVTAR],[STKFISPARTIKOD],[STKFISMASMER],[STKFISTOPBTUT],[STKFISTOPISK],[STKFISTOPNTUT],[STKFISTOPKDV],[STKFISTOPKTUT],
[STKFISSEVNO],[STKFISISYKOD],[STKFISOTVFLAG],[STKFISTOPOTV],[STKFISTOPOTUT],[STKFISDOVKOD],[STKFISDOVTUR],[STKFISDOVKUR],
[STKFISDOVTOP],[STKFISTRNTAR],[STKFISTRNREFNO],[STKFISTRNTIPI],[STKFISDISTIP],[STKFISDISKOD],[STKFISMUHREFNO])

select [STKFISTAR],@YENIREF,@YENITIP,CASE WHEN STKFISDEPO=1 THEN CASE WHEN STKFISGCFLAG=1 THEN 2 ELSE 1 END ELSE [STKFISGCFLAG] END,[STKFISKAYONC],[STKFISDEPO],[STKFISOZELFIS],
[STKFISIADE],[STKFISKAYNAK],[STKFISCARKOD],CASE WHEN STKFISDEPO=1 THEN [STKFISREFNO] ELSE 0 END,CASE WHEN STKFISDEPO=1 THEN STKFISKARDEPO ELSE [STKFISANADEPO] END,
CASE WHEN STKFISDEPO=1 THEN STKFISANADEPO ELSE [STKFISKARDEPO] END,[STKFISOZKOD1],[STKFISOZKOD2],[STKFISOZKOD3],
[STKFISACIKLAMA1],[STKFISACIKLAMA2],[STKFISACIKLAMA3],
[STKFISEVRAKNO1],[STKFISEVRAKNO2],[STKFISEVRAKNO3],[STKFISDOVTAR],[STKFISPARTIKOD],[STKFISMASMER],[STKFISTOPBTUT],[STKFISTOPISK],[STKFISTOPNTUT],
[STKFISTOPKDV],[STKFISTOPKTUT],[STKFISSEVNO],[STKFISISYKOD],[STKFISOTVFLAG],[STKFISTOPOTV],[STKFISTOPOTUT],[STKFISDOVKOD],[STKFISDOVTUR],[STKFISDOVKUR],
[STKFISDOVTOP],[STKFISTRNTAR],[STKFISTRNREFNO],[STKFISTRNTIPI],[STKFISDISTIP],[STKFISDISKOD],[STKFISMUHREFNO] from " & Islemler.SirketName & "..STKFIS WHERE @ESKIREF=STKFISREFNO



-------- Stok Hareketi Kopyalama ------------
INSERT INTO " & Islemler.SirketName & "..STKHAR([STKHARTAR],[STKHARREFNO],[STKHARTIPI],[STKHARGCFLAG],[STKHARKAYONC],[STKHARDEPO],[STKHAROZELFIS],
[STKHARIADE],[STKHARKAYNAK],[STKHARCARKOD],[STKHARREFNO2],[STKHARANADEPO],[STKHARKARDEPO],[STKHARSTKKOD],
[STKHARSTKCINS],[STKHARSTKBRM],[STKHARBARKOD],[STKHAROZDESKOD],[STKHARBENZERKOD],[STKHARMIKTAR],[STKHARMIKTAR2],[STKHARMIKTAR3],[STKHARMIKTAR4],[STKHARMIKTAR5],
[STKHARFIYAT],[STKHARTUTAR],[STKHARDOVKOD],[STKHARDOVTUR],[STKHARDOVTUTAR],[STKHAROZKOD],[STKHARACIKLAMA],[STKHARKDVYUZ],
[STKHARISKYUZ1],[STKHARISKYUZ2],[STKHARISKYUZ3],[STKHARISKYUZ4],[STKHARISKYUZ5],[STKHARISKYTUT1],[STKHARISKYTUT2],[STKHARISKYTUT3],[STKHARISKYTUT4],[STKHARISKYTUT5],
[STKHARISKGTUT1],[STKHARISKGTUT2],[STKHARISKGTUT3],[STKHARISKGTUT4],[STKHARISKGTUT5],[STKHARDIGERIND],[STKHARTOPLAMIND],[STKHARKDVMATRAH],[STKHARKDVTUTAR],[STKHARTOPLAMTUT],
[STKHARVADETAR],[STKHARACIKLAMA1],[STKHARACIKLAMA2],[STKHARACIKLAMA3],[STKHARPARTINO],[STKHARMASMER],[STKHARSERINO1],[STKHARSERINO2],
[STKHARRB1],[STKHARRB2],[STKHARRB3],[STKHARRB4],[STKHARRB5],[STKHARFIYTIP],[STKHARSIRANO],[STKHARTOPLAMMAS],[STKHARNETTUTAR],[STKHARNETFIYAT],
[STKHARMALIYET],[STKHAROTVMATRAH],[STKHAROTVORAN],[STKHAROTVFIYAT],[STKHARTOPOTV],[STKHAROTVTUTAR],[STKHARDOVFIYAT],[STKHAREBTEN],[STKHAREBTBOY],
[STKHAREBTYUK],[STKHAREBTHCM],[STKHAREBTAGR],[STKHAREKCHAR1],[STKHAREKCHAR2],[STKHAREKINT1],[STKHAREKINT2],[STKHAREKDATE1],[STKHAREKDATE2],
[STKHAREKTUT1],[STKHAREKTUT2],[STKHAREKMIK1],[STKHAREKMIK2],[STKHAREKDOVTUT1],[STKHAREKDOVTUT2],[STKHAREKORAN1],[STKHAREKORAN2],[STKHARDOVKUR],
[STKHARDISTIP],[STKHARDISKOD])

SELECT [STKHARTAR],@YENIREF,@YENITIP,CASE WHEN STKHARDEPO=1 THEN CASE WHEN [STKHARGCFLAG]=1 THEN 2 ELSE 1 END ELSE STKHARGCFLAG END,[STKHARKAYONC],[STKHARDEPO],[STKHAROZELFIS],
[STKHARIADE],[STKHARKAYNAK],[STKHARCARKOD],CASE WHEN STKHARDEPO=1 THEN [STKHARREFNO] ELSE 0 END,
CASE WHEN STKHARDEPO=1 THEN STKHARKARDEPO ELSE [STKHARANADEPO] END ,
CASE WHEN STKHARDEPO=1 THEN STKHARANADEPO ELSE [STKHARKARDEPO] END,[STKHARSTKKOD],
[STKHARSTKCINS],[STKHARSTKBRM],[STKHARBARKOD],[STKHAROZDESKOD],[STKHARBENZERKOD],[STKHARMIKTAR],[STKHARMIKTAR2],[STKHARMIKTAR3],[STKHARMIKTAR4],[STKHARMIKTAR5],
[STKHARFIYAT],[STKHARTUTAR],[STKHARDOVKOD],[STKHARDOVTUR],[STKHARDOVTUTAR],[STKHAROZKOD],[STKHARACIKLAMA],[STKHARKDVYUZ],
[STKHARISKYUZ1],[STKHARISKYUZ2],[STKHARISKYUZ3],[STKHARISKYUZ4],[STKHARISKYUZ5],[STKHARISKYTUT1],[STKHARISKYTUT2],[STKHARISKYTUT3],[STKHARISKYTUT4],[STKHARISKYTUT5],
[STKHARISKGTUT1],[STKHARISKGTUT2],[STKHARISKGTUT3],[STKHARISKGTUT4],[STKHARISKGTUT5],[STKHARDIGERIND],[STKHARTOPLAMIND],[STKHARKDVMATRAH],[STKHARKDVTUTAR],[STKHARTOPLAMTUT],
[STKHARVADETAR],[STKHARACIKLAMA1],[STKHARACIKLAMA2],[STKHARACIKLAMA3],[STKHARPARTINO],[STKHARMASMER],[STKHARSERINO1],[STKHARSERINO2],
[STKHARRB1],[STKHARRB2],[STKHARRB3],[STKHARRB4],[STKHARRB5],[STKHARFIYTIP],[STKHARSIRANO],[STKHARTOPLAMMAS],[STKHARNETTUTAR],[STKHARNETFIYAT],
[STKHARMALIYET],[STKHAROTVMATRAH],[STKHAROTVORAN],[STKHAROTVFIYAT],[STKHARTOPOTV],[STKHAROTVTUTAR],[STKHARDOVFIYAT],[STKHAREBTEN],[STKHAREBTBOY],
[STKHAREBTYUK],[STKHAREBTHCM],[STKHAREBTAGR],[STKHAREKCHAR1],[STKHAREKCHAR2],[STKHAREKINT1],[STKHAREKINT2],[STKHAREKDATE1],[STKHAREKDATE2],
[STKHAREKTUT1],[STKHAREKTUT2],[STKHAREKMIK1],[STKHAREKMIK2],[STKHAREKDOVTUT1],[STKHAREKDOVTUT2],[STKHAREKORAN1],[STKHAREKORAN2],[STKHARDOVKUR],
[STKHARDISTIP],[STKHARDISKOD] FROM " & Islemler.SirketName & "..STKHAR WHERE STKHARREFNO=@ESKIREF ORDER BY STKHARSIRANO"

            ' Both inserts run in one execution. If the source reference has no rows, nothing is
            ' inserted and no error is raised.
            Command.ExecuteNonQuery()

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors an invoice as a stock slip. The reference number is the invoice's FATFISSTKREFNO, or
    ''' a new one from the counter followed by SetEtaRefNo(StkRefNo + 1). The header is inserted,
    ''' then one STKHAR row per invoice line. The slip type is the invoice type's FATFTSTKFTNO, the
    ''' source column is the literal 3, REFNO2 is 0 and the counter warehouse is empty. This path
    ''' takes no module lock, deletes no earlier slip under the same number and makes no Mizan
    ''' calls.
    ''' </summary>
    Public Function FaturaToStok(Fatura As Models.ModelFaturaGrup.FATFIS) As IResultStk
        Try

            Dim GenelManage As New Genel(Command)

            Dim StkRefNo As Integer = Fatura.FATFISSTKREFNO
            ' For a new number, the counter value is 500 and SetEtaRefNo receives 501. A non-zero
            ' FATFISSTKREFNO is used as it stands, and the counter is left alone.
            If StkRefNo = 0 Then
                StkRefNo = GenelManage.GetEtaRefNo(Enums.Moduller.Stok)
                GenelManage.SetEtaRefNo(Enums.Moduller.Stok, StkRefNo + 1)
            End If

            Dim FatRefNo As String = Fatura.FATFISREFNO


            ' Loads the invoice slip-type definition for FATFISTIPI so that FATFTSTKFTNO can be
            ' used as the stock slip type on the header and every line.
            Dim ManageFisTip As New ManageFisTip(Command, Fatura.FATFISTIPI, Enums.Moduller.Fatura, MasterName)
            Dim FatGenel As Models.MdlFisTip.FaturaGenel = ManageFisTip.ParamFisTip.FaturaGenel
            Dim Fat As Models.MdlFisTip.Fatura = ManageFisTip.ParamFisTip.Fatura

            ' The inner Try only rethrows, so exceptions reach the caller with their original
            ' stack trace.
            Try
                Command.Parameters.Clear()
                ' Totals come straight from the invoice (gross, general discount, VAT base, VAT,
                ' goods total, excise, currency total) and are not recomputed. Text fields are
                ' null-guarded parameters. The warehouse flag and the special-slip flag are copied
                ' from the invoice header.
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKFIS(STKFISTAR,STKFISREFNO,STKFISTIPI,STKFISGCFLAG,STKFISKAYONC,STKFISDEPO,STKFISOZELFIS,STKFISIADE,STKFISKAYNAK,STKFISCARKOD,STKFISREFNO2,STKFISANADEPO,
STKFISKARDEPO,STKFISOZKOD1,STKFISOZKOD2,STKFISOZKOD3,STKFISACIKLAMA1,STKFISACIKLAMA2,STKFISACIKLAMA3,STKFISEVRAKNO1,STKFISEVRAKNO2,STKFISEVRAKNO3,STKFISDOVTAR,
STKFISPARTIKOD,STKFISMASMER,STKFISTOPBTUT,STKFISTOPISK,STKFISTOPNTUT,STKFISTOPKDV,STKFISTOPKTUT,STKFISSEVNO,STKFISISYKOD,STKFISOTVFLAG,STKFISTOPOTV,STKFISTOPOTUT,
STKFISDOVKOD,STKFISDOVTUR,STKFISDOVKUR,STKFISDOVTOP,STKFISTRNTAR,STKFISTRNREFNO,STKFISTRNTIPI,STKFISDISTIP,STKFISDISKOD,STKFISMUHREFNO) 
                                            Values (
'" & Con.DateToSting(Fatura.FATFISTAR) & "',
'" & StkRefNo & "',
" & Fat.FATFTSTKFTNO & ",
'" & Fatura.FATFISGCFLAG & "',
'" & Fatura.FATFISKAYONC & "',
'" & Fatura.FATFISDEPOFLAG & "',
'" & Fatura.FATFISOZELFIS & "',
'" & Fatura.FATFISIADEFLAG & "',
'" & 3 & "',
@STKFISCARKOD,
  " & 0 & " ,
@STKFISANADEPO,
'',
@STKFISOZKOD1,
@STKFISOZKOD2,
@STKFISOZKOD3,
@STKFISACIKLAMA1,
@STKFISACIKLAMA2,
@STKFISACIKLAMA3,
@STKFISEVRAKNO1,
@STKFISEVRAKNO2,
@STKFISEVRAKNO3,
'" & Con.DateToSting(Fatura.FATFISDOVTAR) & "',
@STKFISPARTIKOD,
@STKFISMASMER,
'" & Con.DecimalToSting(Fatura.FATFISBRUTTOPLAM) & "',
'" & Con.DecimalToSting(Fatura.FATFISGENINDTOP) & "',
'" & Con.DecimalToSting(Fatura.FATFISKDVMATRAHI) & "',
'" & Con.DecimalToSting(Fatura.FATFISKDVTUTARI) & "',
'" & Con.DecimalToSting(Fatura.FATFISMALTOP) & "',
'" & Fatura.FATFISSEVNO & "',
@STKFISISYKOD,
'" & Fatura.FATFISOTVFLAG & "',
'" & Con.DecimalToSting(Fatura.FATFISTOPOTV) & "',
'" & Con.DecimalToSting(Fatura.FATFISTOPOTUT) & "',
@STKFISDOVKOD,
@STKFISDOVTUR,
'" & Con.DecimalToSting(Fatura.FATFISDOVKUR) & "',
'" & Con.DecimalToSting(Fatura.FATFISGENDOVTOP) & "',
'" & Con.DateToSting(Fatura.FATFISTRNTAR) & "',
'" & Fatura.FATFISTRNREFNO & "',
'" & Fatura.FATFISTRNTIPI & "',
'" & Fatura.FATFISDISTIP & "',
@STKFISDISKOD,
'" & Fatura.FATFISMUHREFNO & "' )"
                Command.Parameters.AddWithValue("@STKFISCARKOD", If(Fatura.FATFISCARKOD, ""))
                Command.Parameters.AddWithValue("@STKFISANADEPO", If(Fatura.FATFISANADEPO, ""))
                Command.Parameters.AddWithValue("@STKFISOZKOD1", If(Fatura.FATFISOZKOD1, ""))
                Command.Parameters.AddWithValue("@STKFISOZKOD2", If(Fatura.FATFISOZKOD2, ""))
                Command.Parameters.AddWithValue("@STKFISOZKOD3", If(Fatura.FATFISOZKOD3, ""))
                Command.Parameters.AddWithValue("@STKFISACIKLAMA1", If(Fatura.FATFISACIKLAMA1, ""))
                Command.Parameters.AddWithValue("@STKFISACIKLAMA2", If(Fatura.FATFISACIKLAMA2, ""))
                Command.Parameters.AddWithValue("@STKFISACIKLAMA3", If(Fatura.FATFISACIKLAMA3, ""))
                Command.Parameters.AddWithValue("@STKFISEVRAKNO1", If(Fatura.FATFISEVRAKNO1, ""))
                Command.Parameters.AddWithValue("@STKFISEVRAKNO2", If(Fatura.FATFISEVRAKNO2, ""))
                Command.Parameters.AddWithValue("@STKFISEVRAKNO3", If(Fatura.FATFISEVRAKNO3, ""))
                Command.Parameters.AddWithValue("@STKFISPARTIKOD", If(Fatura.FATFISPARTIKOD, ""))
                Command.Parameters.AddWithValue("@STKFISMASMER", If(Fatura.FATFISMASMER, ""))
                Command.Parameters.AddWithValue("@STKFISISYKOD", If(Fatura.FATFISISYKOD, ""))
                Command.Parameters.AddWithValue("@STKFISDOVKOD", If(Fatura.FATFISDOVKOD, ""))
                Command.Parameters.AddWithValue("@STKFISDOVTUR", If(Fatura.FATFISDOVTUR, ""))
                Command.Parameters.AddWithValue("@STKFISDISKOD", If(Fatura.FATFISDISKOD, ""))
                Command.ExecuteNonQuery()

                ' Lines are inserted in FATHARSIRANO order and keep that number as STKHARSIRANO.
                ' STKHARDEPO and STKHAROZELFIS are fixed at 0 on the lines, whatever the header's
                ' flags are.
                For Each FatHar As Models.ModelFaturaGrup.FATHAR In Fatura.FATHAREKET.OrderBy(Function(x) x.FATHARSIRANO)
                    Command.Parameters.Clear()
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKHAR(STKHARTAR,STKHARREFNO,STKHARTIPI,STKHARGCFLAG,STKHARKAYONC,STKHARDEPO,STKHAROZELFIS,
STKHARIADE,STKHARKAYNAK,STKHARCARKOD,STKHARREFNO2,STKHARANADEPO,STKHARKARDEPO,
STKHARSTKKOD,STKHARSTKCINS,STKHARSTKBRM,STKHARBARKOD,STKHAROZDESKOD,STKHARBENZERKOD,
STKHARMIKTAR,STKHARMIKTAR2,STKHARMIKTAR3,STKHARMIKTAR4,STKHARMIKTAR5,STKHARFIYAT,STKHARTUTAR,
STKHARDOVKOD,STKHARDOVTUR,STKHARDOVTUTAR,STKHAROZKOD,STKHARACIKLAMA,STKHARKDVYUZ,
STKHARISKYUZ1,STKHARISKYUZ2,STKHARISKYUZ3,STKHARISKYUZ4,STKHARISKYUZ5,
STKHARISKYTUT1,STKHARISKYTUT2,STKHARISKYTUT3,STKHARISKYTUT4,STKHARISKYTUT5,
STKHARISKGTUT1,STKHARISKGTUT2,STKHARISKGTUT3,STKHARISKGTUT4,STKHARISKGTUT5,
STKHARDIGERIND,STKHARTOPLAMIND,STKHARKDVMATRAH,STKHARKDVTUTAR,STKHARTOPLAMTUT,STKHARVADETAR,
STKHARACIKLAMA1,STKHARACIKLAMA2,STKHARACIKLAMA3,STKHARPARTINO,STKHARMASMER,STKHARSERINO1,STKHARSERINO2,
STKHARRB1,STKHARRB2,STKHARRB3,STKHARRB4,STKHARRB5,STKHARFIYTIP,STKHARSIRANO,STKHARTOPLAMMAS,
STKHARNETTUTAR,STKHARNETFIYAT,STKHARMALIYET,STKHAROTVMATRAH,STKHAROTVORAN,STKHAROTVFIYAT,
STKHARTOPOTV,STKHAROTVTUTAR,STKHARDOVFIYAT,STKHAREBTEN,STKHAREBTBOY,STKHAREBTYUK,STKHAREBTHCM,
STKHAREBTAGR,STKHAREKCHAR1,STKHAREKCHAR2,STKHAREKINT1,STKHAREKINT2,STKHAREKDATE1,STKHAREKDATE2,
STKHAREKTUT1,STKHAREKTUT2,STKHAREKMIK1,STKHAREKMIK2,STKHAREKDOVTUT1,STKHAREKDOVTUT2,STKHAREKORAN1,STKHAREKORAN2,STKHARDOVKUR,STKHARDISTIP,STKHARDISKOD) 
                                                values (
'" & Con.DateToSting(FatHar.FATHARTAR) & "',
" & StkRefNo & ",
" & Fat.FATFTSTKFTNO & ",
'" & FatHar.FATHARGCFLAG & "',
'" & FatHar.FATHARKAYONC & "',
0 ,
0 ,
'" & FatHar.FATHARIADE & "',
'" & 3 & "',
@STKHARCARKOD,
0 ,
@STKHARANADEPO,
'',
@STKHARSTKKOD,
@STKHARSTKCINS,
@STKHARSTKBRM,
@STKHARBARKOD,
@STKHAROZDESKOD,
@STKHARBENZERKOD,
'" & Con.DecimalToSting(FatHar.FATHARMIKTAR) & "',
'" & Con.DecimalToSting(FatHar.FATHARMIKTAR2) & "',
'" & Con.DecimalToSting(FatHar.FATHARMIKTAR3) & "',
'" & Con.DecimalToSting(FatHar.FATHARMIKTAR4) & "',
'" & Con.DecimalToSting(FatHar.FATHARMIKTAR5) & "',
'" & Con.DecimalToSting(FatHar.FATHARFIYAT) & "',
'" & Con.DecimalToSting(FatHar.FATHARTUTAR) & "',
@STKHARDOVKOD,
@STKHARDOVTUR,
'" & Con.DecimalToSting(FatHar.FATHARDOVTUTAR) & "',
@STKHAROZKOD,
@STKHARACIKLAMA,
'" & Con.DecimalToSting(FatHar.FATHARKDVYUZ) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYUZ1) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYUZ2) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYUZ3) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYUZ4) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYUZ5) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYTUT1) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYTUT2) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYTUT3) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYTUT4) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKYTUT5) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKGTUT1) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKGTUT2) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKGTUT3) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKGTUT4) & "',
'" & Con.DecimalToSting(FatHar.FATHARISKGTUT5) & "',
'" & Con.DecimalToSting(FatHar.FATHARDIGERIND) & "',
'" & Con.DecimalToSting(FatHar.FATHARTOPLAMIND) & "',
'" & Con.DecimalToSting(FatHar.FATHARKDVMATRAH) & "',
'" & Con.DecimalToSting(FatHar.FATHARKDVTUTAR) & "',
'" & Con.DecimalToSting(FatHar.FATHARTOPLAMTUT) & "',
'" & Con.DateToSting(FatHar.FATHARVADETAR) & "',
@STKHARACIKLAMA1,
@STKHARACIKLAMA2,
@STKHARACIKLAMA3,
@STKHARPARTINO,
@STKHARMASMER,
@STKHARSERINO1,
@STKHARSERINO2,
'" & FatHar.FATHARRB1 & "',
'" & FatHar.FATHARRB2 & "',
'" & FatHar.FATHARRB3 & "',
'" & FatHar.FATHARRB4 & "',
'" & FatHar.FATHARRB5 & "',
@STKHARFIYTIP,
'" & FatHar.FATHARSIRANO & "',
'" & Con.DecimalToSting(FatHar.FATHARTOPLAMMAS) & "',
'" & Con.DecimalToSting(FatHar.FATHARNETTUTAR) & "',
'" & Con.DecimalToSting(FatHar.FATHARNETFIYAT) & "',
'" & Con.DecimalToSting(FatHar.FATHARMALIYET) & "',
'" & Con.DecimalToSting(FatHar.FATHAROTVMATRAH) & "',
'" & Con.DecimalToSting(FatHar.FATHAROTVORAN) & "',
'" & Con.DecimalToSting(FatHar.FATHAROTVFIYAT) & "',
'" & Con.DecimalToSting(FatHar.FATHARTOPOTV) & "',
'" & Con.DecimalToSting(FatHar.FATHAROTVTUTAR) & "',
'" & Con.DecimalToSting(FatHar.FATHARDOVFIYAT) & "',
'" & Con.DecimalToSting(FatHar.FATHAREBTEN) & "',
'" & Con.DecimalToSting(FatHar.FATHAREBTBOY) & "',
'" & Con.DecimalToSting(FatHar.FATHAREBTYUK) & "',
'" & Con.DecimalToSting(FatHar.FATHAREBTHCM) & "',
'" & Con.DecimalToSting(FatHar.FATHAREBTAGR) & "',
@STKHAREKCHAR1,
@STKHAREKCHAR2,
'" & FatHar.FATHAREKINT1 & "',
'" & FatHar.FATHAREKINT2 & "',
'" & Con.DateToSting(FatHar.FATHAREKDATE1) & "',
'" & Con.DateToSting(FatHar.FATHAREKDATE2) & "',
'" & Con.DecimalToSting(FatHar.FATHAREKTUT1) & "',
'" & Con.DecimalToSting(FatHar.FATHAREKTUT2) & "',
'" & Con.DecimalToSting(FatHar.FATHAREKMIK1) & "',
'" & Con.DecimalToSting(FatHar.FATHAREKMIK2) & "',
'" & Con.DecimalToSting(FatHar.FATHAREKDOVTUT1) & "',
'" & Con.DecimalToSting(FatHar.FATHAREKDOVTUT2) & "',
'" & Con.DecimalToSting(FatHar.FATHAREKORAN1) & "',
'" & Con.DecimalToSting(FatHar.FATHAREKORAN2) & "',
'" & Con.DecimalToSting(FatHar.FATHARDOVKUR) & "',
'" & FatHar.FATHARDISTIP & "',
@STKHARDISKOD)"
                    ' The line's FATHARDEPOKOD becomes the main warehouse, and the counter
                    ' warehouse is written as an empty literal.
                    Command.Parameters.AddWithValue("@STKHARCARKOD", If(FatHar.FATHARCARKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARANADEPO", If(FatHar.FATHARDEPOKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKKOD", If(FatHar.FATHARSTKKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKCINS", If(FatHar.FATHARSTKCINS, ""))
                    Command.Parameters.AddWithValue("@STKHARBARKOD", If(FatHar.FATHARBARKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKBRM", If(FatHar.FATHARSTKBRM, ""))
                    Command.Parameters.AddWithValue("@STKHAROZDESKOD", If(FatHar.FATHAROZDESKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARBENZERKOD", If(FatHar.FATHARBENZERKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARDOVKOD", If(FatHar.FATHARDOVKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARDOVTUR", If(FatHar.FATHARDOVTUR, ""))
                    Command.Parameters.AddWithValue("@STKHAROZKOD", If(FatHar.FATHAROZKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA", If(FatHar.FATHARACIKLAMA, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA1", If(FatHar.FATHARACIKLAMA1, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA2", If(FatHar.FATHARACIKLAMA2, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA3", If(FatHar.FATHARACIKLAMA3, ""))
                    Command.Parameters.AddWithValue("@STKHARPARTINO", If(FatHar.FATHARPARTINO, ""))
                    Command.Parameters.AddWithValue("@STKHARMASMER", If(FatHar.FATHARMASMER, ""))
                    Command.Parameters.AddWithValue("@STKHARSERINO1", If(FatHar.FATHARSERINO1, ""))
                    Command.Parameters.AddWithValue("@STKHARSERINO2", If(FatHar.FATHARSERINO2, ""))
                    Command.Parameters.AddWithValue("@STKHARFIYTIP", If(FatHar.FATHARFIYTIP, ""))
                    Command.Parameters.AddWithValue("@STKHAREKCHAR1", If(FatHar.FATHAREKCHAR1, ""))
                    Command.Parameters.AddWithValue("@STKHAREKCHAR2", If(FatHar.FATHAREKCHAR2, ""))
                    Command.Parameters.AddWithValue("@STKHARDISKOD", If(FatHar.FATHARDISKOD, ""))
                    Command.ExecuteNonQuery()
                Next

                ' EvrakNo is the invoice's first document number, and KarRefNo and DepoFlag keep
                ' their defaults of zero.
                Return New IResultStk With {.RefNo = StkRefNo, .EvrakNo = Fatura.FATFISEVRAKNO1}
            Catch ex As Exception
                Throw
            End Try
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Mirrors a waybill as a stock slip under a new reference number, always drawn from the
    ''' counter. Its structure matches FaturaToStok: the header comes from the waybill with the
    ''' source column fixed at 6 and STKFISMUHREFNO 0, then one STKHAR row per line in IRSHARSIRANO
    ''' order. Missing line dates, reference numbers and KAYONC values are filled from the header or
    ''' the slip type before each insert.
    ''' </summary>
    Public Function IrsaliyeToStok(Irsaliye As Models.ModelIrsaliyeGrup.IRSFIS) As IResultStk
        Try

            Dim GenelManage As New Genel(Command)

            ' StkRefNo is a String, so the counter value is converted to text. In StkRefNo + 1, VB
            ' converts the string back to a number: "500" + 1 gives 501, which is passed to
            ' SetEtaRefNo.
            Dim StkRefNo As String = GenelManage.GetEtaRefNo(Enums.Moduller.Stok)
            GenelManage.SetEtaRefNo(Enums.Moduller.Stok, StkRefNo + 1)
            Dim IrsRefNo As String = Irsaliye.IRSFISREFNO


            ' Loads the waybill slip-type definition. IRSFTSTKFTNO becomes the stock slip type,
            ' and IRSGENFTKAYONC supplies the default KAYONC for lines.
            Dim ManageFisTip As New ManageFisTip(Command, Irsaliye.IRSFISTIPI, Enums.Moduller.Irsaliye, MasterName)
            Dim IrsGenel As Models.MdlFisTip.IrsaliyeGenel = ManageFisTip.ParamFisTip.IrsaliyeGenel
            Dim Irs As Models.MdlFisTip.Irsaliye = ManageFisTip.ParamFisTip.Irsaliye

            Try
                Command.Parameters.Clear()
                ' Waybill totals are copied into the header as supplied. STKFISMUHREFNO is written
                ' as 0, unlike the invoice path, which copies FATFISMUHREFNO.
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKFIS(STKFISTAR,STKFISREFNO,STKFISTIPI,STKFISGCFLAG,STKFISKAYONC,STKFISDEPO,STKFISOZELFIS,
STKFISIADE,STKFISKAYNAK,STKFISCARKOD,STKFISREFNO2,STKFISANADEPO,STKFISKARDEPO,STKFISOZKOD1,STKFISOZKOD2,STKFISOZKOD3,
STKFISACIKLAMA1,STKFISACIKLAMA2,STKFISACIKLAMA3,STKFISEVRAKNO1,STKFISEVRAKNO2,STKFISEVRAKNO3,STKFISDOVTAR,STKFISPARTIKOD,
STKFISMASMER,STKFISTOPBTUT,STKFISTOPISK,STKFISTOPNTUT,STKFISTOPKDV,STKFISTOPKTUT,STKFISSEVNO,STKFISISYKOD,STKFISOTVFLAG,
STKFISTOPOTV,STKFISTOPOTUT,STKFISDOVKOD,STKFISDOVTUR,STKFISDOVKUR,STKFISDOVTOP,STKFISTRNTAR,STKFISTRNREFNO,STKFISTRNTIPI,STKFISDISTIP,STKFISDISKOD,STKFISMUHREFNO)
VALUES (
'" & Con.DateToSting(Irsaliye.IRSFISTAR) & "',
" & StkRefNo & ",
" & Irs.IRSFTSTKFTNO & ",
'" & Irsaliye.IRSFISGCFLAG & "',
'" & Irsaliye.IRSFISKAYONC & "',
'" & Irsaliye.IRSFISDEPOFLAG & "',
'" & Irsaliye.IRSFISOZELFIS & "',
'" & Irsaliye.IRSFISIADEFLAG & "',
'" & 6 & "',
@STKFISCARKOD,
0 ,
@STKFISANADEPO,
''  ,
@STKFISOZKOD1,
@STKFISOZKOD2,
@STKFISOZKOD3,
@STKFISACIKLAMA1,
@STKFISACIKLAMA2,
@STKFISACIKLAMA3,
@STKFISEVRAKNO1,
@STKFISEVRAKNO2,
@STKFISEVRAKNO3,
'" & Con.DateToSting(Irsaliye.IRSFISDOVTAR) & "',
@STKFISPARTIKOD,
@STKFISMASMER,
'" & Con.DecimalToSting(Irsaliye.IRSFISBRUTTOPLAM) & "', 
'" & Con.DecimalToSting(Irsaliye.IRSFISGENINDTOP) & "', 
'" & Con.DecimalToSting(Irsaliye.IRSFISKDVMATRAHI) & "', 
'" & Con.DecimalToSting(Irsaliye.IRSFISKDVTUTARI) & "', 
'" & Con.DecimalToSting(Irsaliye.IRSFISMALTOP) & "',
'" & Irsaliye.IRSFISSEVNO & "',
@STKFISISYKOD,
'" & Irsaliye.IRSFISOTVFLAG & "',
'" & Con.DecimalToSting(Irsaliye.IRSFISTOPOTV) & "',
'" & Con.DecimalToSting(Irsaliye.IRSFISTOPOTUT) & "',
@STKFISDOVKOD,
@STKFISDOVTUR,
'" & Con.DecimalToSting(Irsaliye.IRSFISDOVKUR) & "',
'" & Con.DecimalToSting(Irsaliye.IRSFISGENDOVTOP) & "',
'" & Con.DateToSting(Irsaliye.IRSFISTRNTAR) & "',
'" & Irsaliye.IRSFISTRNREFNO & "',
'" & Irsaliye.IRSFISTRNTIPI & "',
'" & Irsaliye.IRSFISDISTIP & "',
@STKFISDISKOD,
0 ) "
                Command.Parameters.AddWithValue("@STKFISCARKOD", If(Irsaliye.IRSFISCARKOD, ""))
                Command.Parameters.AddWithValue("@STKFISANADEPO", If(Irsaliye.IRSFISANADEPO, ""))
                Command.Parameters.AddWithValue("@STKFISOZKOD1", If(Irsaliye.IRSFISOZKOD1, ""))
                Command.Parameters.AddWithValue("@STKFISOZKOD2", If(Irsaliye.IRSFISOZKOD2, ""))
                Command.Parameters.AddWithValue("@STKFISOZKOD3", If(Irsaliye.IRSFISOZKOD3, ""))
                Command.Parameters.AddWithValue("@STKFISACIKLAMA1", If(Irsaliye.IRSFISACIKLAMA1, ""))
                Command.Parameters.AddWithValue("@STKFISACIKLAMA2", If(Irsaliye.IRSFISACIKLAMA2, ""))
                Command.Parameters.AddWithValue("@STKFISACIKLAMA3", If(Irsaliye.IRSFISACIKLAMA3, ""))
                Command.Parameters.AddWithValue("@STKFISEVRAKNO1", If(Irsaliye.IRSFISEVRAKNO1, ""))
                Command.Parameters.AddWithValue("@STKFISEVRAKNO2", If(Irsaliye.IRSFISEVRAKNO2, ""))
                Command.Parameters.AddWithValue("@STKFISEVRAKNO3", If(Irsaliye.IRSFISEVRAKNO3, ""))
                Command.Parameters.AddWithValue("@STKFISPARTIKOD", If(Irsaliye.IRSFISPARTIKOD, ""))
                Command.Parameters.AddWithValue("@STKFISMASMER", If(Irsaliye.IRSFISMASMER, ""))
                Command.Parameters.AddWithValue("@STKFISISYKOD", If(Irsaliye.IRSFISISYKOD, ""))
                Command.Parameters.AddWithValue("@STKFISDOVKOD", If(Irsaliye.IRSFISDOVKOD, ""))
                Command.Parameters.AddWithValue("@STKFISDOVTUR", If(Irsaliye.IRSFISDOVTUR, ""))
                Command.Parameters.AddWithValue("@STKFISDISKOD", If(Irsaliye.IRSFISDISKOD, ""))
                Command.ExecuteNonQuery()

                For Each IrsHar As Models.ModelIrsaliyeGrup.IRSHAR In Irsaliye.IRSHAREKET.OrderBy(Function(x) x.IRSHARSIRANO)

                    ' Year 1 is the default value of an unset Date. Lines carrying it, or year
                    ' 1900, take the waybill header date instead.
                    If IrsHar.IRSHARTAR.Year = 1900 Or IrsHar.IRSHARTAR.Year = 1 Then
                        IrsHar.IRSHARTAR = Irsaliye.IRSFISTAR
                    End If
                    ' These defaults are written back onto the caller's IRSHAR objects.
                    ' STKHARREFNO in the insert below comes from StkRefNo, not from IRSHARREFNO.
                    If IrsHar.IRSHARREFNO = 0 Then
                        IrsHar.IRSHARREFNO = Irsaliye.IRSFISREFNO
                    End If
                    If IrsHar.IRSHARKAYONC = 0 Then
                        IrsHar.IRSHARKAYONC = IrsGenel.IRSGENFTKAYONC
                    End If

                    Command.Parameters.Clear()
                    ' This column list is ordered differently from FaturaToStok and leaves out
                    ' STKHARDEPO, STKHAROZELFIS, STKHARREFNO2 and STKHARKARDEPO, so those columns
                    ' take the table's defaults. The VALUES order must follow this list, not the
                    ' invoice one.
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..STKHAR(STKHARTAR,STKHARREFNO,STKHARTIPI,STKHARGCFLAG,STKHARKAYONC,
STKHARKAYNAK,STKHARIADE,STKHARCARKOD,STKHARSIRANO,STKHARSTKKOD,STKHARSTKCINS,
STKHARSTKBRM,STKHARANADEPO,STKHARBARKOD,STKHAROZDESKOD,STKHARBENZERKOD,STKHARMIKTAR,STKHARMIKTAR2,STKHARMIKTAR3,STKHARMIKTAR4,STKHARMIKTAR5,
STKHARFIYTIP,STKHARFIYAT,STKHARTUTAR,STKHARDOVKOD,STKHARDOVTUR,STKHARDOVTUTAR,STKHAROZKOD,STKHARACIKLAMA,STKHARKDVYUZ,
STKHARISKYUZ1,STKHARISKYUZ2,STKHARISKYUZ3,STKHARISKYUZ4,STKHARISKYUZ5,STKHARISKYTUT1,STKHARISKYTUT2,STKHARISKYTUT3,STKHARISKYTUT4,STKHARISKYTUT5,
STKHARISKGTUT1,STKHARISKGTUT2,STKHARISKGTUT3,STKHARISKGTUT4,STKHARISKGTUT5,STKHARDIGERIND,STKHARTOPLAMIND,STKHARKDVMATRAH,STKHARKDVTUTAR,STKHARTOPLAMTUT,
STKHARVADETAR,STKHARACIKLAMA1,STKHARACIKLAMA2,STKHARACIKLAMA3,STKHARPARTINO,STKHARMASMER,STKHARSERINO1,STKHARSERINO2,STKHARRB1,STKHARRB2,STKHARRB3,STKHARRB4,
STKHARRB5,STKHARTOPLAMMAS,STKHARNETTUTAR,STKHARNETFIYAT,STKHARMALIYET,STKHAROTVMATRAH,STKHAROTVORAN,STKHAROTVFIYAT,STKHARTOPOTV,
STKHAROTVTUTAR,STKHARDOVFIYAT,STKHAREBTEN,STKHAREBTBOY,STKHAREBTYUK,STKHAREBTHCM,STKHAREBTAGR,STKHAREKCHAR1,STKHAREKCHAR2,
STKHAREKINT1,STKHAREKINT2,STKHAREKDATE1,STKHAREKDATE2,STKHAREKTUT1,STKHAREKTUT2,STKHAREKMIK1,STKHAREKMIK2,STKHAREKDOVTUT1,STKHAREKDOVTUT2,STKHAREKORAN1,STKHAREKORAN2,
STKHARDOVKUR,STKHARDISTIP,STKHARDISKOD) values (
'" & Con.DateToSting(IrsHar.IRSHARTAR) & "',
" & StkRefNo & ",
" & Irs.IRSFTSTKFTNO & ",
'" & IrsHar.IRSHARGCFLAG & "',
'" & IrsHar.IRSHARKAYONC & "',
'" & 6 & "',
'" & IrsHar.IRSHARIADE & "',
@STKHARCARKOD,
'" & IrsHar.IRSHARSIRANO & "',
@STKHARSTKKOD,
@STKHARSTKCINS,
@STKHARSTKBRM,
@STKHARANADEPO,
@STKHARBARKOD,
@STKHAROZDESKOD,
@STKHARBENZERKOD,
'" & Con.DecimalToSting(IrsHar.IRSHARMIKTAR) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARMIKTAR2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARMIKTAR3) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARMIKTAR4) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARMIKTAR5) & "',
@STKHARFIYTIP,
'" & Con.DecimalToSting(IrsHar.IRSHARFIYAT) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARTUTAR) & "',
@STKHARDOVKOD,
@STKHARDOVTUR,
'" & Con.DecimalToSting(IrsHar.IRSHARDOVTUTAR) & "',
@STKHAROZKOD,
@STKHARACIKLAMA,
'" & Con.DecimalToSting(IrsHar.IRSHARKDVYUZ) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYUZ1) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYUZ2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYUZ3) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYUZ4) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYUZ5) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYTUT1) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYTUT2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYTUT3) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYTUT4) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKYTUT5) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKGTUT1) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKGTUT2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKGTUT3) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKGTUT4) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARISKGTUT5) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARDIGERIND) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARTOPLAMIND) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARKDVMATRAH) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARKDVTUTAR) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARTOPLAMTUT) & "',
'" & Con.DateToSting(IrsHar.IRSHARVADETAR) & "',
@STKHARACIKLAMA1,
@STKHARACIKLAMA2,
@STKHARACIKLAMA3,
@STKHARPARTINO,
@STKHARMASMER,
@STKHARSERINO1,
@STKHARSERINO2,
'" & IrsHar.IRSHARRB1 & "',
'" & IrsHar.IRSHARRB2 & "',
'" & IrsHar.IRSHARRB3 & "',
'" & IrsHar.IRSHARRB4 & "',
'" & IrsHar.IRSHARRB5 & "',
'" & Con.DecimalToSting(IrsHar.IRSHARTOPLAMMAS) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARNETTUTAR) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARNETFIYAT) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARMALIYET) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAROTVMATRAH) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAROTVORAN) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAROTVFIYAT) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARTOPOTV) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAROTVTUTAR) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARDOVFIYAT) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREBTEN) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREBTBOY) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREBTYUK) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREBTHCM) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREBTAGR) & "',
@STKHAREKCHAR1,
@STKHAREKCHAR2,
'" & IrsHar.IRSHAREKINT1 & "',
'" & IrsHar.IRSHAREKINT2 & "',
'" & Con.DateToSting(IrsHar.IRSHAREKDATE1) & "',
'" & Con.DateToSting(IrsHar.IRSHAREKDATE2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREKTUT1) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREKTUT2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREKMIK1) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREKMIK2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREKDOVTUT1) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREKDOVTUT2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREKORAN1) & "',
'" & Con.DecimalToSting(IrsHar.IRSHAREKORAN2) & "',
'" & Con.DecimalToSting(IrsHar.IRSHARDOVKUR) & "',
'" & IrsHar.IRSHARDISTIP & "',
@STKHARDISKOD)"
                    ' IRSHARDEPOKOD is bound as the main warehouse. Every text value is
                    ' null-guarded.
                    Command.Parameters.AddWithValue("@STKHARCARKOD", If(IrsHar.IRSHARCARKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKKOD", If(IrsHar.IRSHARSTKKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKCINS", If(IrsHar.IRSHARSTKCINS, ""))
                    Command.Parameters.AddWithValue("@STKHARSTKBRM", If(IrsHar.IRSHARSTKBRM, ""))
                    Command.Parameters.AddWithValue("@STKHARANADEPO", If(IrsHar.IRSHARDEPOKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARBARKOD", If(IrsHar.IRSHARBARKOD, ""))
                    Command.Parameters.AddWithValue("@STKHAROZDESKOD", If(IrsHar.IRSHAROZDESKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARBENZERKOD", If(IrsHar.IRSHARBENZERKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARFIYTIP", If(IrsHar.IRSHARFIYTIP, ""))
                    Command.Parameters.AddWithValue("@STKHARDOVKOD", If(IrsHar.IRSHARDOVKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARDOVTUR", If(IrsHar.IRSHARDOVTUR, ""))
                    Command.Parameters.AddWithValue("@STKHAROZKOD", If(IrsHar.IRSHAROZKOD, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA", If(IrsHar.IRSHARACIKLAMA, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA1", If(IrsHar.IRSHARACIKLAMA1, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA2", If(IrsHar.IRSHARACIKLAMA2, ""))
                    Command.Parameters.AddWithValue("@STKHARACIKLAMA3", If(IrsHar.IRSHARACIKLAMA3, ""))
                    Command.Parameters.AddWithValue("@STKHARPARTINO", If(IrsHar.IRSHARPARTINO, ""))
                    Command.Parameters.AddWithValue("@STKHARMASMER", If(IrsHar.IRSHARMASMER, ""))
                    Command.Parameters.AddWithValue("@STKHARSERINO1", If(IrsHar.IRSHARSERINO1, ""))
                    Command.Parameters.AddWithValue("@STKHARSERINO2", If(IrsHar.IRSHARSERINO2, ""))
                    Command.Parameters.AddWithValue("@STKHAREKCHAR1", If(IrsHar.IRSHAREKCHAR1, ""))
                    Command.Parameters.AddWithValue("@STKHAREKCHAR2", If(IrsHar.IRSHAREKCHAR2, ""))
                    Command.Parameters.AddWithValue("@STKHARDISKOD", If(IrsHar.IRSHARDISKOD, ""))
                    Command.ExecuteNonQuery()
                Next

                ' StkRefNo is converted from String to the Integer RefNo property. EvrakNo is the
                ' waybill's first document number.
                Return New IResultStk With {.RefNo = StkRefNo, .EvrakNo = Irsaliye.IRSFISEVRAKNO1}
            Catch ex As Exception
                Throw
            End Try
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region '-------- Fiş İşlemleri İşaretleri ------

#Region "Mal Kabul Kartları"

    ''' <summary>
    ''' Carries the identity value the database generated for one saved goods-receipt header.
    ''' </summary>
    Public Class IResultMalKabul
        Public Property RefNo As Integer
    End Class

    ''' <summary>
    ''' Saves each goods-receipt slip. When MALFISID is positive, the old lines and header are
    ''' deleted first. A new header is then inserted and its identity read back, and each line is
    ''' inserted under that new id. An edited receipt therefore gets a new id, not the old one, and
    ''' the result list holds the new ids in input order.
    ''' </summary>
    Public Function CreateMalKabul(MalKabul As List(Of TMALFIS_KABUL)) As List(Of IResultMalKabul)
        Try
            Dim Result As New List(Of IResultMalKabul)

            For Each item As TMALFIS_KABUL In MalKabul
                Dim _MalFisId As Integer = 0

                If item.MALFISID > 0 Then

                    ' A private command keeps the shared Command's text and parameters untouched.
                    ' Copying Transaction is required, because SqlClient refuses to run a command
                    ' on a connection with a pending local transaction unless it is enlisted in
                    ' it. Using disposes the command afterwards.
                    Using Command_ As New SqlClient.SqlCommand
                        Command_.Connection = Command.Connection
                        Command_.Transaction = Command.Transaction
                        Command_.CommandTimeout = Command.CommandTimeout

                        ' One typed Int parameter serves both deletes. The lines go first, so no
                        ' TMALHAR_KABUL rows are left pointing at a removed header.
                        Command_.Parameters.Add("@FisId", SqlDbType.Int).Value = item.MALFISID
                        Command_.CommandText = "DELETE FROM " & Islemler.SirketName & "..TMALHAR_KABUL WHERE MALFISID = @FisId"
                        Command_.ExecuteNonQuery()

                        Command_.CommandText = "DELETE FROM " & Islemler.SirketName & "..TMALFIS_KABUL WHERE MALFISID = @FisId"

                        ' Exactly one header row must be deleted. A count of 0 means the given id
                        ' does not exist and throws, after that id's lines have already been
                        ' deleted in the same statement sequence.
                        If Command_.ExecuteNonQuery() <> 1 Then Throw New InvalidOperationException("Silinecek mal kabul fişi bulunamadı.")
                    End Using
                End If

                Using Command_ As New SqlClient.SqlCommand
                    Command_.Connection = Command.Connection
                    Command_.Transaction = Command.Transaction
                    Command_.CommandTimeout = Command.CommandTimeout

                    ' The batch inserts the header and then selects SCOPE_IDENTITY() cast to int,
                    ' which is the identity generated by this insert in this scope. That is why
                    ' ExecuteScalar below returns the new header id.
                    Command_.CommandText = "INSERT INTO " & Islemler.SirketName & "..TMALFIS_KABUL(
                        MALFISTAR, MALFISIRSTAR, MALFISIRSNO,
                        MALFISCARKOD, MALFISCARUNVAN,
                        MALFISTSLMEDEN, MALFISTSLMALAN,
                        MALFISACIKLAMA1, MALFISACIKLAMA2, MALFISACIKLAMA3,
                        MALFISOZKOD1, MALFISOZKOD2, MALFISOZKOD3,
                        MALFISILKTAR, MALFISSONTAR,
                        MALFISILKKULKOD, MALFISSONKULKOD)
                    VALUES(
                        @Tarih, @IrsTarih, @IrsNo,
                        @CarKod, @CarUnvan,
                        @TeslimEden, @TeslimAlan,
                        @Aciklama1, @Aciklama2, @Aciklama3,
                        @OzKod1, @OzKod2, @OzKod3,
                        @IlkTarih, @SonTarih,
                        @IlkKulKod, @SonKulKod);
                    SELECT CAST(SCOPE_IDENTITY() AS int);"

                    ' Dates and other non-string values are passed as they are, while string
                    ' fields are null-guarded. A Nothing string would otherwise count as an
                    ' unsupplied parameter.
                    Command_.Parameters.AddWithValue("@Tarih", item.MALFISTAR)
                    Command_.Parameters.AddWithValue("@IrsTarih", item.MALFISIRSTAR)
                    Command_.Parameters.AddWithValue("@IrsNo", If(item.MALFISIRSNO, ""))
                    Command_.Parameters.AddWithValue("@CarKod", If(item.MALFISCARKOD, ""))
                    Command_.Parameters.AddWithValue("@CarUnvan", If(item.MALFISCARUNVAN, ""))
                    Command_.Parameters.AddWithValue("@TeslimEden", If(item.MALFISTSLMEDEN, ""))
                    Command_.Parameters.AddWithValue("@TeslimAlan", If(item.MALFISTSLMALAN, ""))
                    Command_.Parameters.AddWithValue("@Aciklama1", If(item.MALFISACIKLAMA1, ""))
                    Command_.Parameters.AddWithValue("@Aciklama2", If(item.MALFISACIKLAMA2, ""))
                    Command_.Parameters.AddWithValue("@Aciklama3", If(item.MALFISACIKLAMA3, ""))
                    Command_.Parameters.AddWithValue("@OzKod1", If(item.MALFISOZKOD1, ""))
                    Command_.Parameters.AddWithValue("@OzKod2", If(item.MALFISOZKOD2, ""))
                    Command_.Parameters.AddWithValue("@OzKod3", If(item.MALFISOZKOD3, ""))
                    Command_.Parameters.AddWithValue("@IlkTarih", item.MALFISILKTAR)
                    Command_.Parameters.AddWithValue("@SonTarih", item.MALFISSONTAR)
                    Command_.Parameters.AddWithValue("@IlkKulKod", If(item.MALFISILKKULKOD, ""))
                    Command_.Parameters.AddWithValue("@SonKulKod", If(item.MALFISSONKULKOD, ""))

                    _MalFisId = Command_.ExecuteScalar()
                End Using

                ' A missing or non-positive id stops the save before any line is written under it.
                If _MalFisId <= 0 Then Throw New InvalidOperationException("Mal kabul fiş numarası alınamadı.")

                ' The new id is written onto each caller's line object before insert, so the lines
                ' point to the header just created. MALHAREKET must not be Nothing; an empty list
                ' gives a header with no lines.
                For Each Item_ As TMALHAR_KABUL In item.MALHAREKET
                    Item_.MALFISID = _MalFisId
                    Call CreateMalKabulHar(Item_)
                Next

                Result.Add(New IResultMalKabul With {.RefNo = _MalFisId})
            Next

            Return Result

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Inserts one goods-receipt line through a private command enlisted in the shared Command's
    ''' transaction. It relies on hareket.MALFISID already holding a valid header id; CreateMalKabul
    ''' sets it, and a direct caller must set it.
    ''' </summary>
    Public Sub CreateMalKabulHar(hareket As TMALHAR_KABUL)
        Try
            Using Command_ As New SqlClient.SqlCommand
                Command_.Connection = Command.Connection
                Command_.Transaction = Command.Transaction
                Command_.CommandTimeout = Command.CommandTimeout

                Command_.CommandText = "INSERT INTO " & Islemler.SirketName & "..TMALHAR_KABUL(
                    MALFISID, MALHARTAR, MALHARSERINO, MALHARTAKIPNO,
                    MALHARSTKKOD, MALHARSTKCINS, MALHARDEPOKOD,
                    MALHARMIKTAR, MALHARMIKTAR2, MALHARMIKTAR3,
                    MALHARMIKTAR4, MALHARMIKTAR5, MALHARKALMIKTAR,
                    MALHARPASLANMA, MALHARMARULLANMA, MALHARDALGALANMA,
                    MALHARKOROZYON, MALHARDEFORMASYON,
                    MALHARAMBALAJDURUMU, MALHARBOYAKAPLAMA)
                VALUES(
                    @FisId, @Tarih, @SeriNo, @TakipNo,
                    @StkKod, @StkCins, @DepoKod,
                    @Miktar, @Miktar2, @Miktar3,
                    @Miktar4, @Miktar5, @KalMiktar,
                    @Paslanma, @Marullanma, @Dalgalanma,
                    @Korozyon, @Deformasyon,
                    @AmbalajDurumu, @BoyaKaplama)"

                ' The header id is bound as a typed Int. Quantities are passed as they are, and
                ' inspection text fields such as rust or deformation are null-guarded.
                Command_.Parameters.Add("@FisId", SqlDbType.Int).Value = hareket.MALFISID
                Command_.Parameters.AddWithValue("@Tarih", hareket.MALHARTAR)
                Command_.Parameters.AddWithValue("@SeriNo", If(hareket.MALHARSERINO, ""))
                Command_.Parameters.AddWithValue("@TakipNo", If(hareket.MALHARTAKIPNO, ""))
                Command_.Parameters.AddWithValue("@StkKod", If(hareket.MALHARSTKKOD, ""))
                Command_.Parameters.AddWithValue("@StkCins", If(hareket.MALHARSTKCINS, ""))
                Command_.Parameters.AddWithValue("@DepoKod", If(hareket.MALHARDEPOKOD, ""))
                Command_.Parameters.AddWithValue("@Miktar", hareket.MALHARMIKTAR)
                Command_.Parameters.AddWithValue("@Miktar2", hareket.MALHARMIKTAR2)
                Command_.Parameters.AddWithValue("@Miktar3", hareket.MALHARMIKTAR3)
                Command_.Parameters.AddWithValue("@Miktar4", hareket.MALHARMIKTAR4)
                Command_.Parameters.AddWithValue("@Miktar5", hareket.MALHARMIKTAR5)
                Command_.Parameters.AddWithValue("@KalMiktar", hareket.MALHARKALMIKTAR)
                Command_.Parameters.AddWithValue("@Paslanma", If(hareket.MALHARPASLANMA, ""))
                Command_.Parameters.AddWithValue("@Marullanma", If(hareket.MALHARMARULLANMA, ""))
                Command_.Parameters.AddWithValue("@Dalgalanma", If(hareket.MALHARDALGALANMA, ""))
                Command_.Parameters.AddWithValue("@Korozyon", If(hareket.MALHARKOROZYON, ""))
                Command_.Parameters.AddWithValue("@Deformasyon", If(hareket.MALHARDEFORMASYON, ""))
                Command_.Parameters.AddWithValue("@AmbalajDurumu", If(hareket.MALHARAMBALAJDURUMU, ""))
                Command_.Parameters.AddWithValue("@BoyaKaplama", If(hareket.MALHARBOYAKAPLAMA, ""))

                Command_.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region '-------- Mal Kabul İşaretleri ------

#Region "PDM"

    ''' <summary>
    ''' Finds the PDF named after a stock code in the PDM vault, downloads the latest copy into the
    ''' local vault cache and copies it into a PDM subfolder of the purchasing path, prefixed "PDM
    ''' Teknik Resim - ". If DosyaYolu is given, a second copy goes there; otherwise the copy in the
    ''' PDM folder is opened with the default program. Each failure throws a Turkish message, which
    ''' is written to the console and rethrown.
    ''' </summary>
    Public Sub PDMKasadanPDFGetir(ByVal stokKodu As String, DosyaYolu As String)


        Try
            If String.IsNullOrWhiteSpace(stokKodu) Then
                Throw New Exception("Stok kodu boş olamaz.")
            End If

            ' PDM vault bağlantısı
            Dim vault As EdmVault5 = New EdmVault5()
            ' The first copy always goes into Islemler.Path.SatinalmaPath plus "PDM", whether or
            ' not DosyaYolu is set.
            Dim targetFolder As String = System.IO.Path.Combine(Islemler.Path.SatinalmaPath, "PDM")

            ' A blank or Nothing DosyaYolu picks the open-in-viewer path instead of a second copy.
            Dim islemYapilacak As Boolean = Not String.IsNullOrWhiteSpace(DosyaYolu)

            Dim KlasorYolu_Target As String = targetFolder
            Dim KlasorYolu_Kopya As String = DosyaYolu

            If String.IsNullOrWhiteSpace(KlasorYolu_Target) Then
                Throw New Exception("Hedef klasör boş olamaz.")
            End If

            ' Kasaya giriş
            If vault.IsLoggedIn = False Then
                ' Logs in only when the vault session is not already logged in, using the user
                ' name, password and vault name from the stock parameters.
                vault.Login(ElleVel.Obredex.Params.ParamList.Stok.PDMKullaniciAdi, ElleVel.Obredex.Params.ParamList.Stok.PDMKullaniciSifre, ElleVel.Obredex.Params.ParamList.Stok.PDMKasaAdi)

            End If

            ' Dosya adını hazırla (.pdf ekle)
            Dim fileName As String = stokKodu.Trim()
            ' The extension check is case-insensitive: "ABC-1" becomes "ABC-1.pdf", while
            ' "abc.PDF" is left as it is. Surrounding spaces are trimmed first.
            If Not fileName.ToLower().EndsWith(".pdf") Then
                fileName += ".pdf"
            End If

            ' Dosyayı ara
            Dim search As IEdmSearch5 = vault.CreateSearch()
            ' Only the first search hit is used. If several vault files share the name, the one
            ' the vault returns first is the one fetched.
            search.FileName = fileName
            Dim result As IEdmSearchResult5 = search.GetFirstResult()

            If result Is Nothing Then
                Throw New Exception("Dosya bulunamadı: " & fileName)
            End If

            ' Dosyanın olduğu klasöre bak
            Dim bulunanYol As String = result.Path
            If String.IsNullOrWhiteSpace(bulunanYol) Then
                Throw New Exception("Arama sonucu yol bilgisi boş.")
            End If

            ' The containing folder is resolved from the hit's full path, and its ID is what
            ' GetFileCopy and GetLocalPath below are tied to.
            Dim klasorYolu As String = System.IO.Path.GetDirectoryName(bulunanYol)
            Dim pdmFolder As IEdmFolder5 = vault.GetFolderFromPath(klasorYolu)
            If pdmFolder Is Nothing Then
                Throw New Exception("Kasa klasörü bulunamadı: " & klasorYolu)
            End If

            ' PDM File nesnesini al
            Dim pdmFile As IEdmFile5 = vault.GetFileFromPath(bulunanYol, Nothing)
            If pdmFile Is Nothing Then
                Throw New Exception("Dosya nesnesi alınamadı: " & bulunanYol)
            End If

            ' Dosyayı yerel cache'e indir (en son hali)
            Dim ver As Object = Nothing
            ' Asks the vault to place a copy in the local cache for this folder. The arguments
            ' follow the existing "0 = normal kopya" comment. The result is verified below through
            ' GetLocalPath and File.Exists, not through a return value.
            Dim folderID As Object = pdmFolder.ID
            pdmFile.GetFileCopy(0, ver, folderID, 0, "")   ' 0 = normal kopya

            ' Yerel path’i al
            Dim localPath As String = pdmFile.GetLocalPath(pdmFolder.ID)
            ' A blank path or a missing file after the download throws. Nothing is copied until
            ' the cached file really exists.
            If String.IsNullOrWhiteSpace(localPath) OrElse Not File.Exists(localPath) Then
                Throw New Exception("Dosyanın yerel kopyası bulunamadı: " & localPath)
            End If

            ' Kopyalanacak yeni isim
            Dim destFileName As String = "PDM Teknik Resim - " & System.IO.Path.GetFileName(localPath)

            ' 1) Her zaman hedef klasöre (targetFolder) kopyala
            Dim destPath As String = PdfKopyala(localPath, KlasorYolu_Target, destFileName)

            ' 2) Kopya yolu verildiyse oraya da kopyala, verilmediyse dosyayı doğrudan aç
            If islemYapilacak Then
                ' The second copy uses the same destination file name, so both folders end up with
                ' identically named files.
                PdfKopyala(localPath, KlasorYolu_Kopya, destFileName)
            Else
                ' UseShellExecute True hands the .pdf path to the shell, which opens it with the
                ' program registered for PDF files.
                Dim psi As New ProcessStartInfo() With {
                        .FileName = destPath,
                        .UseShellExecute = True
                    }
                System.Diagnostics.Process.Start(psi)
            End If

            ' Reached only after every copy or the open has succeeded.
            Console.WriteLine("PDF başarıyla işlendi: " & destPath)
        Catch ex As Exception
            ' The message and the full exception text go to the console, then the bare Throw
            ' rethrows the original exception with its stack trace.
            Console.WriteLine("Hata: " & ex.Message)
            Console.WriteLine(ex.ToString())
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Copies the cached PDF into targetFolder under destFileName and returns the full destination
    ''' path. A blank folder throws. A missing folder, nested ones included, is created. An existing
    ''' file at the destination is made writable and deleted first.
    ''' </summary>
    Private Function PdfKopyala(ByVal localPath As String, ByVal targetFolder As String, ByVal destFileName As String) As String
        If String.IsNullOrWhiteSpace(targetFolder) Then
            Throw New Exception("Hedef klasör boş olamaz.")
        End If

        If Not System.IO.Directory.Exists(targetFolder) Then
            System.IO.Directory.CreateDirectory(targetFolder)
        End If

        Dim destPath As String = System.IO.Path.Combine(targetFolder, destFileName)

        If System.IO.File.Exists(destPath) Then
            Dim attr As System.IO.FileAttributes = System.IO.File.GetAttributes(destPath)
            ' File.Delete fails on a read-only file, so the flag is cleared first while other
            ' attributes are kept: ReadOnly plus Archive becomes Archive.
            If (attr And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                System.IO.File.SetAttributes(destPath, attr And (Not System.IO.FileAttributes.ReadOnly))
            End If
            System.IO.File.Delete(destPath)
        End If

        ' Overwrite is True as well, so a file that appears between the delete and the copy is
        ' replaced, not raising an error.
        System.IO.File.Copy(localPath, destPath, True)

        Return destPath
    End Function

#End Region

End Class
End Namespace
