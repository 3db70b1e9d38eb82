' Reads and writes purchase requests (SATTALEP) and purchase cards (SATKART), along with each
' card's address, accounting-control, identity and supply rows. All of this goes through the
' single SqlCommand given to a constructor. Every data method except GetAktiviteKayit, which takes
' its own command, reuses that command: it clears the parameters, sets new CommandText, binds
' values through AddParam as @prm0, @prm1 and so on, and executes. CreateTalep numbers, inserts or
' updates requests and writes their activity rows, and CopyTalep feeds a modified copy of a stored
' request back through CreateTalep. SelectPotansiyel reads cards with their child lists,
' InsertPotansiyel replaces cards under a table lock, and DeletePotansiyel removes a card with its
' related rows.
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Enums.Eta
Imports ElleVel.Obredex.Editors.StackTraceExtension

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Holds one command on an open connection, plus the user code and the activity writer given at
    ''' construction. SirketName, set by the five-argument constructor, is the catalog put in front
    ''' of most table names. The first CreateTalep overload and GetAktiviteKayit take the catalog as
    ''' an argument instead, and DeleteAktivite uses Islemler.SirketName.
    ''' </summary>
    Public Class ManegeSatinalma
        Inherits ModelSatinalmaGrup
        ''' <summary>
        ''' The single command every statement in this class runs on. Each step overwrites its
        ''' CommandText and Parameters, so after any call returns they hold whatever the last step
        ''' left and should not be relied on.
        ''' </summary>
        Dim Command As SqlCommand
        Dim MasterName As String
        ''' <summary>
        ''' User code written to SATAKTKULKOD by GetAktiviteKayit and passed to SetSirketLog for
        ''' each card InsertPotansiyel saves.
        ''' </summary>
        Dim KulKod As String
        ''' <summary>
        ''' Set to True by CopyTalep just before it hands the copied request to CreateTalep.
        ''' </summary>
        Dim boolCopyTalep As Boolean = False
        Dim Msg As New Editors.Messages
        ''' <summary>
        ''' Converter whose DecimalToSting and DateToSting turn decimal and date fields into the
        ''' text that AddParam binds for requests and accounting controls.
        ''' </summary>
        Dim Con As New Convert
        ''' <summary>
        ''' Builds SQL text for request activity rows. CreateTalep sets what its GetAktiviteKayit
        ''' returns as CommandText and runs it on the shared command.
        ''' </summary>
        Dim Aktivite As Satinalma.ISatinAlma
        ''' <summary>
        ''' Use this form only when SirketName is provided some other way, because most methods put
        ''' it in front of their table names.
        ''' </summary>
        Sub New(ByVal _Command As SqlCommand, _MasterName As String, _KulKod As String, _Aktivite As Satinalma.ISatinAlma)
            Hazirla(_Command, _MasterName, _KulKod, _Aktivite)
        End Sub
        ''' <summary>
        ''' Same setup plus the catalog name. With a catalog named X, for example, the card lookups
        ''' read X..SATKART.
        ''' </summary>
        Sub New(ByVal _Command As SqlCommand, _MasterName As String, _KulKod As String, _Aktivite As Satinalma.ISatinAlma, _SirketName As String)
            Hazirla(_Command, _MasterName, _KulKod, _Aktivite)
            SirketName = _SirketName
        End Sub

        ''' <summary>
        ''' Fails at once if the connection has no connection string, and opens the connection
        ''' unless its state is already Open. Nothing in this class closes it again, so every later
        ''' ExecuteScalar, ExecuteReader and Fill finds it open unless the caller closes it.
        ''' </summary>
        Private Sub Hazirla(_Command As SqlCommand, _MasterName As String, _KulKod As String, _Aktivite As Satinalma.ISatinAlma)
            Command = _Command
            If Command.Connection.ConnectionString = "" Then Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            If Command.Connection.State = ConnectionState.Open Then
            Else
                Command.Connection.Open()
            End If
            MasterName = _MasterName
            KulKod = _KulKod
            Aktivite = _Aktivite
        End Sub

        Private Function AddParam(ByVal value As Object) As String
            Return AddParam(Command, value)
        End Function

        Private Function AddParam(ByVal komut As SqlCommand, ByVal value As Object) As String
            Dim name As String = "@prm" & komut.Parameters.Count
            ' CStr turns every value into text, so each parameter is sent as a string and SQL
            ' Server converts it to the column's type. A value whose CStr is Nothing is bound as
            ' an empty string rather than as NULL.
            komut.Parameters.AddWithValue(name, If(CStr(value), String.Empty))
            Return name
        End Function
        ''' <summary>
        ''' Handles the requests one after another. For each, it fills in any blank document or
        ''' tracking number, then inserts the request when TALID is 0 or updates the row with that
        ''' TALID. It returns one TalepIResult per request, in input order. The loop opens no
        ''' transaction, so requests saved before a failing one stay written when the exception
        ''' propagates.
        ''' </summary>
        Public Function CreateTalep(ByVal _catalog As String, _tALEP As List(Of ModelSatinalmaGrup.TALEP)) As List(Of TalepIResult)
            Try
                Dim dr As SqlDataReader = Nothing
                Dim Tarih As String = ""
                Dim TalId As Integer = 0
                Dim lsResult As New List(Of TalepIResult)
                For Each ta In _tALEP
                    ' Year 1 is an unset DateTime and year 1900 is SQL Server's zero date; both
                    ' are treated as no date, and the current time is stored instead.
                    If ta.TALTAR.Year = 1900 Or ta.TALTAR.Year = 1 Then
                        Tarih = Now.ToString("yyyyMMdd HH:mm")
                    Else
                        Tarih = ta.TALTAR.ToString("yyyyMMdd HH:mm")
                    End If

                    ' Checked per item, so a blank stock code stops the run only after earlier
                    ' items have already been inserted or updated.
                    If ta.TALSTKKOD = "" Then
                        Throw New Exception("Lütfen Ürün Kodu Belirtiniz ...")
                    End If

                    TalId = ta.TALID
                    ' Numbers already on the item are kept as they are; only blank ones are
                    ' generated by the queries below.
                    Dim EvrakNo As String = ta.TALNO.ToString.Trim
                    Dim TalKayitTakipNo As String = ta.TALTAKIPNO.ToString.Trim
                    Dim OnTaki As String = ""
                    If IsNothing(ta.TALKAYNAKID) Then ta.TALKAYNAKID = 0
                    ' A missing pre-card code also blanks its title, so the ToString.Trim calls on
                    ' both fields in the SQL below never run on Nothing. A missing source id was
                    ' defaulted to 0 just above for the same reason.
                    If ta.TALONCARKOD Is Nothing Then
                        ta.TALONCARKOD = ""
                        ta.TALONCARUNVAN = ""
                    End If
                    ' Substring(2, 2) of the four-digit current year keeps its last two digits,
                    ' which become the prefix of both generated numbers.
                    OnTaki += Year(Now).ToString.Substring(2, 2)
                    If EvrakNo = "" Then
                        ' The next document number is the prefix followed by a six-digit,
                        ' zero-padded counter. Only TALNO values exactly eight characters long
                        ' that start with the prefix are considered; their digits from position 3
                        ' are taken and the maximum is increased by one. If the highest such value
                        ' ends in 000041, the result ends in 000042; with no matching rows, ISNULL
                        ' gives 0 and the result ends in 000001. MAX works on the text, which
                        ' matches numeric order only because the counters have a fixed width.
                        Command.CommandText = "declare @ONTAKI  VARCHAR(10),@HANEBOY INT,@NO INT
SET @ONTAKI ='" & OnTaki & "'
SET @HANEBOY=6
SELECT @NO=ISNULL(MAX(SUBSTRING(TALNO,3,LEN(TALNO)-2)),0)+1 FROM " & _catalog & "..SATTALEP WITH(NOLOCK) WHERE TALNO LIKE @ONTAKI +'%' 
AND LEN(TALNO)=@HANEBOY + LEN(@ONTAKI)
SELECT @ONTAKI+REPLICATE('0',@HANEBOY-LEN(@NO)) + CAST(@NO AS VARCHAR) AS EVRAKNO"
                        ' The numbering query binds no parameters, so parameters left on the
                        ' command by the previous item do not affect it.
                        EvrakNo = Command.ExecuteScalar.ToString.Trim
                    End If
                    If TalKayitTakipNo = "" Then
                        ' Same scheme, with SAT, the two year digits and a dash forming a
                        ' six-character prefix. The counter therefore starts at character 7, and
                        ' matching tracking numbers are exactly twelve characters long, e.g. that
                        ' prefix followed by 000001 for the first one.
                        Command.CommandText = "declare @ONTAKI  VARCHAR(10),@HANEBOY INT,@NO INT
SET @ONTAKI ='SAT" & OnTaki & "-'
SET @HANEBOY=6
SELECT @NO=ISNULL(MAX(SUBSTRING(TALTAKIPNO,7,LEN(TALTAKIPNO)-2)),0)+1 FROM " & _catalog & "..SATTALEP WITH(NOLOCK) WHERE TALTAKIPNO LIKE @ONTAKI +'%' 
AND LEN(TALTAKIPNO)=@HANEBOY + LEN(@ONTAKI)
SELECT @ONTAKI+REPLICATE('0',@HANEBOY-LEN(@NO)) + CAST(@NO AS VARCHAR) AS EVRAKNO"
                        TalKayitTakipNo = Command.ExecuteScalar.ToString.Trim
                    End If
                    ' A TALID of 0 marks a new request; any other value points at an existing
                    ' SATTALEP row to overwrite.
                    If TalId = 0 Then
                        ' Clearing restarts the parameter names at @prm0, so the long INSERT's
                        ' names line up with the order of its values.
                        Command.Parameters.Clear()
                        ' Each value is bound through AddParam in the same order as the column
                        ' list, and SELECT scope_identity() in the same batch returns the new
                        ' TALID. For quantities and price, a comma is swapped for a dot, so a
                        ' value rendered as 12,5 is sent as 12.5; an empty rendering is sent as 0.
                        Command.CommandText = "INSERT INTO " & _catalog & "..SATTALEP([TALNO],[TALTAR],[TALTALEPTAR],
[TALTALEPEDEN],[TALBIRIMAMIRI],[TALKODTIP],[TALSTKKOD],[TALSTKCINS],[TALSTKBRM],[TALMIKTAR],[TALSTKBRM2],[TALMIKTAR2],[TALFIYAT],[TALDOVTUR],
[TALDEPO],[TALCARKOD],[TALCARUNVAN],[TALACIKLAMA],[TALKAYNAK],[TALKAYNAKID],TALMLZMATERYAL,TALMLZSEKLI,TALMLZOZKUTLE,
TALEBT0,TALEBT1,TALEBT2,TALEBT3,TALTOPBRMAGR,TALTOPAGR,TALONCARKOD,TALONCARUNVAN,TALONCARTIP,TALACIKLAMA1,TALACIKLAMA2,TALACIKLAMA3,TALOZKOD1,TALSATONTAR,TALSIRKET,TALMLZMARKA,TALMLZKALITE,TALMLZMEKANIK,TALTAKIPNO,TALDEPARTMAN,TALESKIID)
VALUES(" & AddParam(EvrakNo) & "," & AddParam(Tarih) & ",
" & AddParam(ta.TALTALEPTAR.ToString("yyyyMMdd HH:mm")) & "," & AddParam(ta.TALTALEPEDEN.Trim) & ",
" & AddParam(ta.TALBIRIMAMIRI.Trim) & "," & AddParam(ta.TALKODTIP) & "," & AddParam(ta.TALSTKKOD.Trim) & "," & AddParam(ta.TALSTKCINS.Trim) & ",
" & AddParam(ta.TALSTKBRM.Trim) & "," & AddParam(If(ta.TALMIKTAR.ToString = Nothing, 0, Replace(ta.TALMIKTAR, ",", "."))) & ",
" & AddParam(ta.TALSTKBRM2.Trim) & "," & AddParam(If(ta.TALMIKTAR2.ToString = Nothing, 0, Replace(ta.TALMIKTAR2, ",", "."))) & ",
" & AddParam(If(ta.TALFIYAT.ToString = Nothing, 0, Replace(ta.TALFIYAT, ",", "."))) & "," & AddParam(ta.TALDOVTUR.Trim) & ",
" & AddParam(ta.TALDEPO.Trim) & "," & AddParam(ta.TALCARKOD.Trim) & "," & AddParam(ta.TALCARUNVAN.Trim) & "," & AddParam(ta.TALACIKLAMA.Trim) & ",
" & AddParam(ta.TALKAYNAK) & "," & AddParam(ta.TALKAYNAKID) & "," & AddParam(ta.TALMLZMATERYAL.Trim) & "," & AddParam(ta.TALMLZSEKLI) & ",
" & AddParam(Con.DecimalToSting(ta.TALMLZOZKUTLE)) & "," & AddParam(Con.DecimalToSting(ta.TALEBT0)) & ",
" & AddParam(Con.DecimalToSting(ta.TALEBT1)) & "," & AddParam(Con.DecimalToSting(ta.TALEBT2)) & "," & AddParam(Con.DecimalToSting(ta.TALEBT3)) & ",
" & AddParam(Con.DecimalToSting(ta.TALTOPBRMAGR)) & "," & AddParam(Con.DecimalToSting(ta.TALTOPAGR)) & ",
" & AddParam(ta.TALONCARKOD.ToString.Trim) & "," & AddParam(ta.TALONCARUNVAN.ToString.Trim) & "," & AddParam(ta.TALONCARTIP.ToString.Trim) & ",
" & AddParam(ta.TALACIKLAMA1.ToString.Trim) & ",
" & AddParam(ta.TALACIKLAMA2.ToString.Trim) & "," & AddParam(ta.TALACIKLAMA3.ToString.Trim) & "," & AddParam(ta.TALOZKOD1.ToString.Trim) & ",
" & AddParam(ta.TALSATONTAR.ToString("yyyyMMdd HH:mm")) & "," & AddParam(ta.TALSIRKET) & ",
" & AddParam(ta.TALMLZMARKA) & "," & AddParam(ta.TALMLZKALITE) & "," & AddParam(ta.TALMLZMEKANIK) & "," & AddParam(TalKayitTakipNo) & "," & AddParam(ta.TALDEPARTMAN) & "," & AddParam(ta.TALESKIID) & ")
SELECT scope_identity()"
                        ' scope_identity comes back from SQL Server as a decimal and is narrowed
                        ' to Integer here. That id is then used for the activity rows and the
                        ' result entry.
                        TalId = Command.ExecuteScalar

                        ' The activity writer only returns SQL text; it runs here on the shared
                        ' command with the new id, recording the item's TALDURUM status as the
                        ' first activity.
                        Command.CommandText = Aktivite.GetAktiviteKayit(_catalog, 0, 0, TalId, "", "", "", ta.TALDURUM)
                        Command.ExecuteNonQuery()

                        ' Requests whose source is the Teklif module get a second activity row
                        ' marking them as approved, with the user name at the start of its text.
                        If ta.TALKAYNAK = ElleVel.Obredex.Enums.Moduller.Teklif Then
                            Command.CommandText = Aktivite.GetAktiviteKayit(_catalog, 0, 0, TalId, "", KulAdi & " Tarafından Talep Onaylandı.", "", SatinAlmaTalepleri.TalepOnaylandi)
                            Command.ExecuteNonQuery()
                        End If
                    Else
                        Command.Parameters.Clear()
                        ' Rewrites the same fields as the INSERT except TALSIRKET and TALESKIID,
                        ' which keep their stored values. TALNO and TALTAKIPNO are written back as
                        ' well, so a number generated above for a blank field replaces the stored
                        ' one. No activity row is written on this path.
                        Command.CommandText = "UPDATE " & _catalog & "..SATTALEP SET
[TALNO]=" & AddParam(EvrakNo) & ",[TALTAR]=" & AddParam(Tarih) & ",
[TALTALEPTAR]=" & AddParam(ta.TALTALEPTAR.ToString("yyyyMMdd HH:mm")) & ",
[TALTALEPEDEN]=" & AddParam(ta.TALTALEPEDEN.Trim) & ",
[TALBIRIMAMIRI]=" & AddParam(ta.TALBIRIMAMIRI.Trim) & ",[TALKODTIP]=" & AddParam(ta.TALKODTIP) & ",
[TALSTKKOD]=" & AddParam(ta.TALSTKKOD.Trim) & ",[TALSTKCINS]=" & AddParam(ta.TALSTKCINS.Trim) & ",
[TALSTKBRM]=" & AddParam(ta.TALSTKBRM.Trim) & ",[TALMIKTAR]=" & AddParam(If(ta.TALMIKTAR.ToString = Nothing, 0, Replace(ta.TALMIKTAR, ",", "."))) & ",
[TALFIYAT]=" & AddParam(If(ta.TALFIYAT.ToString = Nothing, 0, Replace(ta.TALFIYAT, ",", "."))) & ",
[TALSTKBRM2]=" & AddParam(ta.TALSTKBRM2.Trim) & ",[TALMIKTAR2]=" & AddParam(If(ta.TALMIKTAR2.ToString = Nothing, 0, Replace(ta.TALMIKTAR2, ",", "."))) & ",
[TALDOVTUR]=" & AddParam(ta.TALDOVTUR.Trim) & ",
[TALDEPO]=" & AddParam(ta.TALDEPO.Trim) & ",[TALCARKOD]=" & AddParam(ta.TALCARKOD.Trim) & ",
[TALCARUNVAN]=" & AddParam(ta.TALCARUNVAN.Trim) & ",[TALACIKLAMA]=" & AddParam(ta.TALACIKLAMA.Trim) & ",
[TALKAYNAK]=" & AddParam(ta.TALKAYNAK) & ",[TALKAYNAKID]=" & AddParam(ta.TALKAYNAKID) & ",
TALMLZMATERYAL=" & AddParam(ta.TALMLZMATERYAL.Trim) & ",TALMLZSEKLI=" & AddParam(ta.TALMLZSEKLI) & ",
TALMLZOZKUTLE=" & AddParam(Con.DecimalToSting(ta.TALMLZOZKUTLE)) & ",TALEBT0=" & AddParam(Con.DecimalToSting(ta.TALEBT0)) & ",
TALEBT1=" & AddParam(Con.DecimalToSting(ta.TALEBT1)) & ",
TALEBT2=" & AddParam(Con.DecimalToSting(ta.TALEBT2)) & ",TALEBT3=" & AddParam(Con.DecimalToSting(ta.TALEBT3)) & ",
TALTOPBRMAGR=" & AddParam(Con.DecimalToSting(ta.TALTOPBRMAGR)) & ",TALTOPAGR=" & AddParam(Con.DecimalToSting(ta.TALTOPAGR)) & ",TALONCARKOD=" & AddParam(ta.TALONCARKOD.ToString.Trim) & ",
TALONCARUNVAN=" & AddParam(ta.TALONCARUNVAN.ToString.Trim) & ",TALONCARTIP=" & AddParam(ta.TALONCARTIP.ToString.Trim) & ",
TALACIKLAMA1=" & AddParam(ta.TALACIKLAMA1.ToString.Trim) & ",TALACIKLAMA2=" & AddParam(ta.TALACIKLAMA2.ToString.Trim) & ",
TALACIKLAMA3=" & AddParam(ta.TALACIKLAMA3.ToString.Trim) & ",TALOZKOD1=" & AddParam(ta.TALOZKOD1.ToString.Trim) & ",TALMLZMARKA=" & AddParam(ta.TALMLZMARKA) & ",TALTAKIPNO=" & AddParam(TalKayitTakipNo) & ",TALDEPARTMAN=" & AddParam(ta.TALDEPARTMAN) & ",
TALMLZKALITE=" & AddParam(ta.TALMLZKALITE) & ",TALMLZMEKANIK=" & AddParam(ta.TALMLZMEKANIK) & ",TALSATONTAR=" & AddParam(ta.TALSATONTAR.ToString("yyyyMMdd HH:mm")) & "
where [TALID]=" & AddParam(TalId)
                        Command.ExecuteNonQuery()

                        ' When the production module is enabled in the first Islemler.Config
                        ' entry, the TURTEMRSATTALEP row whose URTEMRTALTALID equals this
                        ' request's id gets a subset of the same values. This happens only on
                        ' update; a newly inserted request gets no such row here.
                        If Islemler.Config(0).MdlUretim = True Then
                            Command.Parameters.Clear()
                            ' Parameters are cleared again because the SATTALEP update above left
                            ' its own @prm names on the command.
                            Command.CommandText = "UPDATE " & _catalog & "..TURTEMRSATTALEP SET
[URTEMRTALTALNO]=" & AddParam(EvrakNo) & ",[URTEMRTALTAR]=" & AddParam(Tarih) & ",
[URTEMRTALEPTAR]=" & AddParam(ta.TALTALEPTAR.ToString("yyyyMMdd HH:mm")) & ",
[URTEMRTALTALEPEDEN]=" & AddParam(ta.TALTALEPEDEN.Trim) & ",
[URTEMRTALBIRIMAMIRI]=" & AddParam(ta.TALBIRIMAMIRI.Trim) & ",[URTEMRTALKODTIP]=" & AddParam(ta.TALKODTIP) & ",
[URTEMRTALSTKKOD]=" & AddParam(ta.TALSTKKOD.Trim) & ",[URTEMRTALSTKCINS]=" & AddParam(ta.TALSTKCINS.Trim) & ",
[URTEMRTALSTKBRM]=" & AddParam(ta.TALSTKBRM.Trim) & ",[URTEMRTALMIKTAR]=" & AddParam(If(ta.TALMIKTAR.ToString = Nothing, 0, Replace(ta.TALMIKTAR, ",", "."))) & ",
[URTEMRTALFIYAT]=" & AddParam(If(ta.TALFIYAT.ToString = Nothing, 0, Replace(ta.TALFIYAT, ",", "."))) & ",
[URTEMRTALDOVKOD]=" & AddParam(ta.TALDOVTUR.Trim) & ",
[URTEMRTALDEPOKOD]=" & AddParam(ta.TALDEPO.Trim) & ",[URTEMRTALCARKOD]=" & AddParam(ta.TALCARKOD.Trim) & ",
[URTEMRTALCARUNVAN]=" & AddParam(ta.TALCARUNVAN.Trim) & ",[URTEMRTALACIKLAMA]=" & AddParam(ta.TALACIKLAMA.Trim) & ",
[URTEMRTALKAYNAK]=" & AddParam(ta.TALKAYNAK) & ",[URTEMRTALKAYNAKREFNO]=" & AddParam(ta.TALKAYNAKID) & ",
URTEMRTALACIKLAMA1=" & AddParam(ta.TALACIKLAMA1.ToString.Trim) & ",URTEMRTALACIKLAMA2=" & AddParam(ta.TALACIKLAMA2.ToString.Trim) & ",
URTEMRTALACIKLAMA3=" & AddParam(ta.TALACIKLAMA3.ToString.Trim) & ",URTEMRTALOZKOD1=" & AddParam(ta.TALOZKOD1.ToString.Trim) & ",URTEMRTALTAKIPNO=" & AddParam(TalKayitTakipNo) & ",
URTEMRTALDEPARTMAN=" & AddParam(ta.TALDEPARTMAN) & ",URTEMRTALSATONTAR=" & AddParam(ta.TALSATONTAR.ToString("yyyyMMdd HH:mm")) & "
WHERE [URTEMRTALTALID]=" & AddParam(TalId)
                            Command.ExecuteNonQuery()
                        End If
                    End If
                    ' The entry carries the id and numbers that were actually written, including
                    ' generated ones, so the caller learns the final values.
                    Dim itemReturn As New TalepIResult
                    itemReturn.TalId = TalId
                    itemReturn.TalNo = EvrakNo
                    itemReturn.TakipNo = TalKayitTakipNo
                    lsResult.Add(itemReturn)
                Next
                Return lsResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' One entry per processed request. TalId is the inserted or updated row id, and TalNo and
        ''' TakipNo are the document and tracking numbers written for it.
        ''' </summary>
        Public Class TalepIResult
            Public Property TalId As Integer
            Public Property TalNo As String
            Public Property TakipNo As String
        End Class
        ''' <summary>
        ''' Same as the first overload, with this object's SirketName used as the catalog.
        ''' </summary>
        Function CreateTalep(ByVal _tALEP As List(Of TALEP)) As List(Of TalepIResult)
            Try
                Return CreateTalep(SirketName, _tALEP)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Creates a new request from a stored one by loading the row, resetting it so CreateTalep
        ''' takes the insert path, and giving it the new quantity. TalId must name an existing row,
        ''' because the first list element is used without a check. The result is CreateTalep's
        ''' single-entry list for the copy.
        ''' </summary>
        Function CopyTalep(ByVal TalId As Integer, ByVal Miktar As Decimal) As List(Of TalepIResult)
            Try
                Command.Parameters.Clear()
                Command.CommandText = "select top 1 * from " & SirketName & "..SATTALEP WITH(NOLOCK) WHERE TALID=" & AddParam(TalId)
                Dim da As New SqlDataAdapter(Command)
                Dim dt As New DataTable
                da.Fill(dt)

                Dim ll As New List(Of ModelSatinalmaGrup.TALEP)
                ' DataTableToList maps the loaded columns onto TALEP properties; at most one row
                ' comes back because of the TOP 1.
                ll = HelperList.DataTableToList(Of ModelSatinalmaGrup.TALEP)(dt)
                ' A TALID of 0 sends the copy down CreateTalep's INSERT path instead of
                ' overwriting the source row.
                ll(0).TALID = 0
                ' The number stays non-blank, so no new document number is generated; for example,
                ' 12000042 becomes 12000042-01.
                ll(0).TALNO = ll(0).TALNO & "-01"
                ' TALESKIID links the copy back to its source row and is stored by the INSERT.
                ll(0).TALESKIID = TalId
                ' The copy takes the requested quantity, and its second quantity is reset to 0 on
                ' the next line.
                ll(0).TALMIKTAR = Miktar
                ll(0).TALMIKTAR2 = 0
                ' Blanked so that CreateTalep generates a fresh tracking number for the copy.
                ll(0).TALTAKIPNO = ""
                ' The current time passes CreateTalep's year check, so the copy is dated at the
                ' moment of copying.
                ll(0).TALTAR = Now
                ' The status CreateTalep records in the copy's first activity row.
                ll(0).TALDURUM = SatinAlmaTalepleri.TalepOlusturuldu
                boolCopyTalep = True
                Return CreateTalep(ll)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' For each code, loads its PrileZo addresses, accounting controls and identities, then its
        ''' supply rows, and then the card itself. Only codes that have a SATKART row produce an
        ''' entry, so the result can be shorter than the input; it keeps input order. Child rows
        ''' read for a code without a card are discarded.
        ''' </summary>
        Function SelectPotansiyel(ByVal Kod As List(Of String)) As List(Of ModelSatinalmaGrup.SATKART)
            Try
                Command.Parameters.Clear()
                ' Reopens the connection if something has closed it since construction; the fills
                ' and the reader below need it open.
                If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()
                Dim ll As New List(Of ModelSatinalmaGrup.SATKART)
                For Each itemK In Kod
                    ' Each code starts with no parameters, so its first AddParam yields @prm0.
                    Command.Parameters.Clear()
                    ' Moduller.PrileZo is joined into the SQL as the enum's numeric value, so
                    ' ADRMODUL is compared with that number as text.
                    Command.CommandText = "SELECT * FROM " & SirketName & "..ADRESLER WITH(NOLOCK) WHERE ADRKOD1=" & AddParam(itemK) & " AND ADRMODUL='" & Moduller.PrileZo & "'"
                    Dim dt1 As New DataTable
                    ' The adapter holds a reference to the shared command, so every later Fill in
                    ' this iteration runs whatever CommandText and parameters the command has at
                    ' that moment. That is why this one adapter serves all four child queries.
                    Dim da As New SqlDataAdapter(Command)
                    da.Fill(dt1)
                    Dim ListAdres As New List(Of Eta.Models.ModelCariGrup.ADRESLER)
                    If dt1.Rows.Count > 0 Then
                        ' ElementAtOrDefault(i) picks row i of the table, and each address column
                        ' is read as trimmed text.
                        For i = 0 To dt1.Rows.Count - 1
                            ListAdres.Add(New Eta.Models.ModelCariGrup.ADRESLER With {
.ADRMODUL = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRMODUL").ToString.Trim,
.ADRKONU = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRKONU").ToString.Trim,
.ADRTIP = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRTIP").ToString.Trim,
.ADRKOD1 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRKOD1").ToString.Trim,
.ADRKOD2 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRKOD2").ToString.Trim,
.ADRREFNO = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRREFNO").ToString.Trim,
.ADRITEMNO = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRITEMNO").ToString.Trim,
.ADRYETKILI = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRYETKILI").ToString.Trim,
.ADRADRES1 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRADRES1").ToString.Trim,
.ADRADRES2 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRADRES2").ToString.Trim,
.ADRADRES3 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRADRES3").ToString.Trim,
.ADRPOSTAKOD = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRPOSTAKOD").ToString.Trim,
.ADRULKE = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRULKE").ToString.Trim,
.ADRIL = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRIL").ToString.Trim,
.ADRILCE = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRILCE").ToString.Trim,
.ADRTEL1 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRTEL1").ToString.Trim,
.ADRTEL2 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRTEL2").ToString.Trim,
.ADRTEL3 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRTEL3").ToString.Trim,
.ADRFAX1 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRFAX1").ToString.Trim,
.ADRFAX2 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRFAX2").ToString.Trim,
.ADRFAX3 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRFAX3").ToString.Trim,
.ADREMAIL1 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADREMAIL1").ToString.Trim,
.ADREMAIL2 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADREMAIL2").ToString.Trim,
.ADREMAIL3 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADREMAIL3").ToString.Trim,
.ADRURL1 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRURL1").ToString.Trim,
.ADRURL2 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRURL2").ToString.Trim,
.ADRURL3 = dt1.AsEnumerable.ElementAtOrDefault(i)("ADRURL3").ToString.Trim
})
                        Next i
                    End If

                    Command.Parameters.Clear()
                    Command.CommandText = "SELECT * FROM " & SirketName & "..MUHKONTROL WITH(NOLOCK) WHERE MUHKONTKOD=" & AddParam(itemK) & " AND MUHKONTMODUL='" & Moduller.PrileZo & "'"
                    Dim dt2 As New DataTable
                    ' This Fill runs the MUHKONTROL query set just above, because the adapter
                    ' reads the shared command at fill time.
                    da.Fill(dt2)
                    Dim ListMuhKontrol As New List(Of Eta.Models.ModelCariGrup.MUHKONTROL)
                    If dt2.Rows.Count > 0 Then
                        For i = 0 To dt2.Rows.Count - 1
                            ' Most accounting-control columns are assigned as raw values; only
                            ' MUHKONTKOD and MUHKONTSTR are converted to trimmed text.
                            ListMuhKontrol.Add(New Eta.Models.ModelCariGrup.MUHKONTROL With {
.MUHKONTMODUL = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTMODUL"),
.MUHKONTKONU = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTKONU"),
.MUHKONTTIP = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTTIP"),
.MUHKONTKOD = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTKOD").ToString.Trim,
.MUHKONTREFNO = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTREFNO"),
.MUHKONTISLEM = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTISLEM"),
.MUHKONTITEMNO = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTITEMNO"),
.MUHKONTINT = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTINT"),
.MUHKONTSTR = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTSTR").ToString.Trim,
.MUHKONTDBL = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTDBL"),
.MUHKONTDATE = dt2.AsEnumerable.ElementAtOrDefault(i)("MUHKONTDATE")
})
                        Next i
                    End If

                    Command.Parameters.Clear()
                    Command.CommandText = "SELECT * FROM " & SirketName & "..KIMLIKLER WITH(NOLOCK) WHERE KIMKOD=" & AddParam(itemK) & " AND KIMMODUL='" & Moduller.PrileZo & "'"
                    Dim dt3 As New DataTable
                    ' Identity rows are filtered by code and the PrileZo module, like the
                    ' addresses, and every column is read as trimmed text.
                    da.Fill(dt3)
                    Dim ListKimlikler As New List(Of Eta.Models.ModelCariGrup.KIMLIKLER)
                    If dt3.Rows.Count > 0 Then
                        For i = 0 To dt3.Rows.Count - 1
                            ListKimlikler.Add(New Eta.Models.ModelCariGrup.KIMLIKLER With {
.KIMMODUL = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMMODUL").ToString.Trim,
.KIMKONU = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMKONU").ToString.Trim,
.KIMKOD = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMKOD").ToString.Trim,
.KIMITEMNO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMITEMNO").ToString.Trim,
.KIMVERDAIRE = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMVERDAIRE").ToString.Trim,
.KIMVERHESNO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMVERHESNO").ToString.Trim,
.KIMDOGTAR = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMDOGTAR").ToString.Trim,
.KIMDOGYERI = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMDOGYERI").ToString.Trim,
.KIMBABAADI = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMBABAADI").ToString.Trim,
.KIMANAADI = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMANAADI").ToString.Trim,
.KIMCINSIYET = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMCINSIYET").ToString.Trim,
.KIMMEDENIHAL = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMMEDENIHAL").ToString.Trim,
.KIMTAHSIL = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMTAHSIL").ToString.Trim,
.KIMDINI = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMDINI").ToString.Trim,
.KIMKANGRUBU = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMKANGRUBU").ToString.Trim,
.KIMNUFBELSERI = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFBELSERI").ToString.Trim,
.KIMNUFBELNO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFBELNO").ToString.Trim,
.KIMNUFIL = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFIL").ToString.Trim,
.KIMNUFILCE = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFILCE").ToString.Trim,
.KIMNUFMAHKOY = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFMAHKOY").ToString.Trim,
.KIMNUFCILT = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFCILT").ToString.Trim,
.KIMNUFAILENO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFAILENO").ToString.Trim,
.KIMNUFSIRA = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFSIRA").ToString.Trim,
.KIMNUFVERYER = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFVERYER").ToString.Trim,
.KIMNUFVERNEDEN = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFVERNEDEN").ToString.Trim,
.KIMNUFVERKAYIT = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFVERKAYIT").ToString.Trim,
.KIMNUFVERTARIH = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMNUFVERTARIH").ToString.Trim,
.KIMEHLIYETNO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMEHLIYETNO").ToString.Trim,
.KIMEHLIYETSINIF = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMEHLIYETSINIF").ToString.Trim,
.KIMEHLVERTARIH = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMEHLVERTARIH").ToString.Trim,
.KIMSSKNO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMSSKNO").ToString.Trim,
.KIMBAGKURNO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMBAGKURNO").ToString.Trim,
.KIMPASAPORTNO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMPASAPORTNO").ToString.Trim,
.KIMMERNISNO = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMMERNISNO").ToString.Trim,
.KIMDIGEVRAK = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMDIGEVRAK").ToString.Trim,
.KIMOZKOD = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMOZKOD").ToString.Trim,
.KIMACIK1 = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMACIK1").ToString.Trim,
.KIMACIK2 = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMACIK2").ToString.Trim,
.KIMACIK3 = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMACIK3").ToString.Trim,
.KIMUYRUKTC = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMUYRUKTC").ToString.Trim,
.KIMUYRUKDIGER = dt3.AsEnumerable.ElementAtOrDefault(i)("KIMUYRUKDIGER").ToString.Trim
})
                        Next i
                    End If

                    Command.Parameters.Clear()
                    ' Supply rows are matched on the supplier code alone, with no module filter
                    ' and without NOLOCK.
                    Command.CommandText = "SELECT * FROM " & SirketName & "..STKTEDARIK WHERE STKTEDCARKOD=" & AddParam(itemK)

                    Dim dt4 As New DataTable
                    ' The same adapter runs the STKTEDARIK query now on the command.
                    da.Fill(dt4)
                    Dim ListStkTedarik As New List(Of Eta.Models.ModelCariGrup.STKTEDARIK)
                    If dt4.Rows.Count > 0 Then
                        For i = 0 To dt4.Rows.Count - 1
                            ListStkTedarik.Add(New Eta.Models.ModelCariGrup.STKTEDARIK With {
.STKTEDSTKKOD = dt4.AsEnumerable.ElementAtOrDefault(i)("STKTEDSTKKOD").ToString.Trim,
.STKTEDBKOD = dt4.AsEnumerable.ElementAtOrDefault(i)("STKTEDBKOD").ToString.Trim,
.STKTEDSIRANO = dt4.AsEnumerable.ElementAtOrDefault(i)("STKTEDSIRANO").ToString.Trim,
.STKTEDCARKOD = dt4.AsEnumerable.ElementAtOrDefault(i)("STKTEDCARKOD").ToString.Trim,
.STKTEDGUN = dt4.AsEnumerable.ElementAtOrDefault(i)("STKTEDGUN").ToString.Trim,
.STKTEDSIPMINMIKTAR = dt4.AsEnumerable.ElementAtOrDefault(i)("STKTEDSIPMINMIKTAR").ToString.Trim,
.STKTEDSIPMAXMIKTAR = dt4.AsEnumerable.ElementAtOrDefault(i)("STKTEDSIPMAXMIKTAR").ToString.Trim
})
                        Next i
                    End If

                    Command.Parameters.Clear()
                    Command.CommandText = "select top 1 * from " & SirketName & "..SATKART WITH(NOLOCK) WHERE SATKOD=" & AddParam(itemK)
                    ' A reader fetches the single card row. It is closed on both branches because
                    ' a SqlConnection without MARS allows only one open reader, and the next
                    ' code's Fill runs on the same connection.
                    Dim dr As SqlDataReader = Command.ExecuteReader
                    If dr.Read() Then
                        ' The four child lists built above are attached to the card here, and each
                        ' card column is read as trimmed text.
                        ll.Add(New ModelSatinalmaGrup.SATKART With {
.SATKOD = dr("SATKOD").ToString.Trim,
.SATUNVAN = dr("SATUNVAN").ToString.Trim,
.SATUNVAN2 = dr("SATUNVAN2").ToString.Trim,
.SATUNVAN3 = dr("SATUNVAN3").ToString.Trim,
.SATYETKILI = dr("SATYETKILI").ToString.Trim,
.SATYETKILI2 = dr("SATYETKILI2").ToString.Trim,
.SATYETKILI3 = dr("SATYETKILI3").ToString.Trim,
.SATOZKOD1 = dr("SATOZKOD1").ToString.Trim,
.SATOZKOD2 = dr("SATOZKOD2").ToString.Trim,
.SATOZKOD3 = dr("SATOZKOD3").ToString.Trim,
.SATOZKOD4 = dr("SATOZKOD4").ToString.Trim,
.SATOZKOD5 = dr("SATOZKOD5").ToString.Trim,
.SATDOVKOD1 = dr("SATDOVKOD1").ToString.Trim,
.SATDOVTUR1 = dr("SATDOVTUR1").ToString.Trim,
.SATDOVKOD2 = dr("SATDOVKOD2").ToString.Trim,
.SATDOVTUR2 = dr("SATDOVTUR2").ToString.Trim,
.SATDOVKOD3 = dr("SATDOVKOD3").ToString.Trim,
.SATDOVTUR3 = dr("SATDOVTUR3").ToString.Trim,
.SATDOVKOD4 = dr("SATDOVKOD4").ToString.Trim,
.SATDOVTUR4 = dr("SATDOVTUR4").ToString.Trim,
.SATDOVKOD5 = dr("SATDOVKOD5").ToString.Trim,
.SATDOVTUR5 = dr("SATDOVTUR5").ToString.Trim,
.SATVERDAIRE = dr("SATVERDAIRE").ToString.Trim,
.SATVERHESNO = dr("SATVERHESNO").ToString.Trim,
.SATOZELKARTNO = dr("SATOZELKARTNO").ToString.Trim,
.SATODASICILNO = dr("SATODASICILNO").ToString.Trim,
.SATACIK1 = dr("SATACIK1").ToString.Trim,
.SATACIK2 = dr("SATACIK2").ToString.Trim,
.SATACIK3 = dr("SATACIK3").ToString.Trim,
.SATACIK4 = dr("SATACIK4").ToString.Trim,
.SATACIK5 = dr("SATACIK5").ToString.Trim,
.SATCALFLAG = dr("SATCALFLAG").ToString.Trim,
.SATDERECE = dr("SATDERECE").ToString.Trim,
.SATUYARI = dr("SATUYARI").ToString.Trim,
.SATISKYUZ = dr("SATISKYUZ").ToString.Trim,
.SATMUAFGUN = dr("SATMUAFGUN").ToString.Trim,
.SATTAHSILKOD = dr("SATTAHSILKOD").ToString.Trim,
.SATTAHSILACK = dr("SATTAHSILACK").ToString.Trim,
.SATKREDILIMIT = dr("SATKREDILIMIT").ToString.Trim,
.SATRISKLIMIT = dr("SATRISKLIMIT").ToString.Trim,
.SATSIPALIMLIMIT = dr("SATSIPALIMLIMIT").ToString.Trim,
.SATSIPSATIMLIMIT = dr("SATSIPSATIMLIMIT").ToString.Trim,
.SATHESAPGUN = dr("SATHESAPGUN").ToString.Trim,
.SATVADENO = dr("SATVADENO").ToString.Trim,
.SATODEPLANGRUPNO = dr("SATODEPLANGRUPNO").ToString.Trim,
.SATTAKSITGRUPNO = dr("SATTAKSITGRUPNO").ToString.Trim,
.SATMUTABAKATTAR = dr("SATMUTABAKATTAR").ToString.Trim,
.SATMUTABAKATTUT = dr("SATMUTABAKATTUT").ToString.Trim,
.SATGRUPKODU = dr("SATGRUPKODU").ToString.Trim,
.SATSEKTORKODU = dr("SATSEKTORKODU").ToString.Trim,
.SATBOLGEKODU = dr("SATBOLGEKODU").ToString.Trim,
.SATSTKALISFIYNO = dr("SATSTKALISFIYNO").ToString.Trim,
.SATSTKSATISFIYNO = dr("SATSTKSATISFIYNO").ToString.Trim,
.SATLISFIYNO = dr("SATLISFIYNO").ToString.Trim,
.SATKEFILKODU1 = dr("SATKEFILKODU1").ToString.Trim,
.SATKEFILKODU2 = dr("SATKEFILKODU2").ToString.Trim,
.SATKEFILKODU3 = dr("SATKEFILKODU3").ToString.Trim,
.SATKEFILKODU4 = dr("SATKEFILKODU4").ToString.Trim,
.SATKEFILKODU5 = dr("SATKEFILKODU5").ToString.Trim,
.SATMUHTIPI = dr("SATMUHTIPI").ToString.Trim,
.SATMUHKODU = dr("SATMUHKODU").ToString.Trim,
.SATYAZADRNO = dr("SATYAZADRNO").ToString.Trim,
.SATFATADRNO = dr("SATFATADRNO").ToString.Trim,
.SATIRSADRNO = dr("SATIRSADRNO").ToString.Trim,
.SATBORCTOP = dr("SATBORCTOP").ToString.Trim,
.SATALACAKTOP = dr("SATALACAKTOP").ToString.Trim,
.SATBAKIYE = dr("SATBAKIYE").ToString.Trim,
.SATKREDIDOVKOD = dr("SATKREDIDOVKOD").ToString.Trim,
.SATKREDIDOVTUR = dr("SATKREDIDOVTUR").ToString.Trim,
.SATRISKDOVKOD = dr("SATRISKDOVKOD").ToString.Trim,
.SATRISKDOVTUR = dr("SATRISKDOVTUR").ToString.Trim,
.SATTEMINATTUT = dr("SATTEMINATTUT").ToString.Trim,
.SATTEMDOVKOD = dr("SATTEMDOVKOD").ToString.Trim,
.SATTEMDOVTUR = dr("SATTEMDOVTUR").ToString.Trim,
.SATGRUPKOD = dr("SATGRUPKOD").ToString.Trim,
.SATKARALISTEFLAG = dr("SATKARALISTEFLAG").ToString.Trim,
.SATKARALISTEACK = dr("SATKARALISTEACK").ToString.Trim,
.SATSEVNO = dr("SATSEVNO").ToString.Trim,
.SATGIRIRSTOP = dr("SATGIRIRSTOP").ToString.Trim,
.SATCIKIRSTOP = dr("SATCIKIRSTOP").ToString.Trim,
.SATGIRSIPTOPTUT = dr("SATGIRSIPTOPTUT").ToString.Trim,
.SATCIKSIPTOPTUT = dr("SATCIKSIPTOPTUT").ToString.Trim,
.SATGIRSIPTUTFLAG = dr("SATGIRSIPTUTFLAG").ToString.Trim,
.SATGIRSIPMINTUT = dr("SATGIRSIPMINTUT").ToString.Trim,
.SATGIRSIPMAXTUT = dr("SATGIRSIPMAXTUT").ToString.Trim,
.SATCIKSIPTUTFLAG = dr("SATCIKSIPTUTFLAG").ToString.Trim,
.SATCIKSIPMINTUT = dr("SATCIKSIPMINTUT").ToString.Trim,
.SATCIKSIPMAXTUT = dr("SATCIKSIPMAXTUT").ToString.Trim,
.SATOZELBORCTOP = dr("SATOZELBORCTOP").ToString.Trim,
.SATOZELALACAKTOP = dr("SATOZELALACAKTOP").ToString.Trim,
.SATOZELBAKIYE = dr("SATOZELBAKIYE").ToString.Trim,
.SATEKCHAR1 = dr("SATEKCHAR1").ToString.Trim,
.SATEKCHAR2 = dr("SATEKCHAR2").ToString.Trim,
.SATEKINT1 = dr("SATEKINT1").ToString.Trim,
.SATEKINT2 = dr("SATEKINT2").ToString.Trim,
.SATEKDATE1 = dr("SATEKDATE1").ToString.Trim,
.SATEKDATE2 = dr("SATEKDATE2").ToString.Trim,
.SATEKDBL1 = dr("SATEKDBL1").ToString.Trim,
.SATEKDBL2 = dr("SATEKDBL2").ToString.Trim,
.LISTADRESLER = ListAdres,
.LISTMUHKONTROL = ListMuhKontrol,
.LISTKIMLIKLER = ListKimlikler,
.LISTSTKTEDARIK = ListStkTedarik
})
                        ' Closed before the next code's queries reuse the connection.
                        dr.Close()
                    Else
                        dr.Close()
                    End If
                Next
                Return ll
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Inserts each address of the card under the card's SATKOD. ADRITEMNO is not taken from
        ''' the item; instead, Sira numbers the addresses 1, 2, 3 in list order, so the first
        ''' address in the list becomes item 1.
        ''' </summary>
        Sub InsertAdresler(ByVal _Adres As ModelSatinalmaGrup.SATKART)
            Try
                Dim Sira As Integer = 1
                For Each item In _Adres.LISTADRESLER
                    ' This also changes ADRKOD1 on the caller's objects, not just in the stored
                    ' row.
                    item.ADRKOD1 = _Adres.SATKOD
                    Command.Parameters.Clear()
                    Command.CommandText = "INSERT INTO " & SirketName & "..ADRESLER(ADRMODUL,ADRKONU,ADRTIP,ADRKOD1,
ADRKOD2,ADRREFNO,ADRITEMNO,ADRYETKILI,ADRADRES1,ADRADRES2,ADRADRES3,ADRPOSTAKOD,ADRULKE,ADRIL,ADRILCE,
ADRTEL1,ADRTEL2,ADRTEL3,ADRFAX1,ADRFAX2,ADRFAX3,ADREMAIL1,ADREMAIL2,ADREMAIL3,ADRURL1,ADRURL2,ADRURL3) 
VALUES(" & AddParam(item.ADRMODUL) & "," & AddParam(item.ADRKONU) & "," & AddParam(item.ADRTIP) & "," & AddParam(item.ADRKOD1) & "," & AddParam(item.ADRKOD2) & ",
" & AddParam(item.ADRREFNO) & "," & AddParam(Sira) & "," & AddParam(item.ADRYETKILI) & "," & AddParam(item.ADRADRES1) & "," & AddParam(item.ADRADRES2) & ",
" & AddParam(item.ADRADRES3) & "," & AddParam(item.ADRPOSTAKOD) & "," & AddParam(item.ADRULKE) & "," & AddParam(item.ADRIL) & "," & AddParam(item.ADRILCE) & ",
" & AddParam(item.ADRTEL1) & "," & AddParam(item.ADRTEL2) & "," & AddParam(item.ADRTEL3) & "," & AddParam(item.ADRFAX1) & "," & AddParam(item.ADRFAX2) & ",
" & AddParam(item.ADRFAX3) & "," & AddParam(item.ADREMAIL1) & "," & AddParam(item.ADREMAIL2) & "," & AddParam(item.ADREMAIL3) & "," & AddParam(item.ADRURL1) & ",
" & AddParam(item.ADRURL2) & "," & AddParam(item.ADRURL3) & ")"
                    Command.ExecuteNonQuery()
                    ' Advances the item number for the next address in the list.
                    Sira += 1
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Inserts each accounting-control row with MUHKONTKOD set to the card's code.
        ''' MUHKONTITEMNO comes from the item as given, and the decimal and date fields go through
        ''' the Con converter.
        ''' </summary>
        Sub InsertMuhKontrol(ByVal _MuhKontrol As ModelSatinalmaGrup.SATKART)
            Try
                Dim Sira As Integer = 1
                For Each item In _MuhKontrol.LISTMUHKONTROL
                    ' This also changes MUHKONTKOD on the caller's objects.
                    item.MUHKONTKOD = _MuhKontrol.SATKOD
                    Command.Parameters.Clear()
                    ' The table name carries the SirketName catalog prefix, as SATKART and
                    ' ADRESLER do. The same holds for KIMLIKLER and STKTEDARIK below.
                    Command.CommandText = "INSERT INTO " & SirketName & "..MUHKONTROL(MUHKONTMODUL,MUHKONTKONU,MUHKONTTIP,MUHKONTKOD,MUHKONTREFNO,
MUHKONTISLEM,MUHKONTITEMNO,MUHKONTINT,MUHKONTSTR,MUHKONTDBL,MUHKONTDATE) VALUES(" & AddParam(item.MUHKONTMODUL) & "," & AddParam(item.MUHKONTKONU) & ",
" & AddParam(item.MUHKONTTIP) & "," & AddParam(item.MUHKONTKOD) & "," & AddParam(item.MUHKONTREFNO) & "," & AddParam(item.MUHKONTISLEM) & "," & AddParam(item.MUHKONTITEMNO) & ",
" & AddParam(item.MUHKONTINT) & "," & AddParam(item.MUHKONTSTR) & "," & AddParam(Con.DecimalToSting(item.MUHKONTDBL)) & "," & AddParam(Con.DateToSting(item.MUHKONTDATE)) & ")"
                    Command.ExecuteNonQuery()
                    Sira += 1
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Inserts each identity row under the card's code, taking KIMITEMNO from the item as
        ''' given. Each field, including KIMDIGULKE, is bound as CStr text.
        ''' </summary>
        Sub InsertKimlikler(ByVal _Kimlikler As ModelSatinalmaGrup.SATKART)
            Try
                Dim Sira As Integer = 1
                For Each item In _Kimlikler.LISTKIMLIKLER
                    ' This also changes KIMKOD on the caller's objects.
                    item.KIMKOD = _Kimlikler.SATKOD
                    Command.Parameters.Clear()
                    Command.CommandText = "INSERT INTO " & SirketName & "..KIMLIKLER(KIMMODUL,KIMKONU,KIMKOD,KIMITEMNO,KIMVERDAIRE,KIMVERHESNO,KIMDOGTAR,KIMDOGYERI,
                    KIMBABAADI,KIMANAADI,KIMCINSIYET,KIMMEDENIHAL,KIMTAHSIL,KIMDINI,KIMKANGRUBU,KIMNUFBELSERI,KIMNUFBELNO,KIMNUFIL,KIMNUFILCE,KIMNUFMAHKOY,KIMNUFCILT,
                    KIMNUFAILENO,KIMNUFSIRA,KIMNUFVERYER,KIMNUFVERNEDEN,KIMNUFVERKAYIT,KIMNUFVERTARIH,KIMEHLIYETNO,KIMEHLIYETSINIF,KIMEHLVERTARIH,KIMSSKNO,KIMBAGKURNO,
                    KIMPASAPORTNO,KIMMERNISNO,KIMDIGEVRAK,KIMOZKOD,KIMACIK1,KIMACIK2,KIMACIK3,KIMUYRUKTC,KIMUYRUKDIGER,KIMDIGULKE) 
                    VALUES(" & AddParam(item.KIMMODUL) & "," & AddParam(item.KIMKONU) & "," & AddParam(item.KIMKOD) & "," & AddParam(item.KIMITEMNO) & ",
                    " & AddParam(item.KIMVERDAIRE) & "," & AddParam(item.KIMVERHESNO) & "," & AddParam(item.KIMDOGTAR) & "," & AddParam(item.KIMDOGYERI) & ",
                    " & AddParam(item.KIMBABAADI) & "," & AddParam(item.KIMANAADI) & "," & AddParam(item.KIMCINSIYET) & "," & AddParam(item.KIMMEDENIHAL) & ",
                    " & AddParam(item.KIMTAHSIL) & "," & AddParam(item.KIMDINI) & "," & AddParam(item.KIMKANGRUBU) & "," & AddParam(item.KIMNUFBELSERI) & ",
                    " & AddParam(item.KIMNUFBELNO) & "," & AddParam(item.KIMNUFIL) & "," & AddParam(item.KIMNUFILCE) & "," & AddParam(item.KIMNUFMAHKOY) & ",
                    " & AddParam(item.KIMNUFCILT) & "," & AddParam(item.KIMNUFAILENO) & "," & AddParam(item.KIMNUFSIRA) & "," & AddParam(item.KIMNUFVERYER) & ",
                    " & AddParam(item.KIMNUFVERNEDEN) & "," & AddParam(item.KIMNUFVERKAYIT) & "," & AddParam(item.KIMNUFVERTARIH) & "," & AddParam(item.KIMEHLIYETNO) & ",
                    " & AddParam(item.KIMEHLIYETSINIF) & "," & AddParam(item.KIMEHLVERTARIH) & "," & AddParam(item.KIMSSKNO) & "," & AddParam(item.KIMBAGKURNO) & ",
                    " & AddParam(item.KIMPASAPORTNO) & "," & AddParam(item.KIMMERNISNO) & "," & AddParam(item.KIMDIGEVRAK) & "," & AddParam(item.KIMOZKOD) & ",
                    " & AddParam(item.KIMACIK1) & "," & AddParam(item.KIMACIK2) & "," & AddParam(item.KIMACIK3) & "," & AddParam(item.KIMUYRUKTC) & ",
                    " & AddParam(item.KIMUYRUKDIGER) & "," & AddParam(item.KIMDIGULKE) & ")"
                    Command.ExecuteNonQuery()
                    Sira += 1
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Inserts each supply row with STKTEDCARKOD set to the card's code; the minimum and
        ''' maximum order quantities pass through DecimalToSting.
        ''' </summary>
        Sub InsertStkTedarik(ByVal _StkTedarik As ModelSatinalmaGrup.SATKART)
            Try
                Dim Sira As Integer = 1
                For Each item In _StkTedarik.LISTSTKTEDARIK
                    ' This also changes STKTEDCARKOD on the caller's objects.
                    item.STKTEDCARKOD = _StkTedarik.SATKOD
                    Command.Parameters.Clear()
                    Command.CommandText = "INSERT INTO " & SirketName & "..STKTEDARIK(STKTEDSTKKOD,STKTEDBKOD,STKTEDSIRANO,STKTEDCARKOD,STKTEDGUN,STKTEDSIPMINMIKTAR,
                    STKTEDSIPMAXMIKTAR) VALUES(" & AddParam(item.STKTEDSTKKOD) & "," & AddParam(item.STKTEDBKOD) & "," & AddParam(item.STKTEDSIRANO) & "," & AddParam(item.STKTEDCARKOD) & ",
                    " & AddParam(item.STKTEDGUN) & "," & AddParam(Con.DecimalToSting(item.STKTEDSIPMINMIKTAR)) & "," & AddParam(Con.DecimalToSting(item.STKTEDSIPMAXMIKTAR)) & ")"
                    Command.ExecuteNonQuery()
                    Sira += 1
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Removes the card, its PrileZo addresses, accounting controls and identities, its supply
        ''' rows, its activities and its company log entries.
        ''' </summary>
        Sub DeletePotansiyel(ByVal _CarKod As String)
            Try
                Command.Parameters.Clear()
                ' The card row is deleted first. Each child delete after it clears and reuses the
                ' command, and the first failure stops the sequence with the earlier deletes
                ' already done.
                Command.CommandText = "delete from " & SirketName & "..SATKART WHERE SATKOD=" & AddParam(_CarKod)
                Command.ExecuteNonQuery()
                DeletePotansiyelAdres(_CarKod)
                DeletePotansiyelMuhKontrol(_CarKod)
                DeletePotansiyelKimlikler(_CarKod)
                DeletePotansiyelStkTedarik(_CarKod)
                ' Activity rows are removed from the catalog named by Islemler.SirketName, not
                ' from this object's SirketName.
                DeleteAktivite(_CarKod)
                Dim gen As New Eta.Genel(Command)
                ' Last, the company log entries for this card under the SatinAlma module are
                ' removed through a helper built on the same command.
                gen.DeleteSirketLog(Moduller.SatinAlma, 0, _CarKod, SirlogKytTipi.Kart, SirlogKonu.Kart)
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Deletes the TEKAKT rows, then the TEKAKTILG rows, whose code column equals the given
        ''' card code, both in the Islemler.SirketName catalog.
        ''' </summary>
        Sub DeleteAktivite(ByVal _Satkod As String)
            Try
                Command.Parameters.Clear()
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TEKAKT WHERE TEKAKTKOD=" & AddParam(_Satkod)
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
                ' Parameters were cleared above, so this statement's code is bound again as @prm0.
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGKOD=" & AddParam(_Satkod)
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Removes only the address rows tagged with the PrileZo module; rows of other modules that
        ''' share the code stay.
        ''' </summary>
        Sub DeletePotansiyelAdres(ByVal _CarKod As String)
            Try
                Command.Parameters.Clear()
                ' The module value is joined into the SQL as the enum's number and compared as
                ' text, just as in SelectPotansiyel.
                Command.CommandText = "delete from " & SirketName & "..ADRESLER WHERE ADRKOD1=" & AddParam(_CarKod) & " AND ADRMODUL='" & Moduller.PrileZo & "'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Removes only the PrileZo accounting-control rows for the code, using the same module
        ''' filter as the address delete.
        ''' </summary>
        Sub DeletePotansiyelMuhKontrol(ByVal _CarKod As String)
            Try
                Command.Parameters.Clear()
                Command.CommandText = "DELETE FROM " & SirketName & "..MUHKONTROL WHERE MUHKONTKOD=" & AddParam(_CarKod) & " AND MUHKONTMODUL='" & Moduller.PrileZo & "'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Removes only the PrileZo identity rows for the code.
        ''' </summary>
        Sub DeletePotansiyelKimlikler(ByVal _CarKod As String)
            Try
                Command.Parameters.Clear()
                ' DELETE without FROM is valid T-SQL and behaves the same as DELETE FROM.
                Command.CommandText = "DELETE " & SirketName & "..KIMLIKLER WHERE KIMKOD=" & AddParam(_CarKod) & " AND KIMMODUL='" & Moduller.PrileZo & "'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Supply rows have no module column, so every row whose supplier code matches is removed.
        ''' </summary>
        Sub DeletePotansiyelStkTedarik(ByVal _CarKod As String)
            Try
                Command.Parameters.Clear()
                Command.CommandText = "DELETE FROM " & SirketName & "..STKTEDARIK WHERE STKTEDCARKOD=" & AddParam(_CarKod)
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Saves each card as a full replacement. An existing card with the same SATKOD is deleted
        ''' along with its related rows; then the card and each of its non-Nothing child lists are
        ''' inserted, and a company log entry is written.
        ''' </summary>
        Sub InsertPotansiyel(ByVal _SatKart As List(Of ModelSatinalmaGrup.SATKART))
            ' GetLockTable runs once before the loop and SetLockTable once after it, or in the
            ' Catch when an item throws. Items saved before the failing one stay written.
            Dim Gen As New Eta.Genel(Command)
            ' GetLockTable sits before the Try, so if it throws, the SetLockTable call in the
            ' Catch is never reached.
            Gen.GetLockTable(Moduller.SatinAlma)
            Try
                Dim dr As SqlDataReader = Nothing
                Dim bool As Boolean = False
                Dim Cv As Convert = New Convert
                For Each item In _SatKart
                    ' A blank code stops the whole batch; the Catch releases the lock and
                    ' rethrows.
                    If item.SATKOD = "" Then
                        Throw New Exception("Lütfen Potansiyel Kodu Belirtiniz ...")
                    End If
                    Command.Parameters.Clear()
                    Command.CommandText = "select top 1 SATKOD FROM " & SirketName & "..SATKART WITH(NOLOCK) WHERE SATKOD=" & AddParam(item.SATKOD)
                    ' Only existence is checked. The reader is closed on both paths before the
                    ' next statement runs on the same connection.
                    dr = Command.ExecuteReader
                    If dr.Read Then
                        dr.Close()
                        bool = True
                    Else
                        dr.Close()
                        bool = False
                    End If
                    ' DeletePotansiyel also removes the card's activity rows and company log
                    ' entries, so a replaced card loses that history and gets only the new log
                    ' entry written below.
                    If bool = True Then
                        DeletePotansiyel(item.SATKOD)
                        DeletePotansiyelAdres(item.SATKOD)
                        DeletePotansiyelMuhKontrol(item.SATKOD)
                        DeletePotansiyelKimlikler(item.SATKOD)
                        DeletePotansiyelStkTedarik(item.SATKOD)
                    End If

                    Command.Parameters.Clear()
                    ' Decimal and date fields pass through the Cv converter, and the rest are
                    ' bound as CStr text. The values must match the column list one to one,
                    ' because positions, not names, pair them.
                    Command.CommandText = "INSERT INTO " & SirketName & "..SATKART(SATKOD,SATUNVAN,SATUNVAN2,SATUNVAN3,SATYETKILI,SATYETKILI2,
SATYETKILI3,SATOZKOD1,SATOZKOD2,SATOZKOD3,SATOZKOD4,SATOZKOD5,SATDOVKOD1,SATDOVTUR1,SATDOVKOD2,SATDOVTUR2,
SATDOVKOD3,SATDOVTUR3,SATDOVKOD4,SATDOVTUR4,SATDOVKOD5,SATDOVTUR5,SATVERDAIRE,SATVERHESNO,SATOZELKARTNO,SATODASICILNO,SATACIK1,
SATACIK2,SATACIK3,SATACIK4,SATACIK5,SATCALFLAG,SATDERECE,SATUYARI,SATISKYUZ,SATMUAFGUN,SATTAHSILKOD,SATTAHSILACK,SATKREDILIMIT,SATRISKLIMIT,
SATSIPALIMLIMIT,SATSIPSATIMLIMIT,SATHESAPGUN,SATVADENO,SATODEPLANGRUPNO,SATTAKSITGRUPNO,SATMUTABAKATTAR,SATMUTABAKATTUT,SATGRUPKODU,SATSEKTORKODU,
SATBOLGEKODU,SATSTKALISFIYNO,SATSTKSATISFIYNO,SATLISFIYNO,SATKEFILKODU1,SATKEFILKODU2,SATKEFILKODU3,SATKEFILKODU4,SATKEFILKODU5,SATMUHTIPI,SATMUHKODU,
SATYAZADRNO,SATFATADRNO,SATIRSADRNO,SATBORCTOP,SATALACAKTOP,SATBAKIYE,SATKREDIDOVKOD,SATKREDIDOVTUR,SATRISKDOVKOD,SATRISKDOVTUR,SATTEMINATTUT,SATTEMDOVKOD,
SATTEMDOVTUR,SATGRUPKOD,SATKARALISTEFLAG,SATKARALISTEACK,SATSEVNO,SATGIRIRSTOP,SATCIKIRSTOP,SATGIRSIPTOPTUT,SATCIKSIPTOPTUT,SATGIRSIPTUTFLAG,SATGIRSIPMINTUT,
SATGIRSIPMAXTUT,SATCIKSIPTUTFLAG,SATCIKSIPMINTUT,SATCIKSIPMAXTUT,SATOZELBORCTOP,SATOZELALACAKTOP,SATOZELBAKIYE,SATEKCHAR1,SATEKCHAR2,SATEKINT1,SATEKINT2,
SATEKDATE1,SATEKDATE2,SATEKDBL1,SATEKDBL2) VALUES(" & AddParam(item.SATKOD) & "," & AddParam(item.SATUNVAN) & "," & AddParam(item.SATUNVAN2) & "," & AddParam(item.SATUNVAN3) & ",
" & AddParam(item.SATYETKILI) & "," & AddParam(item.SATYETKILI2) & "," & AddParam(item.SATYETKILI3) & "," & AddParam(item.SATOZKOD1) & "," & AddParam(item.SATOZKOD2) & ",
" & AddParam(item.SATOZKOD3) & ",
" & AddParam(item.SATOZKOD4) & "," & AddParam(item.SATOZKOD5) & "," & AddParam(item.SATDOVKOD1) & "," & AddParam(item.SATDOVTUR1) & "," & AddParam(item.SATDOVKOD2) & ",
" & AddParam(item.SATDOVTUR2) & ",
" & AddParam(item.SATDOVKOD3) & "," & AddParam(item.SATDOVTUR3) & "," & AddParam(item.SATDOVKOD4) & "," & AddParam(item.SATDOVTUR4) & "," & AddParam(item.SATDOVKOD5) & ",
" & AddParam(item.SATDOVTUR5) & ",
" & AddParam(item.SATVERDAIRE) & "," & AddParam(item.SATVERHESNO) & "," & AddParam(item.SATOZELKARTNO) & "," & AddParam(item.SATODASICILNO) & "," & AddParam(item.SATACIK1) & ",
" & AddParam(item.SATACIK2) & "," & AddParam(item.SATACIK3) & "," & AddParam(item.SATACIK4) & "," & AddParam(item.SATACIK5) & "," & AddParam(item.SATCALFLAG) & "," & AddParam(item.SATDERECE) & ",
" & AddParam(item.SATUYARI) & ",
" & AddParam(Cv.DecimalToSting(item.SATISKYUZ)) & "," & AddParam(item.SATMUAFGUN) & "," & AddParam(item.SATTAHSILKOD) & "," & AddParam(item.SATTAHSILACK) & ",
" & AddParam(Cv.DecimalToSting(item.SATKREDILIMIT)) & "," & AddParam(Cv.DecimalToSting(item.SATRISKLIMIT)) & "," & AddParam(Cv.DecimalToSting(item.SATSIPALIMLIMIT)) & ",
" & AddParam(Cv.DecimalToSting(item.SATSIPSATIMLIMIT)) & "," & AddParam(item.SATHESAPGUN) & "," & AddParam(item.SATVADENO) & "," & AddParam(item.SATODEPLANGRUPNO) & ",
" & AddParam(item.SATTAKSITGRUPNO) & "," & AddParam(Cv.DateToSting(item.SATMUTABAKATTAR)) & "," & AddParam(Cv.DecimalToSting(item.SATMUTABAKATTUT)) & ",
" & AddParam(item.SATGRUPKODU) & "," & AddParam(item.SATSEKTORKODU) & "," & AddParam(item.SATBOLGEKODU) & "," & AddParam(item.SATSTKALISFIYNO) & "," & AddParam(item.SATSTKSATISFIYNO) & ",
" & AddParam(item.SATLISFIYNO) & "," & AddParam(item.SATKEFILKODU1) & "," & AddParam(item.SATKEFILKODU2) & "," & AddParam(item.SATKEFILKODU3) & "," & AddParam(item.SATKEFILKODU4) & ",
" & AddParam(item.SATKEFILKODU5) & "," & AddParam(item.SATMUHTIPI) & "," & AddParam(item.SATMUHKODU) & "," & AddParam(item.SATYAZADRNO) & "," & AddParam(item.SATFATADRNO) & "," & AddParam(item.SATIRSADRNO) & ",
" & AddParam(Cv.DecimalToSting(item.SATBORCTOP)) & "," & AddParam(Cv.DecimalToSting(item.SATALACAKTOP)) & "," & AddParam(Cv.DecimalToSting(item.SATBAKIYE)) & "," & AddParam(item.SATKREDIDOVKOD) & ",
" & AddParam(item.SATKREDIDOVTUR) & "," & AddParam(item.SATRISKDOVKOD) & "," & AddParam(item.SATRISKDOVTUR) & "," & AddParam(Cv.DecimalToSting(item.SATTEMINATTUT)) & "," & AddParam(item.SATTEMDOVKOD) & ",
" & AddParam(item.SATTEMDOVTUR) & "," & AddParam(item.SATGRUPKOD) & "," & AddParam(item.SATKARALISTEFLAG) & "," & AddParam(item.SATKARALISTEACK) & "," & AddParam(item.SATSEVNO) & ",
" & AddParam(Cv.DecimalToSting(item.SATGIRIRSTOP)) & "," & AddParam(Cv.DecimalToSting(item.SATCIKIRSTOP)) & "," & AddParam(Cv.DecimalToSting(item.SATGIRSIPTOPTUT)) & ",
" & AddParam(Cv.DecimalToSting(item.SATCIKSIPTOPTUT)) & "," & AddParam(item.SATGIRSIPTUTFLAG) & "," & AddParam(Cv.DecimalToSting(item.SATGIRSIPMINTUT)) & ",
" & AddParam(Cv.DecimalToSting(item.SATGIRSIPMAXTUT)) & "," & AddParam(item.SATCIKSIPTUTFLAG) & "," & AddParam(Cv.DecimalToSting(item.SATCIKSIPMINTUT)) & ",
" & AddParam(Cv.DecimalToSting(item.SATCIKSIPMAXTUT)) & "," & AddParam(Cv.DecimalToSting(item.SATOZELBORCTOP)) & "," & AddParam(Cv.DecimalToSting(item.SATOZELALACAKTOP)) & ",
" & AddParam(Cv.DecimalToSting(item.SATOZELBAKIYE)) & "," & AddParam(item.SATEKCHAR1) & "," & AddParam(item.SATEKCHAR2) & "," & AddParam(item.SATEKINT1) & "," & AddParam(item.SATEKINT2) & ",
" & AddParam(Cv.DateToSting(item.SATEKDATE1)) & "," & AddParam(Cv.DateToSting(item.SATEKDATE2)) & "," & AddParam(Cv.DecimalToSting(item.SATEKDBL1)) & ",
" & AddParam(Cv.DecimalToSting(item.SATEKDBL2)) & ")"
                    ' The card row is written before its children; each child insert below sets
                    ' its own code column from SATKOD.
                    Command.ExecuteNonQuery()

                    ' A Nothing child list skips that table, and an empty list inserts nothing.
                    If item.LISTADRESLER IsNot Nothing Then InsertAdresler(item)
                    If item.LISTMUHKONTROL IsNot Nothing Then InsertMuhKontrol(item)
                    If item.LISTKIMLIKLER IsNot Nothing Then InsertKimlikler(item)
                    If item.LISTSTKTEDARIK IsNot Nothing Then InsertStkTedarik(item)

                    ' One log entry per saved card under the SatinAlma module, tagged with this
                    ' object's user code.
                    Gen.SetSirketLog(Moduller.SatinAlma, KulKod, 0, item.SATKOD, SirlogKytTipi.Kart, SirlogKonu.Kart)
                Next
                Gen.SetLockTable(Moduller.SatinAlma)
            Catch ex As Exception
                Gen.SetLockTable(Moduller.SatinAlma)
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Writes one SATAKT activity row on the given command: a KytId of 0 inserts a new row, and
        ''' any other value updates the row with that SATAKTID. All parameters go to komut through
        ''' the two-argument AddParam, so their names follow komut's own count.
        ''' </summary>
        Function GetAktiviteKayit(ByVal komut As SqlCommand, ByVal _catolog As String, ByVal KytId As Integer, ByVal SatTekId As Integer, ByVal TalepRefNo As Integer, ByVal TalepCarKod As String, ByVal Aciklama As String, ByVal IptalNeden As String, ByVal talTakipNo As String, ByVal KytTipi As SatinAlmaTalepleri) As String
            Try
                ' For created, approved and received statuses, a fixed text built with the user
                ' name may replace Aciklama; every other status keeps the caller's text.
                Select Case KytTipi
                    Case SatinAlmaTalepleri.TalepOlusturuldu
                        Aciklama = KulAdi & " Tarafından Oluşturuldu ..."
                    Case SatinAlmaTalepleri.TalepOnaylandi
                        komut.Parameters.Clear()
                        ' For an approval, SATAKT is first checked for rows carrying this tracking
                        ' number.
                        komut.CommandText = "SELECT COUNT(*) FROM " & _catolog & "..SATAKT WHERE TALTAKIPNO=" & AddParam(komut, talTakipNo)
                        Dim bAktiviteKayitdaVarmi As Integer = komut.ExecuteScalar()
                        ' Only when no row carries the tracking number does the text say that an
                        ' approved request was created; otherwise the caller's Aciklama is kept.
                        If bAktiviteKayitdaVarmi = 0 Then
                            Aciklama = KulAdi & " Tarafından Onaylı Talep Oluşturuldu ..."
                        End If
                    Case SatinAlmaTalepleri.TeslimAlindi
                        Aciklama = KulAdi & " Tarafından Teslim Alındı..."
                End Select

                ' Clearing komut again drops the count query's parameter, so the INSERT or UPDATE
                ' names restart at @prm0.
                If KytId = 0 Then
                    komut.Parameters.Clear()
                    ' SATAKTTIPI gets the enum's number and SATAKTDURUM its name, so the status is
                    ' stored both ways. The timestamp keeps seconds, unlike the minute-precision
                    ' request dates.
                    komut.CommandText = "INSERT INTO " & _catolog & "..SATAKT(SATAKTTAR,SATAKTTIPI,SATAKTREFNO,SATAKTKOD,SATAKTDURUM,
                    SATAKTKULKOD,SATAKTACIKLAMA,SATAKTNEDEN,SATAKTTEKID) 
                    VALUES(" & AddParam(komut, Now.ToString("yyyyMMdd HH:mm:ss")) & "," & AddParam(komut, CInt(KytTipi)) & "," & AddParam(komut, TalepRefNo) & "," & AddParam(komut, TalepCarKod) & "," & AddParam(komut, KytTipi.ToString) & ",
                    " & AddParam(komut, KulKod) & "," & AddParam(komut, Aciklama) & "," & AddParam(komut, IptalNeden) & "," & AddParam(komut, SatTekId) & ")"
                    komut.ExecuteNonQuery()
                Else
                    komut.Parameters.Clear()
                    ' The update overwrites every field of the row, and SATAKTTAR becomes the
                    ' current time rather than the original write time.
                    komut.CommandText = "UPDATE " & _catolog & "..SATAKT
                        SET SATAKTTAR=" & AddParam(komut, Now.ToString("yyyyMMdd HH:mm:ss")) & ",
                        SATAKTTIPI=" & AddParam(komut, CInt(KytTipi)) & ",
                        SATAKTREFNO=" & AddParam(komut, TalepRefNo) & ",
                        SATAKTKOD=" & AddParam(komut, TalepCarKod) & ",
                        SATAKTDURUM=" & AddParam(komut, KytTipi.ToString) & ",
                        SATAKTKULKOD=" & AddParam(komut, KulKod) & ",
                        SATAKTACIKLAMA=" & AddParam(komut, Aciklama) & ",
                        SATAKTNEDEN=" & AddParam(komut, IptalNeden) & ",
                        SATAKTTEKID=" & AddParam(komut, SatTekId) & "
                        WHERE SATAKTID=" & AddParam(komut, KytId)
                    komut.ExecuteNonQuery()
                End If
            Catch EX As Exception
                Throw EX
            End Try
        End Function
    End Class
End Namespace
