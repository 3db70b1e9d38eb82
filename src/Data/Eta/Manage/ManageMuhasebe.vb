' Writes and removes accounting records in SQL Server through one shared SqlCommand: account cards
' in MUHHESAP, vouchers in MUHFIS with their lines in MUHHAR, plus a lookup of a document type
' code in the master database. The constructors store the command, open its connection if needed,
' and keep the master database name and the user code, and every statement afterwards reuses that
' command, clearing its parameters between statements. Company tables are addressed as
' Islemler.SirketName..TABLE and master tables as MasterName..TABLE. The two insert methods
' bracket their work with Genel.GetLockTable and SetLockTable for the accounting module, releasing
' the lock on success and on failure, and log each written record through SetSirketLog.
' InsertMuhasebeFis calls DeleteMuhasebeFis to clear an existing voucher before it writes the new
' rows under the same reference number.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Enums

Namespace Data.Eta.Manage
    ''' <summary>
    ''' The class opens no connection of its own and never sets a transaction, so every statement
    ''' runs on the caller's SqlCommand and under whatever connection and transaction the caller
    ''' attached to it.
    ''' </summary>
    Public Class ManageMuhasebe
        Inherits ModelMuhasebeGrup
        ''' <summary>
        ''' Shared by all methods and by the Genel, Mizan, ManageFisTip and Controls objects built
        ''' on it; each statement overwrites CommandText and the parameter collection, so one
        ''' instance must not run two operations at the same time.
        ''' </summary>
        Private Command As SqlCommand
        ''' <summary>
        ''' Database name used as the prefix for master tables in BelgeTur and passed to
        ''' ManageFisTip when voucher type settings are loaded.
        ''' </summary>
        Private MasterName As String
        ''' <summary>
        ''' User code written into every SetSirketLog entry made by the insert methods.
        ''' </summary>
        Private KulKod As String
        ''' <summary>
        ''' Used only by BelgeTur, to report an error, and by DeleteMuhasebe, to show why a deletion
        ''' was refused.
        ''' </summary>
        Private Msg As New ElleVel.Obredex.Editors.Messages
        ''' <summary>
        ''' Leaves Islemler.SirketName as it is, so the company database must already be set before
        ''' any method here runs, because every company query embeds that name.
        ''' </summary>
        Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String)
            MyBase.New()
            Hazirla(_Command, _MasterName, _KulKod)
        End Sub

        ''' <summary>
        ''' Same setup as the other constructor, then sets Islemler.SirketName, which all company
        ''' table names in this class are built from.
        ''' </summary>
        Public Sub New(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String, ByVal _SirketName As String)
            MyBase.New()
            Hazirla(_Command, _MasterName, _KulKod)
            Islemler.SirketName = _SirketName
        End Sub

        ''' <summary>
        ''' Fails fast with an exception when the connection string is empty, before any attempt to
        ''' open. An already open connection is reused as is, so work the caller has started on it
        ''' is kept.
        ''' </summary>
        Private Sub Hazirla(ByVal _Command As SqlCommand, ByVal _MasterName As String, ByVal _KulKod As String)
            Command = _Command
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            End If
            If Command.Connection.State <> ConnectionState.Open Then Command.Connection.Open()
            MasterName = _MasterName
            KulKod = _KulKod
        End Sub

        ''' <summary>
        ''' Every parameter is sent as a String: Nothing becomes an empty string, so NULL never
        ''' reaches a column, and Integer arguments such as RefNo are turned into text by VB on the
        ''' call (125 is sent as "125"), leaving SQL Server to convert the value to the column type.
        ''' </summary>
        Private Sub AddParameter(ByVal Name As String, ByVal Value As String)
            Command.Parameters.AddWithValue(Name, If(Value, ""))
        End Sub

        ''' <summary>
        ''' Writes each account in the list as a replacement: any existing row with the same code is
        ''' deleted and a fresh row is inserted, all under one module lock. Accounts written before
        ''' a failure stay written unless the caller rolls back a transaction on the command.
        ''' </summary>
        Public Sub InsertMuhasebe(ByVal _MuhHesap As List(Of MUHHESAP))
            ' GetLockTable runs before the Try, so if taking the lock throws, the Catch that
            ' releases it is never reached.
            Dim LOCK As New Genel(Command)
            LOCK.GetLockTable(Moduller.Muhasebe)
            Try

                Dim Mizan As New Mizan(Command)

                Dim Reader As SqlDataReader = Nothing
                Dim c As New ElleVel.Obredex.Convert

                For Each MuhHesap In _MuhHesap
                    ' The empty check, the existence lookup, the insert and the log all use the
                    ' value returned by c.OzelKarakterToString, not the raw MuhHesap.MUHKOD.
                    Dim MUHKOD As String = c.OzelKarakterToString(MuhHesap.MUHKOD)
                    ' Throwing here stops the whole list; accounts earlier in the list are already
                    ' written and the Catch releases the lock.
                    If MUHKOD = "" Then Throw New Exception("Muhasebe Kodu Belirtilmemiş ...")

                    ' Leftover parameters from an earlier statement must go first, because adding
                    ' a second parameter with the same name makes the statement fail.
                    If Command.Parameters.Count <> 0 Then Command.Parameters.Clear()
                    AddParameter("@KOD", MUHKOD)

                    ' Only the existence of a row matters here, so TOP 1 is enough and the read
                    ' takes no shared locks.
                    Command.CommandText = "select TOP 1 * FROM " & Islemler.SirketName & "..MUHHESAP WITH(NOLOCK) WHERE MUHKOD=@KOD"
                    Reader = Command.ExecuteReader
                    ' The reader is closed on both branches before the next statement runs,
                    ' because the connection cannot run another command while a data reader is
                    ' still open on it.
                    If Reader.Read Then
                        Reader.Close()
                        ' Removing the old row turns the insert below into a replacement: saving
                        ' account "120.01" twice leaves one row carrying the second call's values.
                        Command.CommandText = "Delete from " & Islemler.SirketName & "..MUHHESAP WHERE MUHKOD=@KOD"
                        Command.ExecuteNonQuery()
                    Else
                        Reader.Close()
                    End If

                    ' The insert uses @MUHKOD rather than @KOD, so the lookup parameter is dropped
                    ' before the insert's parameters are added.
                    Command.Parameters.Clear()

                    ' Columns and VALUES placeholders match by position, so a new column needs an
                    ' entry in both lists and a matching AddParameter call below.
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..MUHHESAP(MUHKOD,MUHADI1,MUHADI2,MUHADI3,MUHMASMER,
MUHOZKOD1,MUHOZKOD2,MUHOZKOD3,MUHOZKOD4,MUHOZKOD5,
MUHDOVKOD1,MUHDOVTUR1,MUHDOVKOD2,MUHDOVTUR2,MUHDOVKOD3,MUHDOVTUR3,MUHDOVKOD4,MUHDOVTUR4,MUHDOVKOD5,
MUHDOVTUR5,MUHMIKKOD,MUHACIK1,MUHACIK2,MUHACIK3,MUHACIK4,MUHACIK5,MUHHESTIP,MUHKASFLAG,MUHGIDFLAG,
MUHGELFLAG,MUHOZLFLAG,MUHCALFLAG,MUHKAYPROG,MUHKAYKOD,MUHSEVNO,MUHKDVKOD,MUHKDVORAN,MUHKDVDAHIL,MUHKDVACIKLAMA,
MUHKDVACKKOPYA,MUHKDVDOVKOPYA,MUHKDVDIGKOPYA,MUHKAPKOD,MUHKAPACIKLAMA,MUHKAPACKKOPYA,MUHKAPDOVKOPYA,
MUHKAPDIGKOPYA,MUHONCKOD,MUHUNVANI,MUHTCKIMLIKNO,MUHVERGIDAIRE,MUHVERGIKIMLIKNO,MUHULKEKODU,MUHADRES1,
MUHADRES2,MUHTELEFON,MUHEPOSTA,MUHBRCBELTUR,MUHALCBELTUR,MUHEKCHAR1,MUHEKCHAR2,MUHEKINT1,MUHEKINT2,MUHEKTUT1,
MUHEKTUT2,MUHEKORAN1,MUHEKORAN2,MUHTEVKOD) 
VALUES(@MUHKOD,@MUHADI1,@MUHADI2,@MUHADI3,@MUHMASMER,
                                    @MUHOZKOD1,@MUHOZKOD2,@MUHOZKOD3,@MUHOZKOD4,@MUHOZKOD5,
                                    @MUHDOVKOD1,@MUHDOVTUR1,@MUHDOVKOD2,@MUHDOVTUR2,@MUHDOVKOD3,
                                    @MUHDOVTUR3,@MUHDOVKOD4,@MUHDOVTUR4,@MUHDOVKOD5,@MUHDOVTUR5,
                                    @MUHMIKKOD,@MUHACIK1,@MUHACIK2,@MUHACIK3,@MUHACIK4,@MUHACIK5,
                                    @MUHHESTIP,@MUHKASFLAG,@MUHGIDFLAG,@MUHGELFLAG,@MUHOZLFLAG,@MUHCALFLAG,
                                    @MUHKAYPROG,@MUHKAYKOD,@MUHSEVNO,@MUHKDVKOD,@MUHKDVORAN,
                                    @MUHKDVDAHIL,@MUHKDVACIKLAMA,@MUHKDVACKKOPYA,@MUHKDVDOVKOPYA,@MUHKDVDIGKOPYA,
                                    @MUHKAPKOD,@MUHKAPACIKLAMA,@MUHKAPACKKOPYA,@MUHKAPDOVKOPYA,@MUHKAPDIGKOPYA,
                                    @MUHONCKOD,@MUHUNVANI,@MUHTCKIMLIKNO,@MUHVERGIDAIRE,@MUHVERGIKIMLIKNO,
                                    @MUHULKEKODU,@MUHADRES1,@MUHADRES2,@MUHTELEFON,@MUHEPOSTA,
                                    @MUHBRCBELTUR,@MUHALCBELTUR,@MUHEKCHAR1,@MUHEKCHAR2,@MUHEKINT1,
                                    @MUHEKINT2,@MUHEKTUT1,@MUHEKTUT2,
                                    @MUHEKORAN1,@MUHEKORAN2,@MUHTEVKOD)"
                    AddParameter("@MUHKOD", MUHKOD)
                    AddParameter("@MUHADI1", MuhHesap.MUHADI1)
                    AddParameter("@MUHADI2", MuhHesap.MUHADI2)
                    AddParameter("@MUHADI3", MuhHesap.MUHADI3)
                    AddParameter("@MUHMASMER", MuhHesap.MUHMASMER)
                    AddParameter("@MUHOZKOD1", MuhHesap.MUHOZKOD1)
                    AddParameter("@MUHOZKOD2", MuhHesap.MUHOZKOD2)
                    AddParameter("@MUHOZKOD3", MuhHesap.MUHOZKOD3)
                    AddParameter("@MUHOZKOD4", MuhHesap.MUHOZKOD4)
                    AddParameter("@MUHOZKOD5", MuhHesap.MUHOZKOD5)
                    AddParameter("@MUHDOVKOD1", MuhHesap.MUHDOVKOD1)
                    AddParameter("@MUHDOVTUR1", MuhHesap.MUHDOVTUR1)
                    AddParameter("@MUHDOVKOD2", MuhHesap.MUHDOVKOD2)
                    AddParameter("@MUHDOVTUR2", MuhHesap.MUHDOVTUR2)
                    AddParameter("@MUHDOVKOD3", MuhHesap.MUHDOVKOD3)
                    AddParameter("@MUHDOVTUR3", MuhHesap.MUHDOVTUR3)
                    AddParameter("@MUHDOVKOD4", MuhHesap.MUHDOVKOD4)
                    AddParameter("@MUHDOVTUR4", MuhHesap.MUHDOVTUR4)
                    AddParameter("@MUHDOVKOD5", MuhHesap.MUHDOVKOD5)
                    AddParameter("@MUHDOVTUR5", MuhHesap.MUHDOVTUR5)
                    AddParameter("@MUHMIKKOD", MuhHesap.MUHMIKKOD)
                    AddParameter("@MUHACIK1", MuhHesap.MUHACIK1)
                    AddParameter("@MUHACIK2", MuhHesap.MUHACIK2)
                    AddParameter("@MUHACIK3", MuhHesap.MUHACIK3)
                    AddParameter("@MUHACIK4", MuhHesap.MUHACIK4)
                    AddParameter("@MUHACIK5", MuhHesap.MUHACIK5)
                    AddParameter("@MUHHESTIP", MuhHesap.MUHHESTIP)
                    AddParameter("@MUHKASFLAG", MuhHesap.MUHKASFLAG)
                    AddParameter("@MUHGIDFLAG", MuhHesap.MUHGIDFLAG)
                    AddParameter("@MUHGELFLAG", MuhHesap.MUHGELFLAG)
                    AddParameter("@MUHOZLFLAG", MuhHesap.MUHOZLFLAG)
                    AddParameter("@MUHCALFLAG", MuhHesap.MUHCALFLAG)
                    AddParameter("@MUHKAYPROG", MuhHesap.MUHKAYPROG)
                    AddParameter("@MUHKAYKOD", MuhHesap.MUHKAYKOD)
                    AddParameter("@MUHSEVNO", MuhHesap.MUHSEVNO)
                    AddParameter("@MUHKDVKOD", MuhHesap.MUHKDVKOD)
                    ' Decimal fields go through c.DecimalToSting because AddParameter accepts only
                    ' strings.
                    AddParameter("@MUHKDVORAN", c.DecimalToSting(MuhHesap.MUHKDVORAN))
                    AddParameter("@MUHKDVDAHIL", MuhHesap.MUHKDVDAHIL)
                    AddParameter("@MUHKDVACIKLAMA", MuhHesap.MUHKDVACIKLAMA)
                    AddParameter("@MUHKDVACKKOPYA", MuhHesap.MUHKDVACKKOPYA)
                    AddParameter("@MUHKDVDOVKOPYA", MuhHesap.MUHKDVDOVKOPYA)
                    AddParameter("@MUHKDVDIGKOPYA", MuhHesap.MUHKDVDIGKOPYA)
                    AddParameter("@MUHKAPKOD", MuhHesap.MUHKAPKOD)
                    AddParameter("@MUHKAPACIKLAMA", MuhHesap.MUHKAPACIKLAMA)
                    AddParameter("@MUHKAPACKKOPYA", MuhHesap.MUHKAPACKKOPYA)
                    AddParameter("@MUHKAPDOVKOPYA", MuhHesap.MUHKAPDOVKOPYA)
                    AddParameter("@MUHKAPDIGKOPYA", MuhHesap.MUHKAPDIGKOPYA)
                    AddParameter("@MUHONCKOD", MuhHesap.MUHONCKOD)
                    AddParameter("@MUHUNVANI", MuhHesap.MUHUNVANI)
                    AddParameter("@MUHTCKIMLIKNO", MuhHesap.MUHTCKIMLIKNO)
                    AddParameter("@MUHVERGIDAIRE", MuhHesap.MUHVERGIDAIRE)
                    AddParameter("@MUHVERGIKIMLIKNO", MuhHesap.MUHVERGIKIMLIKNO)
                    AddParameter("@MUHULKEKODU", MuhHesap.MUHULKEKODU)
                    AddParameter("@MUHADRES1", MuhHesap.MUHADRES1)
                    AddParameter("@MUHADRES2", MuhHesap.MUHADRES2)
                    AddParameter("@MUHTELEFON", MuhHesap.MUHTELEFON)
                    AddParameter("@MUHEPOSTA", MuhHesap.MUHEPOSTA)
                    AddParameter("@MUHBRCBELTUR", MuhHesap.MUHBRCBELTUR)
                    AddParameter("@MUHALCBELTUR", MuhHesap.MUHALCBELTUR)
                    AddParameter("@MUHEKCHAR1", MuhHesap.MUHEKCHAR1)
                    AddParameter("@MUHEKCHAR2", MuhHesap.MUHEKCHAR2)
                    AddParameter("@MUHEKINT1", MuhHesap.MUHEKINT1)
                    AddParameter("@MUHEKINT2", MuhHesap.MUHEKINT2)
                    AddParameter("@MUHEKTUT1", c.DecimalToSting(MuhHesap.MUHEKTUT1))
                    AddParameter("@MUHEKTUT2", c.DecimalToSting(MuhHesap.MUHEKTUT2))
                    AddParameter("@MUHEKORAN1", c.DecimalToSting(MuhHesap.MUHEKORAN1))
                    AddParameter("@MUHEKORAN2", c.DecimalToSting(MuhHesap.MUHEKORAN2))
                    AddParameter("@MUHTEVKOD", MuhHesap.MUHTEVKOD)
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()

                    ' One log entry per account, with reference number 0 and the account code as
                    ' the key.
                    LOCK.SetSirketLog(Moduller.Muhasebe, KulKod, 0, MUHKOD, Obredex.Enums.Eta.SirlogKytTipi.Kart, Obredex.Enums.Eta.SirlogKonu.Kart)

                Next

                ' On success the table lock is released only after every account in the list
                ' has been written.
                LOCK.SetLockTable(Moduller.Muhasebe)

            Catch ex As Exception
                ' Clearing the shared command keeps half-built parameters from leaking into the
                ' caller's next statement; Throw then rethrows the original exception with its
                ' stack trace after the lock is released.
                Command.Parameters.Clear()
                LOCK.SetLockTable(Moduller.Muhasebe)
                Throw
            End Try
        End Sub


        ''' <summary>
        ''' One entry is returned for each voucher written, in input order, carrying the reference
        ''' number and document number that were actually stored, including any generated here.
        ''' </summary>
        Public Class IResult
            Public Property RefNo As Integer
            Public Property EvrakNo As String
        End Class

        ''' <summary>
        ''' For each voucher it validates the type and source, loads the type settings, picks or
        ''' reuses a reference number, picks a document number when none is given, writes the lines
        ''' while totalling debit and credit, refreshes each account used, and writes the header
        ''' with those totals. All vouchers share one module lock.
        ''' </summary>
        Public Function InsertMuhasebeFis(ByVal _MuhFis As List(Of MUHFIS)) As List(Of IResult)
            Dim LOCK As New Genel(Command)
            LOCK.GetLockTable(Moduller.Muhasebe)
            Try

                Dim Mizan As New Mizan(Command)

                Dim Reader As SqlDataReader = Nothing
                Dim c As New ElleVel.Obredex.Convert

                Dim IResultList As New List(Of IResult)

                For Each MuhFis In _MuhFis

                    Dim RefNo As Integer = MuhFis.MUHFISREFNO
                    Dim EvraKNo As String = MuhFis.MUHFISNO
                    Dim MuhasebeFisTip As Integer = MuhFis.MUHFISCINSI

                    ' Zero means "not given" for both the voucher type and the source module, and
                    ' either one stops the whole list with an exception.
                    If MuhasebeFisTip = 0 Then Throw New Exception("Fiş Tipi Belirtilmemiş ...")
                    If MuhFis.MUHFISKAYNAK = 0 Then Throw New Exception("Lütfen Modül Belirtiniz ...")

                    ' Loads the settings of this voucher type from the master database; the values
                    ' read below feed the line flags and the document numbering.
                    Dim MuhasebeParam As New ManageFisTip(Command, MuhasebeFisTip, Moduller.Muhasebe, MasterName)

                    Dim MuhasebeGenel As ElleVel.Obredex.Data.Eta.Models.MdlFisTip.MuhasebeGenel = MuhasebeParam.ParamFisTip.MuhasebeGenel
                    Dim Muhasebe As ElleVel.Obredex.Data.Eta.Models.MdlFisTip.Muhasebe = MuhasebeParam.ParamFisTip.Muhasebe

                    Dim MuhasebeFisTipTip As Integer = MuhasebeGenel.MUHGENFTTIP
                    Dim MuhasebeFisTipOzelFis As Integer = MuhasebeGenel.MUHGENFTOZELFIS
                    ' The type's KAYONC and OZELFIS settings are stamped onto every line, while
                    ' the header takes MUHFISKAYITONC and MUHFISOZELFLAG from the input voucher.
                    Dim MuhasebeFisTipKayitOnc As Integer = MuhasebeGenel.MUHGENFTKAYONC
                    Dim MuhasebeFisTipEvrak As Integer = Muhasebe.MUHFTEVRAKNO

                    ' A reference number of 0 means a new voucher and takes the next number from
                    ' the module counter. A non-zero number means the voucher is rewritten: its
                    ' old header and lines are deleted first, so the rows inserted below replace
                    ' them.
                    If RefNo = 0 Then
                        RefNo = LOCK.GetEtaRefNo(Moduller.Muhasebe)
                    Else
                        DeleteMuhasebeFis(RefNo)
                    End If
                    ' An empty document number is generated from the numbering setting of the
                    ' voucher type; a given number is stored unchanged.
                    If EvraKNo = "" Then EvraKNo = Genel.GetEtaEvrakNo(Moduller.Muhasebe, MuhasebeFisTipEvrak, Command)

                    ' Local-currency totals are rebuilt from the lines rather than taken from the
                    ' input, so the header always agrees with the lines written in this call.
                    Dim TOPLAM_BORC As Decimal = 0
                    Dim TOPLAM_ALACAK As Decimal = 0


                    ' With no lines the header is still written, with both totals at 0.
                    If MuhFis.MUHHARLIST.Count <> 0 Then

                        For Each MuhHar In MuhFis.MUHHARLIST
                            If Command.Parameters.Count <> 0 Then Command.Parameters.Clear()

                            ' Line currency code, currency type and cost centre fall back to the
                            ' header's values when empty; in VB a Nothing string also equals "",
                            ' so it falls back too. A line with "" and a header with "USD" stores
                            ' "USD".
                            Dim _DOVKOD As String = If(MuhHar.MUHHARDOVKOD = "", MuhFis.MUHFISDOVKOD, MuhHar.MUHHARDOVKOD)
                            Dim _DOVTUR As String = If(MuhHar.MUHHARDOVTUR = "", MuhFis.MUHFISDOVTUR, MuhHar.MUHHARDOVTUR)
                            Dim _MASMER As String = If(MuhHar.MUHHARMASMER = "", MuhFis.MUHFISMASMER, MuhHar.MUHHARMASMER)
                            Dim _BATIPI As Integer = MuhHar.MUHHARBATIPI

                            ' Type 1 adds to debit and type 2 to credit; any other value is
                            ' counted in neither total, but the line is still inserted. Lines (1,
                            ' 100), (2, 60), (2, 40) give debit 100 and credit 100.
                            TOPLAM_BORC += If(_BATIPI = 1, MuhHar.MUHHARTUTAR, 0)
                            TOPLAM_ALACAK += If(_BATIPI = 2, MuhHar.MUHHARTUTAR, 0)

                            ' Columns and placeholders are grouped in numbered threes that must
                            ' stay aligned position by position.
                            Command.CommandText = "
                            INSERT INTO " & Islemler.SirketName & "..MUHHAR(
                            /*1*/ MUHHARTAR,MUHHARREFNO,MUHHARSIRANO,
                            /*2*/ MUHHARMUHKOD,MUHHARACIKLAMA,MUHHARBATIPI,
                            /*3*/ MUHHARTUTAR,MUHHARDOVKOD,MUHHARDOVTUR,
                            /*4*/ MUHHARDOVTUTAR,MUHHARMASMER,MUHHAREVRAKNO,
                            /*5*/ MUHHAROZELKOD,MUHHARACIKLAMA1,MUHHARACIKLAMA2,
                            /*6*/ MUHHARACIKLAMA3,MUHHARMIKTUT,MUHHARNO,
                            /*7*/ MUHHARCINSI,MUHHARYEVNO,MUHHARKAYITONC,
                            /*8*/ MUHHAROZELFLAG,MUHHARKAYNAK,MUHHARMATATEFLAG,
                            /*9*/ MUHHAREKCHAR1,MUHHAREKCHAR2,MUHHAREKINT1,
                            /*10*/ MUHHAREKINT2,MUHHAREKDATE1,MUHHAREKDATE2,
                            /*11*/ MUHHAREKTUT1,MUHHAREKTUT2,MUHHAREKMIK1,
                            /*12*/ MUHHAREKMIK2,MUHHAREKDOVTUT1,MUHHAREKDOVTUT2,
                            /*13*/ MUHHAREKORAN1,MUHHAREKORAN2,MUHHARDOVKUR,
                            /*14*/ MUHHAREVRAKTAR,MUHHARTFRSFLAG,MUHHARVADESİ,
                            /*15*/ MUHHARVADEORAN,MUHHARVADETUTAR,MUHHARBELTUR) 
                            VALUES(
                            /*1*/ @MUHHARTAR,@MUHHARREFNO,@MUHHARSIRANO,
                            /*2*/ @MUHHARMUHKOD,@MUHHARACIKLAMA,@MUHHARBATIPI,
                            /*3*/ @MUHHARTUTAR,@MUHHARDOVKOD,@MUHHARDOVTUR,
                            /*4*/ @MUHHARDOVTUTAR,@MUHHARMASMER,@MUHHAREVRAKNO,
                            /*5*/ @MUHHAROZELKOD,@MUHHARACIKLAMA1,@MUHHARACIKLAMA2,
                            /*6*/ @MUHHARACIKLAMA3,@MUHHARMIKTUT,@MUHHARNO,
                            /*7*/ @MUHHARCINSI,@MUHHARYEVNO,@MUHHARKAYITONC,
                            /*8*/ @MUHHAROZELFLAG,@MUHHARKAYNAK,@MUHHARMATATEFLAG,
                            /*9*/ @MUHHAREKCHAR1,@MUHHAREKCHAR2,@MUHHAREKINT1,
                            /*10*/@MUHHAREKINT2,@MUHHAREKDATE1,@MUHHAREKDATE2,
                            /*11*/@MUHHAREKTUT1,@MUHHAREKTUT2,@MUHHAREKMIK1,
                            /*12*/@MUHHAREKMIK2,@MUHHAREKDOVTUT1,@MUHHAREKDOVTUT2,
                            /*13*/@MUHHAREKORAN1,@MUHHAREKORAN2,@MUHHARDOVKUR,
                            /*14*/@MUHHAREVRAKTAR,@MUHHARTFRSFLAG,@MUHHARVADESI,
                            /*15*/@MUHHARVADEORAN,@MUHHARVADETUTAR,@MUHHARBELTUR)"
                            ' Every line is dated with the header date MUHFISTAR, not a date of
                            ' its own.
                            AddParameter("@MUHHARTAR", c.DateToSting(MuhFis.MUHFISTAR))
                            ' Lines get the reference number chosen above, so new and rewritten
                            ' vouchers both keep header and lines linked.
                            AddParameter("@MUHHARREFNO", RefNo)
                            AddParameter("@MUHHARSIRANO", MuhHar.MUHHARSIRANO)
                            AddParameter("@MUHHARMUHKOD", MuhHar.MUHHARMUHKOD)
                            AddParameter("@MUHHARACIKLAMA", MuhHar.MUHHARACIKLAMA)
                            AddParameter("@MUHHARBATIPI", MuhHar.MUHHARBATIPI)
                            AddParameter("@MUHHARTUTAR", c.DecimalToSting(MuhHar.MUHHARTUTAR))
                            AddParameter("@MUHHARDOVKOD", _DOVKOD)
                            AddParameter("@MUHHARDOVTUR", _DOVTUR)
                            AddParameter("@MUHHARDOVTUTAR", c.DecimalToSting(MuhHar.MUHHARDOVTUTAR))
                            AddParameter("@MUHHARMASMER", _MASMER)
                            AddParameter("@MUHHAREVRAKNO", MuhHar.MUHHAREVRAKNO)
                            AddParameter("@MUHHAROZELKOD", MuhHar.MUHHAROZELKOD)
                            AddParameter("@MUHHARACIKLAMA1", MuhHar.MUHHARACIKLAMA1)
                            AddParameter("@MUHHARACIKLAMA2", MuhHar.MUHHARACIKLAMA2)
                            AddParameter("@MUHHARACIKLAMA3", MuhHar.MUHHARACIKLAMA3)
                            AddParameter("@MUHHARMIKTUT", c.DecimalToSting(MuhHar.MUHHARMIKTUT))
                            AddParameter("@MUHHARNO", MuhHar.MUHHARNO)
                            AddParameter("@MUHHARCINSI", MuhHar.MUHHARCINSI)
                            AddParameter("@MUHHARYEVNO", MuhHar.MUHHARYEVNO)
                            AddParameter("@MUHHARKAYITONC", MuhasebeFisTipKayitOnc)
                            AddParameter("@MUHHAROZELFLAG", MuhasebeFisTipOzelFis)
                            ' The source module comes from the header, so all lines of one voucher
                            ' carry the same source.
                            AddParameter("@MUHHARKAYNAK", MuhFis.MUHFISKAYNAK)
                            AddParameter("@MUHHARMATATEFLAG", MuhHar.MUHHARMATATEFLAG)
                            AddParameter("@MUHHAREKCHAR1", MuhHar.MUHHAREKCHAR1)
                            AddParameter("@MUHHAREKCHAR2", MuhHar.MUHHAREKCHAR2)
                            AddParameter("@MUHHAREKINT1", MuhHar.MUHHAREKINT1)
                            AddParameter("@MUHHAREKINT2", MuhHar.MUHHAREKINT2)
                            AddParameter("@MUHHAREKDATE1", c.DateToSting(MuhHar.MUHHAREKDATE1))
                            AddParameter("@MUHHAREKDATE2", c.DateToSting(MuhHar.MUHHAREKDATE2))
                            AddParameter("@MUHHAREKTUT1", c.DecimalToSting(MuhHar.MUHHAREKTUT1))
                            AddParameter("@MUHHAREKTUT2", c.DecimalToSting(MuhHar.MUHHAREKTUT2))
                            AddParameter("@MUHHAREKMIK1", c.DecimalToSting(MuhHar.MUHHAREKMIK1))
                            AddParameter("@MUHHAREKMIK2", c.DecimalToSting(MuhHar.MUHHAREKMIK2))
                            AddParameter("@MUHHAREKDOVTUT1", c.DecimalToSting(MuhHar.MUHHAREKDOVTUT1))
                            AddParameter("@MUHHAREKDOVTUT2", c.DecimalToSting(MuhHar.MUHHAREKDOVTUT2))
                            AddParameter("@MUHHAREKORAN1", c.DecimalToSting(MuhHar.MUHHAREKORAN1))
                            AddParameter("@MUHHAREKORAN2", c.DecimalToSting(MuhHar.MUHHAREKORAN2))
                            AddParameter("@MUHHARDOVKUR", c.DecimalToSting(MuhHar.MUHHARDOVKUR))
                            AddParameter("@MUHHAREVRAKTAR", c.DateToSting(MuhHar.MUHHAREVRAKTAR))
                            AddParameter("@MUHHARTFRSFLAG", MuhHar.MUHHARTFRSFLAG)
                            AddParameter("@MUHHARVADESI", c.DateToSting(MuhHar.MUHHARVADESİ))
                            AddParameter("@MUHHARVADEORAN", c.DecimalToSting(MuhHar.MUHHARVADEORAN))
                            AddParameter("@MUHHARVADETUTAR", c.DecimalToSting(MuhHar.MUHHARVADETUTAR))
                            AddParameter("@MUHHARBELTUR", MuhHar.MUHHARBELTUR)
                            Command.ExecuteNonQuery()
                        Next
                    End If

                    ' Drops the last line's parameters so the header insert starts from an empty
                    ' collection, including when no lines were written.
                    If Command.Parameters.Count <> 0 Then Command.Parameters.Clear()

                    ' Each account the lines name is refreshed once, with its parent levels.
                    For Each MuhKod As String In MuhFis.MUHHARLIST.Select(Function(x) x.MUHHARMUHKOD).Distinct()
                        ' Runs after every line is inserted and before the header insert, so the
                        ' new lines are already in MUHHAR. Lines on accounts 100, 100 and 320 give
                        ' two calls. The header statement sets its own CommandText afterwards, so
                        ' it does not depend on what these calls leave in the shared command.
                        Mizan.Muhasebe(MuhKod)
                    Next

                    Command.CommandText = "
INSERT INTO " & Islemler.SirketName & "..MUHFIS(
/*1*/ MUHFISTAR,MUHFISNO,MUHFISCINSI,
/*2*/ MUHFISYEVNO,MUHFISREFNO,MUHFISKAYITONC,
/*3*/ MUHFISBORCTOP,MUHFISALACAKTOP,MUHFISDOVBORCTOP,
/*4*/ MUHFISDOVALACAKTOP,MUHFISMASMER,MUHFISOZELKOD1,
/*5*/ MUHFISOZELKOD2,MUHFISOZELKOD3,MUHFISOZELFLAG,
/*6*/ MUHFISKAYNAK,MUHFISBASFLAG,MUHFISMATATEFLAG,
/*7*/ MUHFISHAZKOD,MUHFISHAZTAR,MUHFISHAZNOT,
/*8*/ MUHFISKONTKOD,MUHFISKONTTAR,MUHFISKONTNOT,
/*9*/ MUHFISONAYKOD,MUHFISONAYTAR,MUHFISONAYNOT,
/*10*/MUHFISSEVNO,MUHFISISYKOD,MUHFISDOVTAR,
/*11*/MUHFISDOVKOD,MUHFISDOVTUR,MUHFISDOVKUR,
/*12*/MUHFISKASDOVTOP,MUHFISTRNTAR,MUHFISTRNREFNO,
/*13*/MUHFISTRNTIPI,MUHFISTFRSFLAG,MUHFISBELTUR,
/*14*/MUHFISEKCHAR1,MUHFISEKCHAR2,MUHFISEKINT1,
/*15*/MUHFISEKINT2,MUHFISEKTUT1,MUHFISEKTUT2,
/*16*/MUHFISEDURUM,MUHFISSAAT,MUHFISEKCHAR3,
/*17*/MUHFISEKCHAR4,MUHFISEKCHAR5) 
VALUES(
/*1*/ @MUHFISTAR,@MUHFISNO,@MUHFISCINSI,
/*2*/ @MUHFISYEVNO,@MUHFISREFNO,@MUHFISKAYITONC,
/*3*/ @MUHFISBORCTOP,@MUHFISALACAKTOP,@MUHFISDOVBORCTOP,
/*4*/ @MUHFISDOVALACAKTOP,@MUHFISMASMER,@MUHFISOZELKOD1,
/*5*/ @MUHFISOZELKOD2,@MUHFISOZELKOD3,@MUHFISOZELFLAG,
/*6*/ @MUHFISKAYNAK,@MUHFISBASFLAG,@MUHFISMATATEFLAG,
/*7*/ @MUHFISHAZKOD,@MUHFISHAZTAR,@MUHFISHAZNOT,
/*8*/ @MUHFISKONTKOD,@MUHFISKONTTAR,@MUHFISKONTNOT,
/*9*/ @MUHFISONAYKOD,@MUHFISONAYTAR,@MUHFISONAYNOT,
/*10*/@MUHFISSEVNO,@MUHFISISYKOD,@MUHFISDOVTAR,
/*11*/@MUHFISDOVKOD,@MUHFISDOVTUR,@MUHFISDOVKUR,
/*12*/@MUHFISKASDOVTOP,@MUHFISTRNTAR,@MUHFISTRNREFNO,
/*13*/@MUHFISTRNTIPI,@MUHFISTFRSFLAG,@MUHFISBELTUR,
/*14*/@MUHFISEKCHAR1,@MUHFISEKCHAR2,@MUHFISEKINT1,
/*15*/@MUHFISEKINT2,@MUHFISEKTUT1,@MUHFISEKTUT2,
/*16*/@MUHFISEDURUM,@MUHFISSAAT,@MUHFISEKCHAR3,
/*17*/@MUHFISEKCHAR4,@MUHFISEKCHAR5)"
                    ' The header date is the same value that was written into every line above.
                    AddParameter("@MUHFISTAR", c.DateToSting(MuhFis.MUHFISTAR))
                    AddParameter("@MUHFISNO", EvraKNo)
                    AddParameter("@MUHFISCINSI", MuhFis.MUHFISCINSI)
                    AddParameter("@MUHFISYEVNO", MuhFis.MUHFISYEVNO)
                    AddParameter("@MUHFISREFNO", RefNo)
                    AddParameter("@MUHFISKAYITONC", MuhFis.MUHFISKAYITONC)
                    ' Debit and credit totals are the sums built from the lines; the currency
                    ' totals just below are taken from the input unchanged.
                    AddParameter("@MUHFISBORCTOP", c.DecimalToSting(TOPLAM_BORC))
                    AddParameter("@MUHFISALACAKTOP", c.DecimalToSting(TOPLAM_ALACAK))
                    AddParameter("@MUHFISDOVBORCTOP", c.DecimalToSting(MuhFis.MUHFISDOVBORCTOP))
                    AddParameter("@MUHFISDOVALACAKTOP", c.DecimalToSting(MuhFis.MUHFISDOVALACAKTOP))
                    AddParameter("@MUHFISMASMER", MuhFis.MUHFISMASMER)
                    AddParameter("@MUHFISOZELKOD1", MuhFis.MUHFISOZELKOD1)
                    AddParameter("@MUHFISOZELKOD2", MuhFis.MUHFISOZELKOD2)
                    AddParameter("@MUHFISOZELKOD3", MuhFis.MUHFISOZELKOD3)
                    AddParameter("@MUHFISOZELFLAG", MuhFis.MUHFISOZELFLAG)
                    AddParameter("@MUHFISKAYNAK", MuhFis.MUHFISKAYNAK)
                    AddParameter("@MUHFISBASFLAG", MuhFis.MUHFISBASFLAG)
                    AddParameter("@MUHFISMATATEFLAG", MuhFis.MUHFISMATATEFLAG)
                    AddParameter("@MUHFISHAZKOD", MuhFis.MUHFISHAZKOD)
                    AddParameter("@MUHFISHAZTAR", c.DateToSting(MuhFis.MUHFISHAZTAR))
                    AddParameter("@MUHFISHAZNOT", MuhFis.MUHFISHAZNOT)
                    AddParameter("@MUHFISKONTKOD", MuhFis.MUHFISKONTKOD)
                    AddParameter("@MUHFISKONTTAR", c.DateToSting(MuhFis.MUHFISKONTTAR))
                    AddParameter("@MUHFISKONTNOT", MuhFis.MUHFISKONTNOT)
                    AddParameter("@MUHFISONAYKOD", MuhFis.MUHFISONAYKOD)
                    AddParameter("@MUHFISONAYTAR", c.DateToSting(MuhFis.MUHFISONAYTAR))
                    AddParameter("@MUHFISONAYNOT", MuhFis.MUHFISONAYNOT)
                    AddParameter("@MUHFISSEVNO", MuhFis.MUHFISSEVNO)
                    AddParameter("@MUHFISISYKOD", MuhFis.MUHFISISYKOD)
                    AddParameter("@MUHFISDOVTAR", c.DateToSting(MuhFis.MUHFISDOVTAR))
                    AddParameter("@MUHFISDOVKOD", MuhFis.MUHFISDOVKOD)
                    AddParameter("@MUHFISDOVTUR", MuhFis.MUHFISDOVTUR)
                    AddParameter("@MUHFISDOVKUR", c.DecimalToSting(MuhFis.MUHFISDOVKUR))
                    AddParameter("@MUHFISKASDOVTOP", c.DecimalToSting(MuhFis.MUHFISKASDOVTOP))
                    AddParameter("@MUHFISTRNTAR", c.DateToSting(MuhFis.MUHFISTRNTAR))
                    AddParameter("@MUHFISTRNREFNO", MuhFis.MUHFISTRNREFNO)
                    AddParameter("@MUHFISTRNTIPI", MuhFis.MUHFISTRNTIPI)
                    AddParameter("@MUHFISTFRSFLAG", MuhFis.MUHFISTFRSFLAG)
                    AddParameter("@MUHFISBELTUR", MuhFis.MUHFISBELTUR)
                    AddParameter("@MUHFISEKCHAR1", MuhFis.MUHFISEKCHAR1)
                    AddParameter("@MUHFISEKCHAR2", MuhFis.MUHFISEKCHAR2)
                    AddParameter("@MUHFISEKINT1", MuhFis.MUHFISEKINT1)
                    AddParameter("@MUHFISEKINT2", MuhFis.MUHFISEKINT2)
                    AddParameter("@MUHFISEKTUT1", c.DecimalToSting(MuhFis.MUHFISEKTUT1))
                    AddParameter("@MUHFISEKTUT2", c.DecimalToSting(MuhFis.MUHFISEKTUT2))
                    AddParameter("@MUHFISEDURUM", MuhFis.MUHFISEDURUM)
                    AddParameter("@MUHFISSAAT", MuhFis.MUHFISSAAT)
                    AddParameter("@MUHFISEKCHAR3", MuhFis.MUHFISEKCHAR3)
                    AddParameter("@MUHFISEKCHAR4", MuhFis.MUHFISEKCHAR4)
                    AddParameter("@MUHFISEKCHAR5", MuhFis.MUHFISEKCHAR5)
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()

                    ' The counter moves only when a number was taken from it: if it handed out 57,
                    ' it is set to 58. A rewritten voucher keeps its own number and leaves the
                    ' counter as it was.
                    If MuhFis.MUHFISREFNO = 0 Then LOCK.SetEtaRefNo(Moduller.Muhasebe, RefNo + 1)

                    ' Voucher log entries use the reference number as the key and leave the
                    ' account code empty.
                    LOCK.SetSirketLog(Moduller.Muhasebe, KulKod, RefNo, "", Obredex.Enums.Eta.SirlogKytTipi.Fis, Obredex.Enums.Eta.SirlogKonu.Fis)

                    IResultList.Add(New IResult With {.RefNo = RefNo, .EvrakNo = EvraKNo})

                Next

                ' On success the lock is released only after every voucher in the list has been
                ' written.
                LOCK.SetLockTable(Moduller.Muhasebe)

                ' The result is returned only after the lock has been released.
                Return IResultList

            Catch ex As Exception
                ' Vouchers finished before the failure stay written; the parameters are cleared,
                ' the lock is released and the original exception is rethrown.
                Command.Parameters.Clear()
                LOCK.SetLockTable(Moduller.Muhasebe)
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Finds a document type code in three steps: a row in MUHBELISLEMTIP matching the module
        ''' and operation type, then a row in MUHBELTURU matching the module and voucher type, then
        ''' the module's row with voucher type 0 as the default. With ISLEMTIP 3 and FISTIP 5, a
        ''' module that only has a type-0 row gets that row's code. It returns "" when nothing
        ''' matches.
        ''' </summary>
        Public Function BelgeTur(ByVal ISLEMTIP As Integer, ByVal FISTIP As Integer, ByVal MODUL As Moduller) As String
            Dim Kod As String
            Try
                ' The connection is opened here again rather than relying only on the constructor
                ' having opened it.
                If Command.Connection.State <> ConnectionState.Open Then Command.Connection.Open()
                ' The three values are placed into the SQL text as numbers, with the Moduller
                ' value written as its numeric value, so this statement uses no command
                ' parameters.
                Command.CommandText = "declare @ISLEMTIP INT,@FISTIP INT,@MODUL INT,@BELGETUR VARCHAR(40)
SET @ISLEMTIP=" & ISLEMTIP & "
SET @FISTIP=" & FISTIP & "
SET @MODUL=" & MODUL & "
SET @BELGETUR=ISNULL((select TOP 1 MBITBELGETURU from " & MasterName & "..MUHBELISLEMTIP WITH(NOLOCK) WHERE MBITMODULNO=@MODUL AND MBITISLEMTIP=@ISLEMTIP),'')
IF @BELGETUR='' BEGIN
SET @BELGETUR=ISNULL((SELECT TOP 1 MUHBELKOD FROM " & MasterName & "..MUHBELTURU WITH(NOLOCK) WHERE MUHBELMODULNO=@MODUL AND MUHBELFISTIP=@FISTIP),'')
END
IF @BELGETUR='' BEGIN
SET @BELGETUR=ISNULL((SELECT TOP 1 MUHBELKOD FROM " & MasterName & "..MUHBELTURU WITH(NOLOCK) WHERE MUHBELMODULNO=@MODUL AND MUHBELFISTIP=0),'')
END
SELECT ISNULL(@BELGETUR,'') AS BELGETUR"
                ' ExecuteScalar returns the single BELGETUR column from the final SELECT; the
                ' ISNULL calls keep it from being NULL.
                Kod = Command.ExecuteScalar
            Catch ex As Exception
                ' Unlike the other methods, an error here is shown through Msg and not rethrown,
                ' and Kod is then still unassigned, so the caller gets Nothing instead of the ""
                ' returned when no code exists.
                Msg.Hata(ex)
            End Try
            Return Kod
        End Function

        ''' <summary>
        ''' Deletes an account card only when Control.Muhasebe(MuhKod) is True and no voucher line
        ''' uses the code. Both refusals return normally without an exception.
        ''' </summary>
        Public Sub DeleteMuhasebe(ByVal MuhKod As String)
            Try
                Dim Control As New Controls(Command)
                If Control.Muhasebe(MuhKod) = False Then Exit Sub

                If Command.Parameters.Count <> 0 Then Command.Parameters.Clear()
                AddParameter("@MUHKOD", MuhKod)

                ' Counts every voucher line that posts to this account; any line at all is enough
                ' to block the deletion.
                Command.CommandText = "select COUNT(*) FROM " & Islemler.SirketName & "..MUHHAR WITH(NOLOCK) WHERE MUHHARMUHKOD=@MUHKOD"
                ' A count of 1 already refuses: a message is shown, parameters are cleared and the
                ' method returns without deleting, so callers cannot detect the refusal through an
                ' exception.
                If Command.ExecuteScalar <> 0 Then
                    Command.Parameters.Clear()
                    Msg.Mesaj("Hareket Görmüş Muhasebe Hesabı Üzerinde Silme İşlemi Yapılamaz ...", True)
                    Exit Sub
                End If

                ' Reuses the @MUHKOD parameter added above, which is why the parameters are
                ' cleared only after this statement.
                Command.CommandText = "Delete from " & Islemler.SirketName & "..MUHHESAP WHERE MUHKOD=@MUHKOD"
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
            Catch ex As Exception
                ' The Catch only rethrows; unlike the insert methods it neither clears parameters
                ' nor releases any lock, since this method takes none.
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Removes a voucher header and its lines by reference number, then refreshes each account
        ''' the lines used. The account codes are read before the lines are deleted, because they
        ''' cannot be found afterwards, and the refresh runs after the delete so it sees the lines
        ''' gone. A number with no rows deletes nothing and refreshes nothing.
        ''' </summary>
        Public Sub DeleteMuhasebeFis(ByVal RefNo As Integer)
            Try
                ' The reference number goes into the SQL text as a quoted literal, which SQL
                ' Server converts for the comparison; no command parameters are used.
                Command.CommandText = "delete from " & Islemler.SirketName & "..MUHFIS WHERE MUHFISREFNO='" & RefNo & "'"
                Command.ExecuteNonQuery()

                Dim DT As New DataTable
                ' GROUP BY returns each account code once, so an account on several lines is
                ' refreshed only once below.
                Command.CommandText = "select MUHHARMUHKOD FROM " & Islemler.SirketName & "..MUHHAR WITH(NOLOCK) WHERE MUHHARREFNO='" & RefNo & "' GROUP BY MUHHARMUHKOD"
                ' Fill leaves an already open connection open, so the command keeps working for
                ' the statements that follow.
                Dim da As New SqlDataAdapter(Command)
                da.Fill(DT)
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..MUHHAR WHERE MUHHARREFNO='" & RefNo & "'"
                Command.ExecuteNonQuery()

                Dim Mizan As New Mizan(Command)

                For i As Integer = 0 To DT.Rows.Count - 1
                    ' Codes are trimmed before use, so any trailing blanks stored with them do not
                    ' reach Mizan.Muhasebe.
                    Dim _MuhKod As String = DT(i)(0).ToString.Trim
                    Mizan.Muhasebe(_MuhKod)
                Next
            Catch ex As Exception
                ' The Catch only rethrows; header rows already deleted before a failure are not
                ' restored here.
                Throw
            End Try
        End Sub

    End Class
End Namespace
