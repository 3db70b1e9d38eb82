Imports System.Data.SqlClient
Imports System.Linq
Imports ElleVel.Obredex.Data.Eta.Models.ModelBankaGrup
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Enums.Eta
Namespace Data.Eta.Manage
    ''' <summary>
    ''' Writes and removes bank account cards, bank definitions, bank vouchers with their lines, and
    ''' the bank vouchers raised from invoices, all through one SqlCommand supplied by the caller.
    ''' Every method overwrites that command's CommandText and parameter collection, so calls on one
    ''' instance must run one after another, and each reader is closed before the next statement
    ''' runs on the shared connection. Company tables are addressed as Islemler.SirketName..TABLE
    ''' and the bank definition table as MasterName..BANKTAN. After card or movement changes, the
    ''' affected account codes are passed to Mizan.Banka.
    ''' </summary>
    Public Class ManageBanka
        Inherits ModelBankaGrup

        ''' <summary>
        ''' The one command behind every statement in the class. NewMethod opens its connection and
        ''' nothing here closes it, so the caller owns the connection's lifetime and any transaction
        ''' attached to the command.
        ''' </summary>
        Dim Command As SqlCommand

        ''' <summary>
        ''' Database name placed before BANKTAN in InsertBanka and DeleteBanka. It is also passed on
        ''' to ManageFisTip and to the cari, kasa and ledger managers this class creates.
        ''' </summary>
        Dim MasterName As String
        ''' <summary>
        ''' User code written with every company log entry. It is also handed to the cari, kasa and
        ''' ledger managers created during voucher inserts and deletes.
        ''' </summary>
        Dim KulKod As String
        ''' <summary>
        ''' Shows the refusal message in DeleteBankaHesap and reports the error caught by
        ''' InsertBankaFis.
        ''' </summary>
        Dim Msg As New Messages
        ''' <summary>
        ''' Formats the decimal and date values that are spliced into SQL text as quoted literals.
        ''' Parameters carry only the string columns.
        ''' </summary>
        Dim con As New Obredex.Convert
        ''' <summary>
        ''' Assigned only by CreateBankaHesap. The voucher methods create their own local Mizan.
        ''' </summary>
        Dim Mizan As Mizan
        ''' <summary>
        ''' This overload leaves Islemler.SirketName as it already is, so company tables go to
        ''' whatever database name was set before.
        ''' </summary>
        Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String)
            NewMethod(_Command, _MasterName, _KulKod)

        End Sub

        ''' <summary>
        ''' Stores the command, master name and user code, then makes sure the connection is usable.
        ''' It is public, so it can re-point an existing instance at another command. Both
        ''' constructors funnel through it.
        ''' </summary>
        Public Sub NewMethod(_Command As SqlCommand, _MasterName As String, _KulKod As String)
            Command = _Command
            MasterName = _MasterName
            KulKod = _KulKod
            ' An empty connection string is rejected before any open is attempted, with an
            ' exception instead of a later SqlClient failure.
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            End If
            ' An already open connection is reused as it is. This lets a caller share one open
            ' connection, and any transaction on it, across several managers.
            If Command.Connection.State = ConnectionState.Open Then
            Else
                Command.Connection.Open()
            End If
        End Sub
        ''' <summary>
        ''' Besides the normal setup, this overload writes the company database name. Every
        ''' company-table statement in this class reads that name, so it changes the target for all
        ''' later calls.
        ''' </summary>
        Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String, _SirketName As String)

            NewMethod(_Command, _MasterName, _KulKod)

            Islemler.SirketName = _SirketName
        End Sub

        ''' <summary>
        ''' Upserts each given account card. For each card it deletes any row with the same code,
        ''' inserts the new row, logs the change and recomputes the card's balance, all under the
        ''' bank module table lock.
        ''' </summary>
        Public Sub CreateBankaHesap(BankaList As List(Of BANKHESAP))


            Dim G As New Genel(Command)
            ' The lock is taken before the Try. Both the success path and the Catch release it, so
            ' no exit leaves the module locked.
            G.GetLockTable(Moduller.Banka)
            Try
                ' The empty-list check throws inside the Try, so the lock is released before the
                ' exception reaches the caller.
                If BankaList.Count = 0 Then
                    Throw New Exception("Lütfen Kayıt Giriniz ...")
                End If
                Mizan = New Mizan(Command)

                For Each BH As BANKHESAP In BankaList
                    ' The lookup, the delete, the log and Mizan all use the trimmed code, while
                    ' InsertBankaHesap writes BH.BANHESKOD exactly as given.
                    Dim BanHesKod As String = BH.BANHESKOD.Trim
                    Dim HesapKartExist As Boolean = False

                    Command.CommandText = "select top 1 BANHESKOD " &
                        " from " & Islemler.SirketName & "..BANKHESAP WITH(NOLOCK) WHERE BANHESKOD=@BanHesKod"
                    Command.Parameters.Clear()
                    Command.Parameters.AddWithValue("@BanHesKod", BanHesKod)
                    ' The reader must be closed before another statement can run on this
                    ' connection. That is why Close appears in both branches, before the flag is
                    ' set.
                    Dim DreKart As SqlDataReader = Command.ExecuteReader
                    If DreKart.Read Then
                        DreKart.Close()
                        HesapKartExist = True
                    Else
                        DreKart.Close()
                        HesapKartExist = False
                    End If
                    Command.Parameters.Clear()

                    ' Passing False skips the movement check, so an existing card is always
                    ' replaced. Its BANKHESMIZDEGER rows are deleted with it, while its BANKAHAR
                    ' movements stay untouched.
                    If HesapKartExist Then
                        DeleteBankaHesap(BanHesKod, False)
                    End If
                    InsertBankaHesap(BH)
                    ' The log entry is made with reference 0 and the account code, as a card-type
                    ' record.
                    G.SetSirketLog(Moduller.Banka, KulKod, 0, BanHesKod, SirlogKytTipi.Kart, SirlogKonu.Kart)
                    ' The balance is recomputed after the insert, so Mizan.Banka sees the new card
                    ' row.
                    Mizan.Banka(BanHesKod)
                Next
                G.SetLockTable(Moduller.Banka)
            Catch ex As Exception
                ' Unlocks the module, then rethrows. Rows already written for earlier cards in the
                ' list are not undone here.
                G.SetLockTable(Moduller.Banka)
                Throw ex
            End Try




        End Sub
        ''' <summary>
        ''' Inserts one BANKHESAP row. Text columns go in as parameters, with Nothing turned into an
        ''' empty string. Numeric, date and flag columns are concatenated into the VALUES text as
        ''' quoted literals.
        ''' </summary>
        Public Sub InsertBankaHesap(BanHes As BANKHESAP)
            Try

                ' Clears whatever parameters the previous statement left on the shared command, so
                ' names like @BANHESKOD are not added twice.
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@BANHESKOD", If(BanHes.BANHESKOD, ""))
                Command.Parameters.AddWithValue("@BANHESADI", If(BanHes.BANHESADI, ""))
                Command.Parameters.AddWithValue("@BANHESADI2", If(BanHes.BANHESADI2, ""))
                Command.Parameters.AddWithValue("@BANHESADI3", If(BanHes.BANHESADI3, ""))
                Command.Parameters.AddWithValue("@BANHESTIPKOD", If(BanHes.BANHESTIPKOD, ""))
                Command.Parameters.AddWithValue("@BANHESBANKOD", If(BanHes.BANHESBANKOD, ""))
                Command.Parameters.AddWithValue("@BANHESSUBKOD", If(BanHes.BANHESSUBKOD, ""))
                Command.Parameters.AddWithValue("@BANHESOZKOD1", If(BanHes.BANHESOZKOD1, ""))
                Command.Parameters.AddWithValue("@BANHESOZKOD2", If(BanHes.BANHESOZKOD2, ""))
                Command.Parameters.AddWithValue("@BANHESOZKOD3", If(BanHes.BANHESOZKOD3, ""))
                Command.Parameters.AddWithValue("@BANHESOZKOD4", If(BanHes.BANHESOZKOD4, ""))
                Command.Parameters.AddWithValue("@BANHESOZKOD5", If(BanHes.BANHESOZKOD5, ""))
                Command.Parameters.AddWithValue("@BANHESDOVKOD", If(BanHes.BANHESDOVKOD, ""))
                Command.Parameters.AddWithValue("@BANHESDOVTUR", If(BanHes.BANHESDOVTUR, ""))
                Command.Parameters.AddWithValue("@BANHESACIK1", If(BanHes.BANHESACIK1, ""))
                Command.Parameters.AddWithValue("@BANHESACIK2", If(BanHes.BANHESACIK2, ""))
                Command.Parameters.AddWithValue("@BANHESACIK3", If(BanHes.BANHESACIK3, ""))
                Command.Parameters.AddWithValue("@BANHESACIK4", If(BanHes.BANHESACIK4, ""))
                Command.Parameters.AddWithValue("@BANHESACIK5", If(BanHes.BANHESACIK5, ""))
                Command.Parameters.AddWithValue("@BANHESHESAPNO", If(BanHes.BANHESHESAPNO, ""))
                Command.Parameters.AddWithValue("@BANHESTEMINATNOT", If(BanHes.BANHESTEMINATNOT, ""))
                Command.Parameters.AddWithValue("@BANHESMUHKODU", If(BanHes.BANHESMUHKODU, ""))
                Command.Parameters.AddWithValue("@BANHESTAKASKOD", If(BanHes.BANHESTAKASKOD, ""))
                Command.Parameters.AddWithValue("@BANHESCEKMUHKODU", If(BanHes.BANHESCEKMUHKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPTAKKIRKODU", If(BanHes.BANHESPTAKKIRKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTEKKENBLKGUNKODU", If(BanHes.BANHESPOSTEKKENBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTEKDIGBLKGUNKODU", If(BanHes.BANHESPOSTEKDIGBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTEKYDSBLKGUNKODU", If(BanHes.BANHESPOSTEKYDSBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTAKKENBLKGUNKODU", If(BanHes.BANHESPOSTAKKENBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTAKKENKIRKODU", If(BanHes.BANHESPOSTAKKENKIRKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTAKDIGBLKGUNKODU", If(BanHes.BANHESPOSTAKDIGBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTAKDIGKIRKODU", If(BanHes.BANHESPOSTAKDIGKIRKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTAKYDSBLKGUNKODU", If(BanHes.BANHESPOSTAKYDSBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSTAKYDSKIRKODU", If(BanHes.BANHESPOSTAKYDSKIRKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSATMKENBLKGUNKODU", If(BanHes.BANHESPOSATMKENBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSATMDIGBLKGUNKODU", If(BanHes.BANHESPOSATMDIGBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESPOSATMYDSBLKGUNKODU", If(BanHes.BANHESPOSATMYDSBLKGUNKODU, ""))
                Command.Parameters.AddWithValue("@BANHESHESAPIBANNO", If(BanHes.BANHESHESAPIBANNO, ""))
                ' The column list and the VALUES list are matched by position. A new column must
                ' be added to both at the same place, either as a parameter or as a quoted
                ' literal. Decimals go through con.DecimalToSting and dates through
                ' con.DateToSting.
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..BANKHESAP(BANHESKOD,BANHESADI,BANHESADI2,BANHESADI3,BANHESTIPKOD,BANHESBANKOD,
BANHESSUBKOD,BANHESOZKOD1,BANHESOZKOD2,BANHESOZKOD3,BANHESOZKOD4,BANHESOZKOD5,BANHESDOVKOD,BANHESDOVTUR,BANHESACIK1,BANHESACIK2,
BANHESACIK3,BANHESACIK4,BANHESACIK5,BANHESHESAPNO,BANHESCEKEVRAKNO,BANHESVADEGUN,BANHESKOMTUTAR,BANHESKOMORAN,BANHESFAIZORAN,
BANHESFAIZKOMTUTAR,BANHESFAIZKOMORAN,BANHESFAIZDVORAN,BANHESBSMVORAN,BANHESKAYKULORAN,BANHESMUTABAKATTAR,BANHESMUTABAKATTUT,
BANHESTEMINATTAR,BANHESTEMINATTUT,BANHESTEMINATNOT,BANHESMUHKODU,BANHESMINTUT,BANHESMAXTUT,BANHESGIRMINTUT,BANHESGIRMAXTUT,
BANHESCIKMINTUT,BANHESCIKMAXTUT,BANHESCALFLAG,BANHESTERSBAK,BANHESTARKONT,BANHESSONGIRTAR,BANHESSONCIKTAR,BANHESBORCTOP,BANHESALACAKTOP,
BANHESBAKIYE,BANHESTAKASKOD,BANHESSEVNO,BANHESCEKMUHKODU,BANHESOZELBORCTOP,BANHESOZELALACAKTOP,BANHESOZELBAKIYE,BANHESPKOMORAN,
BANHESPTAKKIRFLAG,BANHESPTAKKIRKODU,BANHESPTEKPUANORAN,BANHESPTAKPUANORAN,BANHESPOSTEKKENBLKGUN,BANHESPOSTEKKENBLKGUNKODU,BANHESPOSTEKKENKOMORAN,
BANHESPOSTEKKENPUANORAN,BANHESPOSTEKKENPUANBLKGUN,BANHESPOSTEKKENISLEMORAN,BANHESPOSTEKDIGBLKGUN,BANHESPOSTEKDIGBLKGUNKODU,BANHESPOSTEKDIGKOMORAN,
BANHESPOSTEKDIGPUANORAN,BANHESPOSTEKDIGPUANBLKGUN,BANHESPOSTEKDIGISLEMORAN,BANHESPOSTEKYDSBLKGUN,BANHESPOSTEKYDSBLKGUNKODU,BANHESPOSTEKYDSKOMORAN,
BANHESPOSTEKYDSPUANORAN,BANHESPOSTEKYDSPUANBLKGUN,BANHESPOSTEKYDSISLEMORAN,BANHESPOSTAKKENIBLKGUN,BANHESPOSTAKKENDBLKGUN,BANHESPOSTAKKENBLKGUNKODU,
BANHESPOSTAKKENKOMORAN,BANHESPOSTAKKENPUANORAN,BANHESPOSTAKKENPUANBLKGUN,BANHESPOSTAKKENISLEMORAN,BANHESPOSTAKKENKIRFLAG,BANHESPOSTAKKENKIRKODU,
BANHESPOSTAKDIGIBLKGUN,BANHESPOSTAKDIGDBLKGUN,BANHESPOSTAKDIGBLKGUNKODU,BANHESPOSTAKDIGKOMORAN,BANHESPOSTAKDIGPUANORAN,BANHESPOSTAKDIGPUANBLKGUN,
BANHESPOSTAKDIGISLEMORAN,BANHESPOSTAKDIGKIRFLAG,BANHESPOSTAKDIGKIRKODU,BANHESPOSTAKYDSIBLKGUN,BANHESPOSTAKYDSDBLKGUN,BANHESPOSTAKYDSBLKGUNKODU,
BANHESPOSTAKYDSKOMORAN,BANHESPOSTAKYDSPUANORAN,BANHESPOSTAKYDSPUANBLKGUN,BANHESPOSTAKYDSISLEMORAN,BANHESPOSTAKYDSKIRFLAG,BANHESPOSTAKYDSKIRKODU,
BANHESPOSATMKENBLKGUN,BANHESPOSATMKENBLKGUNKODU,BANHESPOSATMKENKOMORAN,BANHESPOSATMKENPUANORAN,BANHESPOSATMKENPUANBLKGUN,BANHESPOSATMKENSLEMORAN,
BANHESPOSATMDIGBLKGUN,BANHESPOSATMDIGBLKGUNKODU,BANHESPOSATMDIGKOMORAN,BANHESPOSATMDIGPUANORAN,BANHESPOSATMDIGPUANBLKGUN,BANHESPOSATMDIGSLEMORAN,
BANHESPOSATMYDSBLKGUN,BANHESPOSATMYDSBLKGUNKODU,BANHESPOSATMYDSKOMORAN,BANHESPOSATMYDSPUANORAN,BANHESPOSATMYDSPUANBLKGUN,BANHESPOSATMYDSSLEMORAN,
BANHESPOSTEKPUANBLKGUN,BANHESPOSTEKPUANKOMORAN,BANHESPOSKULUCRET,BANHESPOSVALGUNTIP,BANHESPOSYUVARLAMATIP,BANHESPOSKIRDIRMASEKLI,BANHESHESAPIBANNO)
VALUES(@BANHESKOD,@BANHESADI,@BANHESADI2,@BANHESADI3,@BANHESTIPKOD,
@BANHESBANKOD,@BANHESSUBKOD,@BANHESOZKOD1,@BANHESOZKOD2,
@BANHESOZKOD3,@BANHESOZKOD4,@BANHESOZKOD5,@BANHESDOVKOD,
@BANHESDOVTUR,@BANHESACIK1,@BANHESACIK2,@BANHESACIK3,@BANHESACIK4,
@BANHESACIK5,@BANHESHESAPNO,'" & BanHes.BANHESCEKEVRAKNO & "','" & BanHes.BANHESVADEGUN & "',
'" & con.DecimalToSting(BanHes.BANHESKOMTUTAR) & "','" & con.DecimalToSting(BanHes.BANHESKOMORAN) & "',
'" & con.DecimalToSting(BanHes.BANHESFAIZORAN) & "','" & con.DecimalToSting(BanHes.BANHESFAIZKOMTUTAR) & "',
'" & con.DecimalToSting(BanHes.BANHESFAIZKOMORAN) & "','" & con.DecimalToSting(BanHes.BANHESFAIZDVORAN) & "',
'" & con.DecimalToSting(BanHes.BANHESBSMVORAN) & "','" & con.DecimalToSting(BanHes.BANHESKAYKULORAN) & "',
'" & con.DateToSting(BanHes.BANHESMUTABAKATTAR) & "','" & con.DecimalToSting(BanHes.BANHESMUTABAKATTUT) & "',
'" & con.DateToSting(BanHes.BANHESTEMINATTAR) & "','" & con.DecimalToSting(BanHes.BANHESTEMINATTUT) & "',
@BANHESTEMINATNOT,@BANHESMUHKODU,'" & con.DecimalToSting(BanHes.BANHESMINTUT) & "',
'" & con.DecimalToSting(BanHes.BANHESMAXTUT) & "','" & con.DecimalToSting(BanHes.BANHESGIRMINTUT) & "',
'" & con.DecimalToSting(BanHes.BANHESGIRMAXTUT) & "','" & con.DecimalToSting(BanHes.BANHESCIKMINTUT) & "',
'" & con.DecimalToSting(BanHes.BANHESCIKMAXTUT) & "','" & BanHes.BANHESCALFLAG & "','" & BanHes.BANHESTERSBAK & "','" & BanHes.BANHESTARKONT & "','" & con.DateToSting(BanHes.BANHESSONGIRTAR) & "','" & con.DateToSting(BanHes.BANHESSONCIKTAR) & "','" &
con.DecimalToSting(BanHes.BANHESBORCTOP) & "','" & con.DecimalToSting(BanHes.BANHESALACAKTOP) & "','" & con.DecimalToSting(BanHes.BANHESBAKIYE) & "',@BANHESTAKASKOD,'" & BanHes.BANHESSEVNO & "',@BANHESCEKMUHKODU,'" &
con.DecimalToSting(BanHes.BANHESOZELBORCTOP) & "','" & con.DecimalToSting(BanHes.BANHESOZELALACAKTOP) & "','" & con.DecimalToSting(BanHes.BANHESOZELBAKIYE) & "','" & con.DecimalToSting(BanHes.BANHESPKOMORAN) & "','" &
BanHes.BANHESPTAKKIRFLAG & "',@BANHESPTAKKIRKODU,'" & con.DecimalToSting(BanHes.BANHESPTEKPUANORAN) & "','" &
con.DecimalToSting(BanHes.BANHESPTAKPUANORAN) & "','" & BanHes.BANHESPOSTEKKENBLKGUN & "',@BANHESPOSTEKKENBLKGUNKODU,'" &
con.DecimalToSting(BanHes.BANHESPOSTEKKENKOMORAN) & "','" & con.DecimalToSting(BanHes.BANHESPOSTEKKENPUANORAN) & "','" & BanHes.BANHESPOSTEKKENPUANBLKGUN & "','" & con.DecimalToSting(BanHes.BANHESPOSTEKKENISLEMORAN) & "','" & BanHes.BANHESPOSTEKDIGBLKGUN & "',@BANHESPOSTEKDIGBLKGUNKODU,'" & con.DecimalToSting(BanHes.BANHESPOSTEKDIGKOMORAN) & "','" & con.DecimalToSting(BanHes.BANHESPOSTEKDIGPUANORAN) & "','" &
BanHes.BANHESPOSTEKDIGPUANBLKGUN & "','" & con.DecimalToSting(BanHes.BANHESPOSTEKDIGISLEMORAN) & "','" & BanHes.BANHESPOSTEKYDSBLKGUN & "',@BANHESPOSTEKYDSBLKGUNKODU,'" &
con.DecimalToSting(BanHes.BANHESPOSTEKYDSKOMORAN) & "','" & con.DecimalToSting(BanHes.BANHESPOSTEKYDSPUANORAN) & "','" & BanHes.BANHESPOSTEKYDSPUANBLKGUN & "','" &
con.DecimalToSting(BanHes.BANHESPOSTEKYDSISLEMORAN) & "','" & BanHes.BANHESPOSTAKKENIBLKGUN & "','" & BanHes.BANHESPOSTAKKENDBLKGUN & "',@BANHESPOSTAKKENBLKGUNKODU,'" &
con.DecimalToSting(BanHes.BANHESPOSTAKKENKOMORAN) & "','" & con.DecimalToSting(BanHes.BANHESPOSTAKKENPUANORAN) & "','" & BanHes.BANHESPOSTAKKENPUANBLKGUN & "','" &
con.DecimalToSting(BanHes.BANHESPOSTAKKENISLEMORAN) & "','" & BanHes.BANHESPOSTAKKENKIRFLAG & "',@BANHESPOSTAKKENKIRKODU,'" & BanHes.BANHESPOSTAKDIGIBLKGUN & "','" &
BanHes.BANHESPOSTAKDIGDBLKGUN & "',@BANHESPOSTAKDIGBLKGUNKODU,'" & con.DecimalToSting(BanHes.BANHESPOSTAKDIGKOMORAN) & "','" &
con.DecimalToSting(BanHes.BANHESPOSTAKDIGPUANORAN) & "','" & BanHes.BANHESPOSTAKDIGPUANBLKGUN & "','" & con.DecimalToSting(BanHes.BANHESPOSTAKDIGISLEMORAN) & "','" &
BanHes.BANHESPOSTAKDIGKIRFLAG & "',@BANHESPOSTAKDIGKIRKODU,'" & BanHes.BANHESPOSTAKYDSIBLKGUN & "','" & BanHes.BANHESPOSTAKYDSDBLKGUN & "',@BANHESPOSTAKYDSBLKGUNKODU,'" & con.DecimalToSting(BanHes.BANHESPOSTAKYDSKOMORAN) & "','" & con.DecimalToSting(BanHes.BANHESPOSTAKYDSPUANORAN) & "','" &
BanHes.BANHESPOSTAKYDSPUANBLKGUN & "','" & con.DecimalToSting(BanHes.BANHESPOSTAKYDSISLEMORAN) & "','" & BanHes.BANHESPOSTAKYDSKIRFLAG & "',@BANHESPOSTAKYDSKIRKODU,'" & BanHes.BANHESPOSATMKENBLKGUN & "',@BANHESPOSATMKENBLKGUNKODU,'" & con.DecimalToSting(BanHes.BANHESPOSATMKENKOMORAN) & "','" &
con.DecimalToSting(BanHes.BANHESPOSATMKENPUANORAN) & "','" & BanHes.BANHESPOSATMKENPUANBLKGUN & "','" & con.DecimalToSting(BanHes.BANHESPOSATMKENSLEMORAN) & "','" &
BanHes.BANHESPOSATMDIGBLKGUN & "',@BANHESPOSATMDIGBLKGUNKODU,'" & con.DecimalToSting(BanHes.BANHESPOSATMDIGKOMORAN) & "','" &
con.DecimalToSting(BanHes.BANHESPOSATMDIGPUANORAN) & "','" & BanHes.BANHESPOSATMDIGPUANBLKGUN & "','" & con.DecimalToSting(BanHes.BANHESPOSATMDIGSLEMORAN) & "','" &
BanHes.BANHESPOSATMYDSBLKGUN & "',@BANHESPOSATMYDSBLKGUNKODU,'" & con.DecimalToSting(BanHes.BANHESPOSATMYDSKOMORAN) & "','" &
con.DecimalToSting(BanHes.BANHESPOSATMYDSPUANORAN) & "','" & BanHes.BANHESPOSATMYDSPUANBLKGUN & "','" & con.DecimalToSting(BanHes.BANHESPOSATMYDSSLEMORAN) & "','" &
BanHes.BANHESPOSTEKPUANBLKGUN & "','" & con.DecimalToSting(BanHes.BANHESPOSTEKPUANKOMORAN) & "','" &
con.DecimalToSting(BanHes.BANHESPOSKULUCRET) & "','" & BanHes.BANHESPOSVALGUNTIP & "','" & BanHes.BANHESPOSYUVARLAMATIP & "','" &
BanHes.BANHESPOSKIRDIRMASEKLI & "',@BANHESHESAPIBANNO)"
                ' There is no existence check here. CreateBankaHesap deletes any row with the same
                ' code before it calls this method.
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()

            Catch e As Exception
                ' The exception is rethrown unchanged. Parameters added before the failure stay on
                ' the command until the next Clear.
                Throw e
            End Try

        End Sub

        ''' <summary>
        ''' Removes an account card and its BANKHESMIZDEGER rows. When Kontrol is True, it first
        ''' refuses accounts that already have movements.
        ''' </summary>
        Public Sub DeleteBankaHesap(BanHesKod As String, Kontrol As Boolean)

            Try
                Command.Parameters.Clear()
                ' The single @BanHesKod parameter serves the count and both deletes, because the
                ' collection is cleared only on the refusal path and at the end.
                Command.Parameters.AddWithValue("@BanHesKod", If(BanHesKod, ""))

                If Kontrol Then
                    Command.CommandText = "select COUNT(*) " &
                    "FROM " & Islemler.SirketName & "..BANKAHAR WITH(NOLOCK) WHERE BANHARHESKOD=@BanHesKod"
                    ' ExecuteScalar returns an Object holding COUNT(*), which is converted
                    ' implicitly to Integer.
                    Dim kontrol2 As Integer = Command.ExecuteScalar

                    ' With, say, 3 movements the user gets a message and the method returns
                    ' normally. No exception is raised, so the caller cannot tell from the call
                    ' itself that nothing was deleted.
                    If kontrol2 <> 0 Then
                        Command.Parameters.Clear()
                        Msg.Mesaj("Hareket Görmüş Banka Hesabı Silinemez ...", True)
                        Exit Sub
                    End If
                End If


                ' The card row and its BANKHESMIZDEGER rows are deleted with the same code. A code
                ' with no rows simply deletes nothing.
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..BANKHESAP WHERE BANHESKOD=@BanHesKod"
                Command.ExecuteNonQuery()
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..BANKHESMIZDEGER WHERE BANHESKOD=@BanHesKod"
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()

            Catch e As Exception
                Throw e
            End Try
        End Sub

        ''' <summary>
        ''' Inserts each given movement as its own BANKAHAR row, in list order. An empty list runs
        ''' no statement. Both InsertBankaFis and its mirror pass use it.
        ''' </summary>
        Public Sub InsertBankaHareket(BankHar As List(Of BANKAHAR))
            Try
                For Each bHar As BANKAHAR In BankHar
                    ' Parameters are rebuilt for every line, so values from the previous line
                    ' never leak into the next insert.
                    Command.Parameters.Clear()
                    Command.Parameters.AddWithValue("@BANHARHESKOD", If(bHar.BANHARHESKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARHESADI", If(bHar.BANHARHESADI, ""))
                    Command.Parameters.AddWithValue("@BANHARHESKARSIKOD", If(bHar.BANHARHESKARSIKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARHESKARSIADI", If(bHar.BANHARHESKARSIADI, ""))
                    Command.Parameters.AddWithValue("@BANHARISTIPKOD", If(bHar.BANHARISTIPKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARKARKOD", If(bHar.BANHARKARKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARKARUNVAN", If(bHar.BANHARKARUNVAN, ""))
                    Command.Parameters.AddWithValue("@BANHARKARMUHKOD", If(bHar.BANHARKARMUHKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARMUHADI", If(bHar.BANHARMUHADI, ""))
                    Command.Parameters.AddWithValue("@BANHAREVRAKNO", If(bHar.BANHAREVRAKNO, ""))
                    Command.Parameters.AddWithValue("@BANHARACIKLAMA", If(bHar.BANHARACIKLAMA, ""))
                    Command.Parameters.AddWithValue("@BANHARDOVKOD", If(bHar.BANHARDOVKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARDOVTUR", If(bHar.BANHARDOVTUR, ""))
                    Command.Parameters.AddWithValue("@BANHAROZKOD", If(bHar.BANHAROZKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARACIKLAMA1", If(bHar.BANHARACIKLAMA1, ""))
                    Command.Parameters.AddWithValue("@BANHARACIKLAMA2", If(bHar.BANHARACIKLAMA2, ""))
                    Command.Parameters.AddWithValue("@BANHARACIKLAMA3", If(bHar.BANHARACIKLAMA3, ""))
                    Command.Parameters.AddWithValue("@BANHARMASMER", If(bHar.BANHARMASMER, ""))
                    Command.Parameters.AddWithValue("@BANHARMASMUHKOD", If(bHar.BANHARMASMUHKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARSTPMUHKOD", If(bHar.BANHARSTPMUHKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARFONMUHKOD", If(bHar.BANHARFONMUHKOD, ""))
                    Command.Parameters.AddWithValue("@BANHAREKCHAR1", If(bHar.BANHAREKCHAR1, ""))
                    Command.Parameters.AddWithValue("@BANHAREKCHAR2", If(bHar.BANHAREKCHAR2, ""))
                    Command.Parameters.AddWithValue("@BANHARDOVKOD2", If(bHar.BANHARDOVKOD2, ""))
                    Command.Parameters.AddWithValue("@BANHARDOVTUR2", If(bHar.BANHARDOVTUR2, ""))
                    Command.Parameters.AddWithValue("@BANHARKARBANKOD", If(bHar.BANHARKARBANKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARKARSUBKOD", If(bHar.BANHARKARSUBKOD, ""))
                    Command.Parameters.AddWithValue("@BANHARKARHESAPNO", If(bHar.BANHARKARHESAPNO, ""))
                    Command.Parameters.AddWithValue("@BANHARKARIBANNO", If(bHar.BANHARKARIBANNO, ""))
                    Command.Parameters.AddWithValue("@BANHARKARFIRADRES", If(bHar.BANHARKARFIRADRES, ""))
                    Command.Parameters.AddWithValue("@BANHARKARFIRTEL", If(bHar.BANHARKARFIRTEL, ""))
                    Command.Parameters.AddWithValue("@BANHARKARFIRVERADI", If(bHar.BANHARKARFIRVERADI, ""))
                    Command.Parameters.AddWithValue("@BANHARKARFIRVERNO", If(bHar.BANHARKARFIRVERNO, ""))
                    Command.Parameters.AddWithValue("@BANHARKARFIRTCNO", If(bHar.BANHARKARFIRTCNO, ""))
                    Command.Parameters.AddWithValue("@BANHARKARKARTNO", If(bHar.BANHARKARKARTNO, ""))
                    Command.Parameters.AddWithValue("@BANHARDISKOD", If(bHar.BANHARDISKOD, ""))
                    ' A movement is stored with one amount. BANHARTUTAR takes BANHARBORC when it
                    ' is above 0 and otherwise BANHARALACAK: borç 0 and alacak 150 store 150,
                    ' while borç 100 stores 100 whatever alacak holds. The foreign-currency amount
                    ' is chosen the same way. The transaction date is written as yyyyMMdd, not
                    ' through con.DateToSting.
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..BANKAHAR(BANHARTAR,BANHARREFNO,BANHARTIPI,BANHARKAYONC,
BANHAROZELFIS,BANHARKAYNAK,BANHARGCFLAG,BANHARKARREFNO,BANHARMUHREFNO,BANHARHESKOD,BANHARHESADI,BANHARHESKARSIKOD,
BANHARHESKARSIADI,BANHARSIRANO,BANHARISTIPNO,BANHARISTIPKOD,BANHARKARTIP,BANHARKARKOD,BANHARKARUNVAN,BANHARKARMUHKOD,
BANHARMUHADI,BANHAREVRAKNO,BANHARACIKLAMA,BANHARTUTAR,BANHARDOVKOD,BANHARDOVTUR,BANHARDOVTUTAR,BANHARVALORTAR,BANHARVADETAR,
BANHAROZKOD,BANHARACIKLAMA1,BANHARACIKLAMA2,BANHARACIKLAMA3,BANHARMASMER,BANHARMASYUZ,BANHARMASTUT,BANHARMASMUHKOD,BANHARSTPYUZ,
BANHARSTPTUT,BANHARSTPMUHKOD,BANHARFONYUZ,BANHARFONTUT,BANHARFONMUHKOD,BANHARTOPCARREFNO,BANHARTOPKASREFNO,BANHARODENDI,
BANHAREKCHAR1,BANHAREKCHAR2,BANHAREKINT1,BANHAREKINT2,BANHAREKDATE1,BANHAREKDATE2,BANHAREKTUT1,BANHAREKTUT2,BANHAREKMIK1,
BANHAREKMIK2,BANHAREKDOVTUT1,BANHAREKDOVTUT2,BANHAREKORAN1,BANHAREKORAN2,BANHARDOVKOD2,BANHARDOVTUR2,BANHARDOVTUTAR2,
BANHARDOVKUR,BANHARDOVKUR2,BANHARKARBANKOD,BANHARKARSUBKOD,BANHARKARHESAPNO,BANHARKARIBANNO,BANHARKARFIRADRES,BANHARKARFIRTEL,
BANHARKARFIRVERADI,BANHARKARFIRVERNO,BANHARKARFIRTCNO,BANHARKARKARTNO,BANHARNETTUTAR,BANHARODEREFNO,BANHARODESIRANO,BANHARDISTIP,
BANHARDISKOD) VALUES('" & bHar.BANHARTAR.ToString("yyyyMMdd") & "','" & bHar.BANHARREFNO & "','" & bHar.BANHARTIPI & "',
'" & bHar.BANHARKAYONC & "','" & bHar.BANHAROZELFIS & "','" & bHar.BANHARKAYNAK & "','" & bHar.BANHARGCFLAG & "',
'" & bHar.BANHARKARREFNO & "','" & bHar.BANHARMUHREFNO & "',@BANHARHESKOD,@BANHARHESADI,
@BANHARHESKARSIKOD,@BANHARHESKARSIADI,'" & bHar.BANHARSIRANO & "','" & bHar.BANHARISTIPNO & "',
@BANHARISTIPKOD,'" & bHar.BANHARKARTIP & "',@BANHARKARKOD,@BANHARKARUNVAN,
@BANHARKARMUHKOD,@BANHARMUHADI,@BANHAREVRAKNO,@BANHARACIKLAMA,
'" & con.DecimalToSting(If(bHar.BANHARBORC > 0, bHar.BANHARBORC, bHar.BANHARALACAK)) & "',@BANHARDOVKOD,@BANHARDOVTUR,
'" & con.DecimalToSting(If(bHar.BANHARDOVBORC > 0, bHar.BANHARDOVBORC, bHar.BANHARDOVALACAK)) & "','" & con.DateToSting(bHar.BANHARVALORTAR) & "',
'" & con.DateToSting(bHar.BANHARVADETAR) & "',@BANHAROZKOD,@BANHARACIKLAMA1,
@BANHARACIKLAMA2,@BANHARACIKLAMA3,@BANHARMASMER,
'" & con.DecimalToSting(bHar.BANHARMASYUZ) & "','" & con.DecimalToSting(bHar.BANHARMASTUT) & "',@BANHARMASMUHKOD,
'" & con.DecimalToSting(bHar.BANHARSTPYUZ) & "','" & con.DecimalToSting(bHar.BANHARSTPTUT) & "',@BANHARSTPMUHKOD,
'" & con.DecimalToSting(bHar.BANHARFONYUZ) & "','" & con.DecimalToSting(bHar.BANHARFONTUT) & "',@BANHARFONMUHKOD,
'" & bHar.BANHARTOPCARREFNO & "','" & bHar.BANHARTOPKASREFNO & "','" & bHar.BANHARODENDI & "',@BANHAREKCHAR1,
@BANHAREKCHAR2,'" & bHar.BANHAREKINT1 & "','" & bHar.BANHAREKINT2 & "','" & con.DateToSting(bHar.BANHAREKDATE1) & "',
'" & con.DateToSting(bHar.BANHAREKDATE2) & "','" & con.DecimalToSting(bHar.BANHAREKTUT1) & "',
'" & con.DecimalToSting(bHar.BANHAREKTUT2) & "','" & con.DecimalToSting(bHar.BANHAREKMIK1) & "',
'" & con.DecimalToSting(bHar.BANHAREKMIK2) & "','" & con.DecimalToSting(bHar.BANHAREKDOVTUT1) & "',
'" & con.DecimalToSting(bHar.BANHAREKDOVTUT2) & "','" & con.DecimalToSting(bHar.BANHAREKORAN1) & "',
'" & con.DecimalToSting(bHar.BANHAREKORAN2) & "',@BANHARDOVKOD2,@BANHARDOVTUR2,
'" & con.DecimalToSting(bHar.BANHARDOVTUTAR2) & "','" & con.DecimalToSting(bHar.BANHARDOVKUR) & "',
'" & con.DecimalToSting(bHar.BANHARDOVKUR2) & "',@BANHARKARBANKOD,@BANHARKARSUBKOD,
@BANHARKARHESAPNO,@BANHARKARIBANNO,@BANHARKARFIRADRES,@BANHARKARFIRTEL,
@BANHARKARFIRVERADI,@BANHARKARFIRVERNO,@BANHARKARFIRTCNO,@BANHARKARKARTNO,
'" & con.DecimalToSting(bHar.BANHARNETTUTAR) & "','" & bHar.BANHARODEREFNO & "','" & bHar.BANHARODESIRANO & "',
'" & bHar.BANHARDISTIP & "',@BANHARDISKOD)"
                    ' Each line is a separate statement, so a failure midway leaves the earlier
                    ' lines of the list already inserted.
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                Next
            Catch e As Exception
                Throw e
            End Try
        End Sub

        ''' <summary>
        ''' Replaces a bank definition in the master database's BANKTAN table. It deletes any row
        ''' with the same BANKNO, then inserts the given one.
        ''' </summary>
        Public Sub InsertBanka(Banka As BANKA)
            Try
                Dim Dr As SqlDataReader = Nothing

                Dim Kayit As Boolean = False
                ' The check reads MasterName..BANKTAN, not the company database.
                Command.CommandText = "select top 1 BANKNO FROM " & MasterName & "..BANKTAN 
WITH(NOLOCK) WHERE BANKNO=@BANKNO"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@BANKNO", If(Banka.BANKNO, ""))
                ' The reader is closed in both branches before DeleteBanka runs its own statement
                ' on the connection.
                Dr = Command.ExecuteReader
                If Dr.Read Then
                    Dr.Close()
                    Kayit = True
                Else
                    Dr.Close()
                    Kayit = False
                End If
                Command.Parameters.Clear()
                ' DeleteBanka clears the parameters it used, so the insert parameters are added
                ' afresh after it.
                If Kayit = True Then
                    DeleteBanka(Banka.BANKNO)
                End If
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@BANKNO", If(Banka.BANKNO, ""))
                Command.Parameters.AddWithValue("@BANKADI", If(Banka.BANKADI, ""))
                Command.Parameters.AddWithValue("@BANKACIKLAMA1", If(Banka.BANKACIKLAMA1, ""))
                Command.Parameters.AddWithValue("@BANKACIKLAMA2", If(Banka.BANKACIKLAMA2, ""))
                Command.Parameters.AddWithValue("@BANKACIKLAMA3", If(Banka.BANKACIKLAMA3, ""))
                Command.CommandText = "INSERT INTO " & MasterName & "..BANKTAN(BANKNO,BANKADI,BANKACIKLAMA1,BANKACIKLAMA2,BANKACIKLAMA3)
    VALUES(@BANKNO,@BANKADI,@BANKACIKLAMA1,@BANKACIKLAMA2,@BANKACIKLAMA3)"
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
            Catch ex As Exception
                Throw ex
            End Try

        End Sub
        ''' <summary>
        ''' Deletes a bank definition by number from the master database. No check is made for
        ''' account cards that refer to it.
        ''' </summary>
        Public Sub DeleteBanka(BanKod As String)

            Try
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@BanKod", If(BanKod, ""))
                Command.CommandText = "DELETE FROM " & MasterName & "..BANKTAN WHERE BANKNO=@BanKod"
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
            Catch e As Exception
                Throw e
            End Try
        End Sub

        ''' <summary>
        ''' The text values of a bank voucher header, for both the header and its transfer mirror.
        ''' </summary>
        Private Sub SetBanFisParameters(BFis As BANKAFIS, BanFisEvrakNo As String)
            ' Clears first, so callers must add any extra parameters after this call and not
            ' before it.
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@BANFISHESKOD", If(BFis.BANFISHESKOD, ""))
            Command.Parameters.AddWithValue("@BANFISHESADI", If(BFis.BANFISHESADI, ""))
            Command.Parameters.AddWithValue("@BANFISHESKARSIKOD", If(BFis.BANFISHESKARSIKOD, ""))
            Command.Parameters.AddWithValue("@BANFISHESKARSIADI", If(BFis.BANFISHESKARSIADI, ""))
            Command.Parameters.AddWithValue("@BANFISOZKOD1", If(BFis.BANFISOZKOD1, ""))
            Command.Parameters.AddWithValue("@BANFISOZKOD2", If(BFis.BANFISOZKOD2, ""))
            Command.Parameters.AddWithValue("@BANFISOZKOD3", If(BFis.BANFISOZKOD3, ""))
            Command.Parameters.AddWithValue("@BANFISACIKLAMA1", If(BFis.BANFISACIKLAMA1, ""))
            Command.Parameters.AddWithValue("@BANFISACIKLAMA2", If(BFis.BANFISACIKLAMA2, ""))
            Command.Parameters.AddWithValue("@BANFISACIKLAMA3", If(BFis.BANFISACIKLAMA3, ""))
            ' The header document number comes from the resolved number that InsertBankaFis passes
            ' in, which may have just been generated, not from BFis.BANFISEVRAKNO1.
            Command.Parameters.AddWithValue("@BANFISEVRAKNO1", If(BanFisEvrakNo, ""))
            Command.Parameters.AddWithValue("@BANFISEVRAKNO2", If(BFis.BANFISEVRAKNO2, ""))
            Command.Parameters.AddWithValue("@BANFISEVRAKNO3", If(BFis.BANFISEVRAKNO3, ""))
            Command.Parameters.AddWithValue("@BANFISHAZKOD", If(BFis.BANFISHAZKOD, ""))
            Command.Parameters.AddWithValue("@BANFISHAZNOT", If(BFis.BANFISHAZNOT, ""))
            Command.Parameters.AddWithValue("@BANFISKONTKOD", If(BFis.BANFISKONTKOD, ""))
            Command.Parameters.AddWithValue("@BANFISKONTNOT", If(BFis.BANFISKONTNOT, ""))
            Command.Parameters.AddWithValue("@BANFISONAYKOD", If(BFis.BANFISONAYKOD, ""))
            Command.Parameters.AddWithValue("@BANFISONAYNOT", If(BFis.BANFISONAYNOT, ""))
            Command.Parameters.AddWithValue("@BANFISMASMER", If(BFis.BANFISMASMER, ""))
            Command.Parameters.AddWithValue("@BANFISISYKOD", If(BFis.BANFISISYKOD, ""))
            Command.Parameters.AddWithValue("@BANFISDOVKOD", If(BFis.BANFISDOVKOD, ""))
            Command.Parameters.AddWithValue("@BANFISDOVTUR", If(BFis.BANFISDOVTUR, ""))
        End Sub
        ''' <summary>
        ''' Saves bank vouchers under the bank module lock. For each voucher it assigns or reuses a
        ''' reference number, writes the lines and header, writes a mirrored voucher for transfer
        ''' types, hands the voucher on to cari, kasa and ledger, and stores the returned numbers.
        ''' Balances of every touched account are recomputed after the last voucher, and one IResult
        ''' per voucher is returned in input order.
        ''' </summary>
        Public Function InsertBankaFis(Optional BankaFis As List(Of BANKAFIS) = Nothing) As List(Of IResult)
            Dim IResultList As New List(Of IResult)
            ' This is the shared form of the lock call, taking the command. The instance G below
            ' uses the instance forms for reference numbers and logging.
            Genel.GetLockTable(Moduller.Banka, Command)
            Try


                Dim G As New Genel(Command)
                Dim M As New Mizan(Command)
                ' DtHesap gathers the account codes of every voucher in the call, so balances are
                ' recomputed once at the end and not per voucher.
                Dim DtHesap As New DataTable
                Dim DaHesap As New SqlDataAdapter
                Dim Conv As New Obredex.Convert

                ' If BankaFis is Nothing, For Each throws. The Catch then releases the lock and
                ' reports the error, and the function returns Nothing.
                For Each BFis As BANKAFIS In BankaFis

                    ' The voucher type settings are loaded for each voucher from its own
                    ' BANFISTIPI. Different vouchers in one call may therefore follow different
                    ' rules.
                    Dim MFisTip As New ManageFisTip(Command, BFis.BANFISTIPI, Moduller.Banka, MasterName)
                    Dim FisTip As MdlFisTip.Banka = MFisTip.ParamFisTip.Banka
                    Dim FisTipGen As MdlFisTip.BankaGenel = MFisTip.ParamFisTip.BankaGenel

                    Dim BanFisRefNo As Integer = BFis.BANFISREFNO
                    Dim KarBanFisRefNo As Integer = BFis.BANFISKARREFNO

                    ' A value of 1 marks a transfer type that gets a mirrored voucher on the
                    ' counter account. Any other value writes a single voucher.
                    Dim BANFISKARTBANKA As Integer = FisTipGen.BANGENFTKARSI
                    Dim BANFISOZELFIS As Integer = FisTipGen.BANGENFTOZELFIS

                    Dim BanFisEvrakNo As String = If(BFis.BANFISEVRAKNO1, "").Trim
                    Dim FisDUZELTME As Boolean = False

                    ' A zero reference number means a new voucher. If GetEtaRefNo returns 500 for
                    ' a transfer, the mirror gets 501 and 501 goes to SetEtaRefNo. A non-transfer
                    ' voucher passes 500 itself.
                    If BanFisRefNo = 0 Then 'Kayıt
                        FisDUZELTME = False
                        BanFisRefNo = Genel.GetEtaRefNo(Moduller.Banka, Command)
                        If BANFISKARTBANKA = 1 Then
                            KarBanFisRefNo = BanFisRefNo + 1
                            G.SetEtaRefNo(Moduller.Banka, KarBanFisRefNo)
                        Else
                            G.SetEtaRefNo(Moduller.Banka, BanFisRefNo)
                        End If

                    Else 'Düzeltme
                        ' For an edit, the stored voucher is removed with its linked cari, kasa
                        ' and ledger vouchers, then rewritten under the same numbers.
                        ' DeleteBankaFis already removes the mirror named in the stored header;
                        ' the second call uses the mirror number carried on BFis.
                        FisDUZELTME = True
                        DeleteBankaFis(BanFisRefNo)
                        If BANFISKARTBANKA = 1 Then DeleteBankaFis(KarBanFisRefNo)
                    End If

                    ' A blank or Nothing document number is generated from the type's evrak
                    ' setting. A given number is kept after trimming.
                    If BanFisEvrakNo = "" Then BanFisEvrakNo = Genel.GetEtaEvrakNo(Moduller.Banka, FisTip.BANFTEVRAKNO, Command)

                    ' These start with the numbers carried on BFis. Each is replaced only when its
                    ' transfer runs, and whatever they hold at the end is written back onto the
                    ' header and lines.
                    Dim BanFisTopCarRefNo As Integer = BFis.BANFISTOPCARREFNO
                    Dim BanFisTopKasRefNo As Integer = BFis.BANFISTOPKASREFNO
                    Dim BanFisMuhRefNo As Integer = BFis.BANFISMUHREFNO

                    Dim CarFtAktarim As Boolean = False
                    Dim KasFtAktarim As Boolean = False
                    Dim MuhFtAktarim As Boolean = False

                    ' A transfer runs only when the general switch is 1 and the type names a
                    ' target voucher type. For example, BANGENFTCAR 1 with BANFTCARFTNO 0 leaves
                    ' CarFtAktarim False. The kasa and ledger flags below follow the same rule.
                    If FisTipGen.BANGENFTCAR = 1 Then
                        CarFtAktarim = True
                        If FisTip.BANFTCARFTNO = 0 Then
                            CarFtAktarim = False
                        Else
                            CarFtAktarim = True
                        End If
                    End If

                    If FisTipGen.BANGENFTKAS = 1 Then
                        KasFtAktarim = True
                        If FisTip.BANFTKASFTNO = 0 Then
                            KasFtAktarim = False
                        Else
                            KasFtAktarim = True
                        End If
                    End If
                    If FisTipGen.BANGENFTMUH = 1 Then
                        MuhFtAktarim = True
                        If FisTip.BANFTMUHFTNO = 0 Then
                            MuhFtAktarim = False
                        Else
                            MuhFtAktarim = True
                        End If
                    End If

                    ' The counters restart for each voucher. The mirror pass resets and recounts
                    ' them before its own header is written.
                    Dim BanFisHarSırano As Integer = 0
                    Dim HarToplamBorc As Decimal = 0
                    Dim HarToplamAlacak As Decimal = 0
                    Dim HarToplamDovBorc As Decimal = 0
                    Dim HarToplamDovAlacak As Decimal = 0

                    Dim BanFisKarHar As New List(Of BANKAHAR)
                    ' A fresh ledger manager is created per voucher. It builds the document kinds
                    ' and writes this voucher's ledger voucher from MuhHarList.
                    Dim MuhM As New ManageMuhasebe(Command, MasterName, KulKod)
                    Dim MuhHarList As New List(Of ModelMuhasebeGrup.MUHHAR)

                    For Each BHar As BANKAHAR In BFis.BANKAHAREKET

                        ' Lines with BANHARISTIPNO of 0 or less are skipped entirely and never
                        ' inserted. For lines typed 3, 0 and 5, the kept lines get sıra 1 and 2.
                        If BHar.BANHARISTIPNO > 0 Then
                            BanFisHarSırano += 1
                            ' Flag 1 adds to the borç totals and flag 2 to the alacak totals. A
                            ' line with any other flag is still inserted but counted in neither
                            ' total.
                            If BHar.BANHARGCFLAG = 1 Then
                                HarToplamBorc += BHar.BANHARBORC
                                HarToplamDovBorc += BHar.BANHARDOVBORC
                            End If
                            If BHar.BANHARGCFLAG = 2 Then
                                HarToplamAlacak += BHar.BANHARALACAK
                                HarToplamDovAlacak += BHar.BANHARDOVALACAK
                            End If

                            ' The line objects are changed in place, so the caller's BANKAHAREKET
                            ' list ends up holding the assigned numbers and defaults.
                            BHar.BANHARREFNO = BanFisRefNo 'EtaRefNo
                            BHar.BANHARTIPI = FisTip.BANFTNO 'Fiş Tipi
                            BHar.BANHARKAYONC = FisTipGen.BANGENFTKAYONC 'Kuruma Özel Kod
                            BHar.BANHAROZELFIS = BANFISOZELFIS 'ÖzelFişNo 
                            BHar.BANHARKAYNAK = BFis.BANFISKAYNAK 'Masaüstü 1
                            BHar.BANHARKARREFNO = KarBanFisRefNo
                            BHar.BANHARMUHREFNO = BanFisMuhRefNo
                            ' In Visual Basic, a Nothing string compares equal to "". So a field
                            ' that is either empty or Nothing takes the header's value.
                            BHar.BANHARHESKOD = If(BHar.BANHARHESKOD = "", BFis.BANFISHESKOD, BHar.BANHARHESKOD)
                            BHar.BANHARHESADI = If(BHar.BANHARHESADI = "", BFis.BANFISHESADI, BHar.BANHARHESADI)
                            BHar.BANHARHESKARSIKOD = If(BHar.BANHARHESKARSIKOD = "", BFis.BANFISHESKARSIKOD, BHar.BANHARHESKARSIKOD)
                            BHar.BANHARHESKARSIADI = If(BHar.BANHARHESKARSIADI = "", BFis.BANFISHESKARSIADI, BHar.BANHARHESKARSIADI)
                            BHar.BANHARSIRANO = BanFisHarSırano
                            BHar.BANHAREVRAKNO = If(BHar.BANHAREVRAKNO = "", BanFisEvrakNo, BHar.BANHAREVRAKNO)
                            BHar.BANHARDOVKOD = If(BHar.BANHARDOVKOD = "", BFis.BANFISDOVKOD, BHar.BANHARDOVKOD)
                            BHar.BANHARDOVTUR = If(BHar.BANHARDOVTUR = "", BFis.BANFISDOVTUR, BHar.BANHARDOVTUR)

                            ' A Date value is never DBNull, so in practice only the year test
                            ' below decides anything.
                            If IsDBNull(BHar.BANHARTAR) Then
                            Else
                                ' A date with year 1 (the default Date) or 1900 counts as unset
                                ' and takes the header date BANFISTAR.
                                If Year(BHar.BANHARTAR) = 1900 Or Year(BHar.BANHARTAR) = 1 Then BHar.BANHARTAR = BFis.BANFISTAR
                            End If

                            BanFisKarHar.Add(BHar)

                            ' As for cash: a line with a counter ledger code gives two ledger lines
                            ' of its amount, the account's ledger code in the line's direction and
                            ' the counter code in the opposite one.
                            If MuhFtAktarim = True And BHar.BANHARKARMUHKOD <> "" Then
                                ' ISNULL returns an empty string when the account has no card. The
                                ' account-side ledger line then carries an empty code.
                                Command.CommandText = "SELECT ISNULL((SELECT TOP 1 BANHESMUHKODU FROM " & Islemler.SirketName & "..BANKHESAP WITH(NOLOCK) WHERE BANHESKOD=@BanHesKod),'')"
                                Command.Parameters.Clear()
                                Command.Parameters.AddWithValue("@BanHesKod", BHar.BANHARHESKOD)
                                Dim HesMuhKod As String = Command.ExecuteScalar().ToString()
                                Command.Parameters.Clear()
                                ' The document kind is taken once per line, from the line's type
                                ' number and the voucher type.
                                Dim BelgeTur As String = MuhM.BelgeTur(BHar.BANHARISTIPNO, BFis.BANFISTIPI, Moduller.Banka)
                                ' Yon runs through the line's own direction, then the opposite
                                ' one. A borç line of 250 gives direction 1 with the account's
                                ' ledger code and direction 2 with BANHARKARMUHKOD, both for 250.
                                For Each Yon As Integer In {BHar.BANHARGCFLAG, If(BHar.BANHARGCFLAG = 1, 2, 1)}
                                    MuhHarList.Add(New ModelMuhasebeGrup.MUHHAR With {.MUHHARBATIPI = Yon, .MUHHARMUHKOD = If(Yon = BHar.BANHARGCFLAG, HesMuhKod, BHar.BANHARKARMUHKOD),
                                        .MUHHARCINSI = FisTip.BANFTMUHFTNO, .MUHHARSIRANO = BHar.BANHARSIRANO, .MUHHARMASMER = BHar.BANHARMASMER, .MUHHAREVRAKNO = BHar.BANHAREVRAKNO,
                                        .MUHHAREVRAKTAR = BFis.BANFISTAR, .MUHHARNO = BanFisEvrakNo, .MUHHARACIKLAMA = BHar.BANHARACIKLAMA, .MUHHAROZELKOD = BHar.BANHAROZKOD,
                                        .MUHHARTUTAR = If(BHar.BANHARBORC > 0, BHar.BANHARBORC, BHar.BANHARALACAK), .MUHHARBELTUR = BelgeTur})
                                Next
                            End If
                        End If
                    Next
                    ' The main lines are inserted before their header. Only lines that passed the
                    ' type filter are in the list.
                    InsertBankaHareket(BanFisKarHar)
                    If BANFISKARTBANKA = 1 Then

                        ' The mirror pass reuses the same line objects that were just inserted, so
                        ' everything it changes also shows in BFis.BANKAHAREKET.
                        BanFisKarHar.Clear()
                        BanFisHarSırano = 0
                        HarToplamBorc = 0
                        HarToplamAlacak = 0
                        HarToplamDovBorc = 0
                        HarToplamDovAlacak = 0
                        ' After this loop, the caller's lines carry the mirror's values: the
                        ' opposite direction, the swapped accounts and the mirror reference
                        ' number. BankaToCari and BankaToKasa later receive BFis in that state.
                        For Each BHar As BANKAHAR In BFis.BANKAHAREKET

                            If BHar.BANHARISTIPNO > 0 Then
                                BanFisHarSırano += 1
                                ' The totals are taken before the flip at 563, so they equal the
                                ' main voucher's totals. The swap of borç and alacak happens in
                                ' the header insert instead.
                                If BHar.BANHARGCFLAG = 1 Then
                                    HarToplamBorc += BHar.BANHARBORC
                                    HarToplamDovBorc += BHar.BANHARDOVBORC
                                End If
                                If BHar.BANHARGCFLAG = 2 Then
                                    HarToplamAlacak += BHar.BANHARALACAK
                                    HarToplamDovAlacak += BHar.BANHARDOVALACAK
                                End If


                                ' The codes are read before the line is overwritten. Without this,
                                ' the swap would copy an already replaced value back.
                                Dim BanHesKod As String = BHar.BANHARHESKARSIKOD
                                Dim BanHesAdi As String = BHar.BANHARHESKARSIADI

                                Dim BanHesKarsiKod As String = BHar.BANHARHESKOD
                                Dim BanHesKarsiAdi As String = BHar.BANHARHESADI

                                ' Flag 1 becomes 2 and anything else becomes 1, so a line with an
                                ' unexpected flag comes out as 1.
                                BHar.BANHARGCFLAG = If(BHar.BANHARGCFLAG = 1, 2, 1) 'Zıt çevril
                                BHar.BANHARREFNO = KarBanFisRefNo 'EtaRefNo
                                BHar.BANHARKARREFNO = BanFisRefNo
                                BHar.BANHARTIPI = FisTip.BANFTNO 'Fiş Tipi
                                BHar.BANHARKAYONC = FisTipGen.BANGENFTKAYONC 'Kuruma Özel Kod
                                BHar.BANHAROZELFIS = BANFISOZELFIS 'ÖzelFişNo 
                                BHar.BANHARKAYNAK = BFis.BANFISKAYNAK 'Masaüstü 1
                                BHar.BANHARMUHREFNO = BanFisMuhRefNo
                                ' The mirror line sits on the original counter account, falling
                                ' back to the header's counter code when the line's is blank.
                                BHar.BANHARHESKOD = If(BanHesKod = "", BFis.BANFISHESKARSIKOD, BanHesKod)
                                BHar.BANHARHESADI = If(BanHesAdi = "", BFis.BANFISHESKARSIADI, BanHesAdi)
                                BHar.BANHARHESKARSIKOD = If(BanHesKarsiKod = "", BFis.BANFISHESKOD, BanHesKarsiKod)
                                BHar.BANHARHESKARSIADI = If(BanHesKarsiAdi = "", BFis.BANFISHESADI, BanHesKarsiAdi)
                                BHar.BANHARSIRANO = BanFisHarSırano
                                ' The document number was already filled in the main pass, so the
                                ' mirror lines keep the same number.
                                BHar.BANHAREVRAKNO = If(BHar.BANHAREVRAKNO = "", BanFisEvrakNo, BHar.BANHAREVRAKNO)
                                BHar.BANHARDOVKOD = If(BHar.BANHARDOVKOD = "", BFis.BANFISDOVKOD, BHar.BANHARDOVKOD)
                                BHar.BANHARDOVTUR = If(BHar.BANHARDOVTUR = "", BFis.BANFISDOVTUR, BHar.BANHARDOVTUR)
                                BanFisKarHar.Add(BHar)
                            End If
                        Next
                        SetBanFisParameters(BFis, BanFisEvrakNo)
                        ' The mirror header takes the mirror number as BANFISREFNO and the main
                        ' number as BANFISKARREFNO. Its account pair is swapped and its totals are
                        ' exchanged: main borç 100 and alacak 40 become mirror borç 40 and alacak
                        ' 100. BANFISGCFLAG is copied unchanged from BFis.
                        Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..BANKAFIS(
            BANFISTAR,BANFISREFNO,BANFISTIPI,BANFISKAYONC,
            BANFISOZELFIS,BANFISKAYNAK,BANFISGCFLAG,BANFISKARREFNO,
            BANFISMUHREFNO,
            BANFISHESKOD,BANFISHESADI,
            BANFISHESKARSIKOD,BANFISHESKARSIADI,
            BANFISOZKOD1,BANFISOZKOD2,BANFISOZKOD3,
            BANFISACIKLAMA1,BANFISACIKLAMA2,BANFISACIKLAMA3,BANFISEVRAKNO1,
            BANFISEVRAKNO2,BANFISEVRAKNO3,BANFISDOVTAR,
            BANFISBORCTOP,
            BANFISALACAKTOP,
            BANFISDOVBORCTOP,
            BANFISDOVALACAKTOP,
            BANFISHAZKOD,
            BANFISHAZTAR,BANFISHAZNOT,BANFISKONTKOD,BANFISKONTTAR,
            BANFISKONTNOT,BANFISONAYKOD,BANFISONAYTAR,BANFISONAYNOT,
            BANFISMASMER,BANFISTOPCARREFNO,BANFISTOPKASREFNO,BANFISSEVNO,
            BANFISISYKOD,BANFISDOVKOD,BANFISDOVTUR,BANFISDOVKUR,
            BANFISKARTDOVTOP,BANFISTRNTAR,BANFISTRNREFNO,BANFISTRNTIPI) 
            VALUES(
            '" & Conv.DateToSting(BFis.BANFISTAR) & "','" & KarBanFisRefNo & "','" & BFis.BANFISTIPI & "','" & FisTipGen.BANGENFTKAYONC & "',
            '" & BANFISOZELFIS & "','" & BFis.BANFISKAYNAK & "','" & BFis.BANFISGCFLAG & "','" & BanFisRefNo & "',
            '" & BanFisMuhRefNo & "',
            @BANFISHESKARSIKOD,@BANFISHESKARSIADI,/*Virman İşlemi ters*/
            @BANFISHESKOD,@BANFISHESADI,          /*Virman İşlemi ters*/

            @BANFISOZKOD1,@BANFISOZKOD2,@BANFISOZKOD3,
            @BANFISACIKLAMA1,@BANFISACIKLAMA2,@BANFISACIKLAMA3,@BANFISEVRAKNO1,
            @BANFISEVRAKNO2,@BANFISEVRAKNO3,'" & Conv.DateToSting(BFis.BANFISDOVTAR) & "',
            '" & Conv.DecimalToSting(HarToplamAlacak) & "',/*Virman İşlemi ters*/
            '" & Conv.DecimalToSting(HarToplamBorc) & "',/*Virman İşlemi ters*/
            '" & Conv.DecimalToSting(HarToplamDovAlacak) & "',/*Virman İşlemi ters*/
            '" & Conv.DecimalToSting(HarToplamDovBorc) & "',/*Virman İşlemi ters*/
            @BANFISHAZKOD,
            '" & Conv.DateToSting(BFis.BANFISHAZTAR) & "',@BANFISHAZNOT,@BANFISKONTKOD,'" & Conv.DateToSting(BFis.BANFISKONTTAR) & "',
            @BANFISKONTNOT,@BANFISONAYKOD,'" & Conv.DateToSting(BFis.BANFISONAYTAR) & "',@BANFISONAYNOT,
            @BANFISMASMER,'" & BFis.BANFISTOPCARREFNO & "','" & BFis.BANFISTOPKASREFNO & "','" & BFis.BANFISSEVNO & "',
            @BANFISISYKOD,@BANFISDOVKOD,@BANFISDOVTUR,'" & Conv.DecimalToSting(BFis.BANFISDOVKUR) & "',
            '" & Conv.DecimalToSting(BFis.BANFISKARTDOVTOP) & "','" & Conv.DateToSting(BFis.BANFISTRNTAR) & "','" & BFis.BANFISTRNREFNO & "','" & BFis.BANFISTRNTIPI & "')"
                        Command.ExecuteNonQuery()
                        Command.Parameters.Clear()

                        ' The mirror lines are inserted after the mirror header, so both are
                        ' written before the main header.
                        InsertBankaHareket(BanFisKarHar)
                    End If

                    SetBanFisParameters(BFis, BanFisEvrakNo)
                    ' The main header links to the mirror through BANFISKARREFNO. Its cari, kasa
                    ' and ledger numbers are the starting values, which the update at 696 then
                    ' replaces with the results.
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..BANKAFIS(
            BANFISTAR,BANFISREFNO,BANFISTIPI,BANFISKAYONC,
            BANFISOZELFIS,BANFISKAYNAK,BANFISGCFLAG,BANFISKARREFNO,
            BANFISMUHREFNO,BANFISHESKOD,BANFISHESADI,BANFISHESKARSIKOD,
            BANFISHESKARSIADI,BANFISOZKOD1,BANFISOZKOD2,BANFISOZKOD3,
            BANFISACIKLAMA1,BANFISACIKLAMA2,BANFISACIKLAMA3,BANFISEVRAKNO1,
            BANFISEVRAKNO2,BANFISEVRAKNO3,BANFISDOVTAR,BANFISBORCTOP,
            BANFISALACAKTOP,BANFISDOVBORCTOP,BANFISDOVALACAKTOP,BANFISHAZKOD,
            BANFISHAZTAR,BANFISHAZNOT,BANFISKONTKOD,BANFISKONTTAR,
            BANFISKONTNOT,BANFISONAYKOD,BANFISONAYTAR,BANFISONAYNOT,
            BANFISMASMER,BANFISTOPCARREFNO,BANFISTOPKASREFNO,BANFISSEVNO,
            BANFISISYKOD,BANFISDOVKOD,BANFISDOVTUR,BANFISDOVKUR,
            BANFISKARTDOVTOP,BANFISTRNTAR,BANFISTRNREFNO,BANFISTRNTIPI) 
            VALUES(
            '" & Conv.DateToSting(BFis.BANFISTAR) & "','" & BanFisRefNo & "','" & BFis.BANFISTIPI & "','" & FisTipGen.BANGENFTKAYONC & "',
            '" & BANFISOZELFIS & "','" & BFis.BANFISKAYNAK & "','" & BFis.BANFISGCFLAG & "','" & KarBanFisRefNo & "',
            '" & BanFisMuhRefNo & "',@BANFISHESKOD,@BANFISHESADI,@BANFISHESKARSIKOD,
            @BANFISHESKARSIADI,@BANFISOZKOD1,@BANFISOZKOD2,@BANFISOZKOD3,
            @BANFISACIKLAMA1,@BANFISACIKLAMA2,@BANFISACIKLAMA3,@BANFISEVRAKNO1,
            @BANFISEVRAKNO2,@BANFISEVRAKNO3,'" & Conv.DateToSting(BFis.BANFISDOVTAR) & "',
            '" & Conv.DecimalToSting(HarToplamBorc) & "',
            '" & Conv.DecimalToSting(HarToplamAlacak) & "',
            '" & Conv.DecimalToSting(HarToplamDovBorc) & "',
            '" & Conv.DecimalToSting(HarToplamDovAlacak) & "',
            @BANFISHAZKOD,
            '" & Conv.DateToSting(BFis.BANFISHAZTAR) & "',@BANFISHAZNOT,@BANFISKONTKOD,'" & Conv.DateToSting(BFis.BANFISKONTTAR) & "',
            @BANFISKONTNOT,@BANFISONAYKOD,'" & Conv.DateToSting(BFis.BANFISONAYTAR) & "',@BANFISONAYNOT,
            @BANFISMASMER,'" & BFis.BANFISTOPCARREFNO & "','" & BFis.BANFISTOPKASREFNO & "','" & BFis.BANFISSEVNO & "',
            @BANFISISYKOD,@BANFISDOVKOD,@BANFISDOVTUR,'" & Conv.DecimalToSting(BFis.BANFISDOVKUR) & "',
            '" & Conv.DecimalToSting(BFis.BANFISKARTDOVTOP) & "','" & Conv.DateToSting(BFis.BANFISTRNTAR) & "','" & BFis.BANFISTRNREFNO & "','" & BFis.BANFISTRNTIPI & "')"
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()

                    ' The resolved document number is written back onto BFis, so the cari and kasa
                    ' transfers and the caller see it.
                    BFis.BANFISEVRAKNO1 = BanFisEvrakNo

                    If CarFtAktarim = True Then
                        Dim CRC As New ManageCari(Command, MasterName, KulKod)
                        ' The cari manager receives the whole voucher and returns the reference
                        ' number of the cari voucher it wrote.
                        BanFisTopCarRefNo = CRC.BankaToCari(BFis).RefNo
                    End If

                    If KasFtAktarim = True Then
                        Dim KSR As New ManageKasa(Command, MasterName, KulKod)
                        BanFisTopKasRefNo = KSR.BankaToKasa(BFis).RefNo
                    End If

                    ' The ledger voucher is written under the number given, or a new one, and
                    ' its number is stored on the bank voucher and its lines below.
                    If MuhHarList.Count <> 0 Then
                        ' Only the first result's RefNo is used, since exactly one ledger voucher
                        ' is passed in. The document kind uses line type 0, and the time is the
                        ' current clock in HH:mm.
                        BanFisMuhRefNo = MuhM.InsertMuhasebeFis(New List(Of ModelMuhasebeGrup.MUHFIS) From {New ModelMuhasebeGrup.MUHFIS With {
                            .MUHFISREFNO = BanFisMuhRefNo, .MUHFISCINSI = FisTip.BANFTMUHFTNO, .MUHFISKAYNAK = Moduller.Banka, .MUHFISTAR = BFis.BANFISTAR,
                            .MUHFISBELTUR = MuhM.BelgeTur(0, BFis.BANFISTIPI, Moduller.Banka), .MUHFISMASMER = BFis.BANFISMASMER, .MUHFISSEVNO = BFis.BANFISSEVNO,
                            .MUHFISOZELKOD1 = BFis.BANFISOZKOD1, .MUHFISOZELKOD2 = BFis.BANFISOZKOD2, .MUHFISOZELKOD3 = BFis.BANFISOZKOD3,
                            .MUHFISSAAT = Now.ToString("HH:mm"), .MUHHARLIST = MuhHarList}})(0).RefNo
                    End If

                    ' Fill appends rows to DtHesap, so codes build up across all vouchers of the
                    ' call. An account used by two vouchers appears twice and is recomputed twice.
                    Command.CommandText = "SELECT BANHARHESKOD FROM " & Islemler.SirketName & "..BANKAHAR WITH(NOLOCK) WHERE BANHARREFNO='" & BanFisRefNo & "' GROUP BY BANHARHESKOD"
                    ' The adapter uses the shared command object itself, so the second Fill runs
                    ' the changed text with @KarRefNo.
                    DaHesap.SelectCommand = Command
                    DaHesap.Fill(DtHesap)
                    ' A transfer's mirrored voucher moves the counter account, so its accounts are
                    ' refreshed too.
                    If BANFISKARTBANKA = 1 Then
                        Command.CommandText = "SELECT BANHARHESKOD FROM " & Islemler.SirketName & "..BANKAHAR WITH(NOLOCK) WHERE BANHARREFNO=@KarRefNo GROUP BY BANHARHESKOD"
                        Command.Parameters.AddWithValue("@KarRefNo", KarBanFisRefNo)
                        DaHesap.Fill(DtHesap)
                        Command.Parameters.Clear()
                    End If

                    ' Only the main header and lines receive the resulting numbers. The mirror
                    ' voucher keeps the values it was inserted with.
                    Command.CommandText = "update " & Islemler.SirketName & "..BANKAFIS SET BANFISTOPCARREFNO='" & BanFisTopCarRefNo & "',BANFISTOPKASREFNO='" & BanFisTopKasRefNo & "',BANFISMUHREFNO='" & BanFisMuhRefNo & "' WHERE BANFISREFNO='" & BanFisRefNo & "'"
                    Command.ExecuteNonQuery()

                    Command.CommandText = "update " & Islemler.SirketName & "..BANKAHAR SET BANHARTOPCARREFNO='" & BanFisTopCarRefNo & "',BANHARTOPKASREFNO='" & BanFisTopKasRefNo & "',BANHARMUHREFNO='" & BanFisMuhRefNo & "' WHERE BANHARREFNO='" & BanFisRefNo & "'"
                    Command.ExecuteNonQuery()


                    ' One log entry is made per written voucher, with the mirror logged
                    ' separately.
                    G.SetSirketLog(Moduller.Banka, KulKod, BanFisRefNo, "", SirlogKytTipi.Fis, SirlogKonu.Fis)
                    If BANFISKARTBANKA = 1 Then
                        G.SetSirketLog(Moduller.Banka, KulKod, KarBanFisRefNo, "", SirlogKytTipi.Fis, SirlogKonu.Fis)
                    End If
                    ' TopCarRefNo and TopKasRefNo are Integers here, stored into the String fields
                    ' of IResult.
                    IResultList.Add(New IResult With {.RefNo = BanFisRefNo,
                                           .EvrakNo = BanFisEvrakNo,
                                           .TopCarRefNo = BanFisTopCarRefNo,
                                           .TopKasRefNo = BanFisTopKasRefNo,
                                           .MuhRefNo = BanFisMuhRefNo,
                                           .KarRefNo = KarBanFisRefNo})
                Next
                ' Balances are recomputed only after all vouchers are written, while the lock is
                ' still held.
                For i As Integer = 0 To DtHesap.Rows.Count - 1
                    M.Banka(DtHesap(i)(0).ToString.Trim)
                Next
                ' On success the lock is released before returning. On failure the Catch releases
                ' it and reports through Msg.Hata without rethrowing, so the caller gets Nothing.
                Genel.SetLockTable(Moduller.Banka, Command)
                Return IResultList
            Catch ex As Exception
                Genel.SetLockTable(Moduller.Banka, Command)
                Msg.Hata(ex)
            End Try
        End Function
        ''' <summary>
        ''' Removes one bank voucher, the cari, kasa and ledger vouchers linked from its header, its
        ''' lines, and any mirrored voucher with that voucher's lines. Each removal of lines
        ''' recomputes the balances of the accounts involved.
        ''' </summary>
        Public Sub DeleteBankaFis(BanFisRefNo As Integer)
            Try
                Dim TopCarRefNo As Integer = 0
                Dim TopKasRefNo As Integer = 0
                Dim MuhRefNo As Integer = 0
                Dim KarRefNo As Integer = 0
                Dim TrnKodRefNo As Integer = 0

                Dim DRE As SqlDataReader
                ' The link numbers are read as text and converted implicitly to Integer. If no
                ' header is found, all of them stay 0 and the deletes below run against no rows.
                Command.CommandText = "select top 1 * from " & Islemler.SirketName & "..BANKAFIS WITH(NOLOCK) WHERE BANFISREFNO='" & BanFisRefNo & "'"
                DRE = Command.ExecuteReader
                If DRE.Read Then
                    TopCarRefNo = DRE("BANFISTOPCARREFNO").ToString.Trim
                    TopKasRefNo = DRE("BANFISTOPKASREFNO").ToString.Trim
                    MuhRefNo = DRE("BANFISMUHREFNO").ToString.Trim
                    KarRefNo = DRE("BANFISKARREFNO").ToString.Trim
                    TrnKodRefNo = DRE("BANFISTRNREFNO").ToString.Trim
                    ' The reader is closed before the linked managers run their own statements on
                    ' the same connection.
                    DRE.Close()
                Else
                    DRE.Close()
                End If
                ' Each linked voucher is removed through its own manager, before the bank header,
                ' while the header still exists.
                If TopCarRefNo <> 0 Then
                    Dim Cari As New ManageCari(Command, MasterName, KulKod)
                    Cari.DeleteCariTopRefFis(TopCarRefNo)
                End If
                If TopKasRefNo <> 0 Then
                    Dim Kasa As New ManageKasa(Command, MasterName, KulKod)
                    ' False is passed to DeleteKasaTopRefFis along with the kasa voucher number.
                    Kasa.DeleteKasaTopRefFis(TopKasRefNo, False)
                End If
                If MuhRefNo <> 0 Then
                    Dim Muh As New ManageMuhasebe(Command, MasterName, KulKod)
                    Muh.DeleteMuhasebeFis(MuhRefNo)
                End If

                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..BANKAFIS WHERE BANFISREFNO='" & BanFisRefNo & "'"
                Command.ExecuteNonQuery()


                ' The lines go after the header. DeleteBankaHar recomputes the balances of the
                ' accounts they touched.
                DeleteBankaHar(BanFisRefNo)
                ' A transfer's mirrored voucher goes with it, and its accounts are refreshed.
                If KarRefNo <> 0 Then
                    Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..BANKAFIS WHERE BANFISREFNO=@KarRefNo"
                    ' The parameter is cleared right after use, so it does not linger for the next
                    ' statement.
                    Command.Parameters.AddWithValue("@KarRefNo", KarRefNo)
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                    DeleteBankaHar(KarRefNo)
                End If
            Catch e As Exception
                Throw e
            End Try

        End Sub
        ''' <summary>
        ''' Deletes every movement of a voucher number and recomputes the balance of each account
        ''' those movements used.
        ''' </summary>
        Public Sub DeleteBankaHar(BanFisRefNo As Integer)
            Try
                ' The account codes are collected before the delete. Running this query afterwards
                ' would find no rows, and no balance would be refreshed.
                Command.CommandText = "select BANHARHESKOD from " & Islemler.SirketName & "..BANKAHAR WITH(NOLOCK) WHERE BANHARREFNO='" & BanFisRefNo & "' GROUP BY BANHARHESKOD"
                Dim Da As New SqlDataAdapter(Command)
                Dim Dt As New DataTable
                Da.Fill(Dt)

                Command.CommandText = "delete from " & Islemler.SirketName & "..BANKAHAR WHERE BANHARREFNO='" & BanFisRefNo & "'"
                Command.ExecuteNonQuery()

                ' The balances are recomputed after the delete, so Mizan.Banka no longer counts
                ' the removed movements.
                Dim M As New Mizan(Command)
                For i As Integer = 0 To Dt.Rows.Count - 1
                    M.Banka(Dt(i)("BANHARHESKOD").ToString.Trim)
                Next
            Catch e As Exception
                Throw e
            End Try
        End Sub
        ''' <summary>
        ''' Creates a bank voucher from an invoice's bank payment rows: one header for the invoice
        ''' and one movement per payment row. It is declared without a return type, so callers
        ''' receive the IResult as Object.
        ''' </summary>
        Public Function FaturatoBanka(Fatura As ModelFaturaGrup.FATFIS)
            Try
                ' If the lookup failed and returned Nothing, reading Rows throws. The Catch
                ' rethrows that exception.
                Dim DrTable As DataTable = FatfisToplamGetir(Fatura.FATFISREFNO)
                If DrTable.Rows.Count > 0 Then

                    Dim G As New Genel(Command)
                    ' The reference number is held as a String. EtaRefNo + 1 is a numeric addition
                    ' in Visual Basic, so "500" stores 501 and the voucher uses 500.
                    Dim EtaRefNo As String = G.GetEtaRefNo(Moduller.Banka)
                    Dim EtaEvrakNo As String = G.GetEtaEvrakNo(Moduller.Banka, 3)
                    G.SetEtaRefNo(Moduller.Banka, EtaRefNo + 1)

                    ' The invoice's type settings supply the bank voucher type FATFTBANFTNO and
                    ' the description text used on the lines.
                    Dim MFT As New ManageFisTip(Command, Fatura.FATFISTIPI, Moduller.Fatura, MasterName)
                    Dim FPF As MdlFisTip.FaturaGenel = MFT.ParamFisTip.FaturaGenel
                    Dim FPFFT As MdlFisTip.Fatura = MFT.ParamFisTip.Fatura

                    ' The header is written on the first row's account, even when later rows name
                    ' other accounts.
                    Dim BanHesKod As String = DrTable(0)("BANHESKOD").ToString
                    Dim BanHesAdi As String = DrTable(0)("BANHESADI").ToString
                    Command.Parameters.Clear()
                    Command.Parameters.AddWithValue("@BanHesKod", If(BanHesKod, ""))
                    Command.Parameters.AddWithValue("@BanHesAdi", If(BanHesAdi, ""))
                    Command.Parameters.AddWithValue("@EtaEvrakNo", If(EtaEvrakNo, ""))
                    Command.Parameters.AddWithValue("@FATFISEVRAKNO1", If(Fatura.FATFISEVRAKNO1, ""))
                    Command.Parameters.AddWithValue("@FATFISEVRAKNO3", If(Fatura.FATFISEVRAKNO3, ""))
                    Command.Parameters.AddWithValue("@FATFISHAZNOT", If(Fatura.FATFISHAZNOT, ""))
                    Command.Parameters.AddWithValue("@FATFISKONTKOD", If(Fatura.FATFISKONTKOD, ""))
                    Command.Parameters.AddWithValue("@FATFISKONTNOT", If(Fatura.FATFISKONTNOT, ""))
                    Command.Parameters.AddWithValue("@FATFISONAYKOD", If(Fatura.FATFISONAYKOD, ""))
                    Command.Parameters.AddWithValue("@FATFISONAYNOT", If(Fatura.FATFISONAYNOT, ""))
                    Command.Parameters.AddWithValue("@FATFISMASMER", If(Fatura.FATFISMASMER, ""))
                    Command.Parameters.AddWithValue("@FATFISISYKOD", If(Fatura.FATFISISYKOD, ""))
                    Command.Parameters.AddWithValue("@FATFISDOVKOD", If(Fatura.FATFISDOVKOD, ""))
                    Command.Parameters.AddWithValue("@FATFISDOVTUR", If(Fatura.FATFISDOVTUR, ""))
                    ' The source is written as 3 and the direction is the opposite of the
                    ' invoice's. An invoice flag of 1 with a total of 1180 gives flag 2, borç 0
                    ' and alacak 1180; any other flag gives flag 1. Totals come from the invoice's
                    ' grand totals, not from the sum of the rows.
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..BANKAFIS(
BANFISTAR,BANFISREFNO,BANFISTIPI,BANFISKAYONC,
BANFISOZELFIS,BANFISKAYNAK,BANFISGCFLAG,
BANFISMUHREFNO,BANFISHESKOD,BANFISHESADI,BANFISEVRAKNO1,
BANFISEVRAKNO2,BANFISEVRAKNO3,BANFISDOVTAR,
BANFISBORCTOP,
BANFISALACAKTOP,
BANFISDOVBORCTOP,
BANFISDOVALACAKTOP,
BANFISHAZTAR,BANFISHAZNOT,BANFISKONTKOD,BANFISKONTTAR,
BANFISKONTNOT,BANFISONAYKOD,BANFISONAYTAR,BANFISONAYNOT,
BANFISMASMER,BANFISSEVNO,
BANFISISYKOD,BANFISDOVKOD,BANFISDOVTUR,BANFISDOVKUR,
BANFISTRNTAR,BANFISTRNREFNO,BANFISTRNTIPI) 
VALUES(
'" & con.DateToSting(Fatura.FATFISTAR) & "','" & EtaRefNo & "','" & FPFFT.FATFTBANFTNO & "','" & Fatura.FATFISKAYONC & "',
'" & Fatura.FATFISOZELFIS & "','" & 3 & "','" & If(Fatura.FATFISGCFLAG = 1, "2", "1") & "',
'" & Fatura.FATFISMUHREFNO & "',@BanHesKod,@BanHesAdi,@EtaEvrakNo,
@FATFISEVRAKNO1,@FATFISEVRAKNO3,'" & con.DateToSting(Fatura.FATFISDOVTAR) & "',
'" & If(Fatura.FATFISGCFLAG = 2, con.DecimalToSting(Fatura.FATFISGENTOPLAM), "0") & "',
'" & If(Fatura.FATFISGCFLAG = 1, con.DecimalToSting(Fatura.FATFISGENTOPLAM), "0") & "',
'" & If(Fatura.FATFISGCFLAG = 2, con.DecimalToSting(Fatura.FATFISGENDOVTOP), "0") & "',
'" & If(Fatura.FATFISGCFLAG = 1, con.DecimalToSting(Fatura.FATFISGENDOVTOP), "0") & "',
'" & con.DateToSting(Fatura.FATFISHAZTAR) & "',@FATFISHAZNOT,@FATFISKONTKOD,'" & con.DateToSting(Fatura.FATFISKONTTAR) & "',
@FATFISKONTNOT,@FATFISONAYKOD,'" & con.DateToSting(Fatura.FATFISONAYTAR) & "',@FATFISONAYNOT,
@FATFISMASMER,'" & Fatura.FATFISSEVNO & "',
@FATFISISYKOD,@FATFISDOVKOD,@FATFISDOVTUR,'" & con.DecimalToSting(Fatura.FATFISDOVKUR) & "',
'" & con.DateToSting(Fatura.FATFISTRNTAR) & "','" & Fatura.FATFISTRNREFNO & "','" & Fatura.FATFISTRNTIPI & "')"
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()

                    Dim FaturaHaraketNo As Integer = 0

                    For i As Integer = 0 To DrTable.Rows.Count - 1
                        FaturaHaraketNo = i + 1
                        ' The payment type from the row becomes both BANHARISTIPNO and
                        ' BANHARKARTIP. The lookup keeps only rows where it is 6.
                        Dim FFTTAMSAYI2 As Integer = DrTable(i)("FFTTAMSAYI2").ToString
                        Dim FFTEVRAKNO1 As String = DrTable(i)("FFTEVRAKNO1").ToString
                        ' The description is built as invoice number, "NO LU", the type text,
                        ' "İLE" and the counterparty title.
                        Dim FFTACIKLAMA As String = Fatura.FATFISEVRAKNO1 & " NO LU " & FPFFT.FATFTACIKLAMA & " İLE " & Fatura.FATFISCARUNVAN
                        ' A trimmed text of 80 characters or more is cut to its first 79. An
                        ' 85-character text keeps 79, and a 79-character text is kept as it is.
                        FFTACIKLAMA = If(FFTACIKLAMA.Trim.Length >= 80, FFTACIKLAMA.Trim.Substring(0, 79), FFTACIKLAMA.ToString)
                        ' An empty amount counts as 0. Otherwise the text is converted with CDec
                        ' under the current culture.
                        Dim FFTTUTAR As Decimal = If(DrTable(i)("FFTTUTAR").ToString.Trim.Length = 0, 0, CDec(DrTable(i)("FFTTUTAR").ToString))
                        Dim FFTDOVKOD As String = DrTable(i)("FFTDOVKOD").ToString
                        Dim FFTDOVTUR As String = DrTable(i)("FFTDOVTUR").ToString
                        Dim FFTDOVTUTAR As Decimal = If(DrTable(i)("FFTDOVTUTAR").ToString.Trim.Length = 0, 0, CDec(DrTable(i)("FFTDOVTUTAR").ToString))

                        ' A due date equal to 01.01.1900, parsed under the current culture, is
                        ' treated as unset and replaced by the invoice date.
                        Dim FFTVADETAR As Date = If(CDate(DrTable(i)("FFTVADETAR").ToString) = CDate("01.01.1900"), Fatura.FATFISTAR, CDate(DrTable(i)("FFTVADETAR").ToString))

                        BanHesKod = DrTable(i)("BANHESKOD").ToString
                        BanHesAdi = DrTable(i)("BANHESADI").ToString

                        Dim _BANHARBASLİK As String = DrTable(i)("FFTBASLIK").ToString

                        Command.Parameters.Clear()
                        Command.Parameters.AddWithValue("@BanHesKod", If(BanHesKod, ""))
                        Command.Parameters.AddWithValue("@BanHesAdi", If(BanHesAdi, ""))
                        Command.Parameters.AddWithValue("@BANHARBASLIK", If(_BANHARBASLİK, ""))
                        Command.Parameters.AddWithValue("@FATFISCARKOD", If(Fatura.FATFISCARKOD, ""))
                        Command.Parameters.AddWithValue("@FATFISCARUNVAN", If(Fatura.FATFISCARUNVAN, ""))
                        Command.Parameters.AddWithValue("@FFTEVRAKNO1", If(FFTEVRAKNO1, ""))
                        Command.Parameters.AddWithValue("@FFTACIKLAMA", If(FFTACIKLAMA, ""))
                        Command.Parameters.AddWithValue("@FFTDOVKOD", If(FFTDOVKOD, ""))
                        Command.Parameters.AddWithValue("@FFTDOVTUR", If(FFTDOVTUR, ""))
                        ' Each row's movement uses the same reference number as the header and its
                        ' own account. BANHARKARMUHKOD receives the invoice's FATFISMUHREFNO.
                        Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..BANKAHAR(
BANHARTAR,BANHARREFNO,BANHARTIPI,BANHARKAYONC,
BANHAROZELFIS,BANHARKAYNAK,BANHARGCFLAG,
BANHARMUHREFNO,BANHARHESKOD,BANHARHESADI,
BANHARSIRANO,BANHARISTIPNO,BANHARISTIPKOD,
BANHARKARTIP,BANHARKARKOD,BANHARKARUNVAN,BANHARKARMUHKOD,
BANHAREVRAKNO,BANHARACIKLAMA,BANHARTUTAR,
BANHARDOVKOD,BANHARDOVTUR,BANHARDOVTUTAR,BANHARVALORTAR,
BANHARVADETAR) 
VALUES(
'" & con.DateToSting(Fatura.FATFISTAR) & "','" & EtaRefNo & "','" & FPFFT.FATFTBANFTNO & "','" & Fatura.FATFISKAYONC & "',
'" & Fatura.FATFISOZELFIS & "','" & 3 & "','" & If(Fatura.FATFISGCFLAG = 1, "2", "1") & "',
'" & Fatura.FATFISMUHREFNO & "',@BanHesKod,@BanHesAdi,
'" & FaturaHaraketNo & "','" & FFTTAMSAYI2 & "',@BANHARBASLIK,
'" & FFTTAMSAYI2 & "',@FATFISCARKOD,@FATFISCARUNVAN,'" & Fatura.FATFISMUHREFNO & "',
@FFTEVRAKNO1,@FFTACIKLAMA,'" & con.DecimalToSting(FFTTUTAR) & "',
@FFTDOVKOD,@FFTDOVTUR,'" & con.DecimalToSting(FFTDOVTUTAR) & "','" & con.DateToSting(Fatura.FATFISTAR) & "',
'" & con.DateToSting(FFTVADETAR) & "')"
                        Command.ExecuteNonQuery()
                        Command.Parameters.Clear()
                    Next
                    ' Each distinct account code among the rows is recomputed once.
                    Dim M As New Mizan(Command)
                    For Each Kod As String In DrTable.AsEnumerable().Select(Function(r) r("BANHESKOD").ToString).Distinct()
                        M.Banka(Kod)
                    Next
                    Return New IResult With {.RefNo = EtaRefNo,
                                              .CarRefNo = 0,
                                              .EvrakNo = EtaEvrakNo,
                                              .MuhRefNo = 0,
                                              .KarRefNo = 0}
                End If

                ' With no bank payment rows, nothing is written and a default IResult with zero
                ' numbers is returned.
                Return New IResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the invoice's FATFISTOPLAM rows for payment type 6, each with the matching bank
        ''' card's code and name. Both are empty when no card matches FFTKARTKOD.
        ''' </summary>
        Public Function FatfisToplamGetir(FatRefNo As String) As DataTable
            Try
                Command.CommandText = "SELECT FFTTAMSAYI2,FFTTUTAR,  ISNULL((SELECT TOP 1 BANHESKOD FROM " & Islemler.SirketName & "..BANKHESAP WITH(NOLOCK) WHERE BANHESKOD=FTOP.FFTKARTKOD ),'') AS BANHESKOD,
                                            ISNULL((SELECT TOP 1 BANHESADI FROM " & Islemler.SirketName & "..BANKHESAP WITH(NOLOCK) WHERE BANHESKOD=FTOP.FFTKARTKOD ),'') AS BANHESADI,
                                            * FROM " & Islemler.SirketName & "..FATFISTOPLAM FTOP WITH(NOLOCK) WHERE FFTREFNO=@FatRefNo and FFTTAMSAYI2='6' " &
                                            " /*6 Ödeme tiplerinde Banka*/"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@FatRefNo", If(FatRefNo, ""))
                Dim Da As New SqlDataAdapter(Command)
                Dim Dt As New DataTable
                Da.Fill(Dt)
                Command.Parameters.Clear()
                Return Dt
            Catch ex As Exception
                ' Any failure is swallowed and reported as Nothing, which FaturatoBanka then reads
                ' as an error.
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Numbers returned for one written voucher. InsertBankaFis fills everything except
        ''' CarRefNo. FaturatoBanka fills RefNo and EvrakNo and sets the other numbers to zero.
        ''' </summary>
        Public Class IResult
            Public RefNo As Integer
            ''' <summary>
            ''' The number of the mirrored transfer voucher, or whatever BFis carried when the type
            ''' has no mirror.
            ''' </summary>
            Public KarRefNo As Integer
            Public MuhRefNo As Integer
            Public CarRefNo As Integer
            Public EvrakNo As String
            ''' <summary>
            ''' Declared as String, so the Integer voucher numbers assigned to this field and the
            ''' next are converted to text.
            ''' </summary>
            Public TopCarRefNo As String
            Public TopKasRefNo As String
        End Class
    End Class
End Namespace
