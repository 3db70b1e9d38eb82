' Saves and reads route headers (TROTAFIS) and their stop lines (TROTAHAR) in SQL Server, and
' writes route activity rows to TROTAAKT. Every method reuses the single SqlCommand given to the
' constructor and overwrites its CommandText, so calls must run one at a time. InsertRotaFis
' drives the write path. It inserts or updates each header. For each of the header's lines, it
' assigns a tracking number when none is set, logs the creation through InsertRotaAkt and writes
' the line through InsertRotaHar. Table names are qualified with the database name held in
' Islemler.SirketName, which the constructor sets.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.PrileZo.Models

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Opens no transaction of its own. Each statement commits separately unless the caller has set
    ''' Command.Transaction, so a failure partway through InsertRotaFis leaves the rows already
    ''' written in place.
    ''' </summary>
    Public Class ManageRota
        Inherits ModelRota
        ''' <summary>
        ''' Shared by every method, and each method replaces CommandText before executing.
        ''' </summary>
        Private Command As SqlCommand
        Private MasterName As String
        Private KulKod As String
        Private KulAdi As String
        Private Msg As New Editors.Messages
        Private Con As New Convert
        Private General As Data.Eta.Genel
        Private Mizan As Data.Eta.Mizan
        ''' <summary>
        ''' Needs a command whose connection has a connection string. It opens that connection if
        ''' needed and leaves it open for later calls.
        ''' </summary>
        Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String, _KulAdi As String, _SirketName As String)
            Command = _Command
            ' VB's = treats Nothing as equal to "", so a connection string that is Nothing also
            ' throws here.
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            End If
            ' Open is called for any state other than Open, so a connection the caller has already
            ' opened is reused unchanged.
            If Command.Connection.State = System.Data.ConnectionState.Open Then
            Else
                Command.Connection.Open()
            End If
            MasterName = _MasterName
            KulKod = _KulKod
            KulAdi = _KulAdi
            General = New Eta.Genel(Command)
            Mizan = New Eta.Mizan(Command)
            ' Every statement below interpolates this name as database..table, so it must be set
            ' before any query method runs.
            Islemler.SirketName = _SirketName
        End Sub

        ''' <summary>
        ''' One entry per header processed by InsertRotaFis, holding the header's stored ID and the
        ''' tracking numbers that were generated.
        ''' </summary>
        Public Class IResultRota
            Public Property RefNo As Integer = 0
            Public Property TakipNoları As List(Of TakipNo)
        End Class


        Public Class TakipNo
            Public Property TakipNo As String = ""
        End Class
        ''' <summary>
        ''' Returns one result per input header, in input order. The input objects are changed: new
        ''' headers receive their database ID, and every line receives ROTAFISID and, when it was
        ''' empty, ROTATAKIPNO.
        ''' </summary>
        Public Function InsertRotaFis(RotaFis As List(Of TROTAFIS)) As List(Of IResultRota)
            Try
                Dim IResult As New List(Of IResultRota)
                ' Created once per call, so every IResultRota in the result refers to this same
                ' list. By the end it holds the numbers generated for all headers in the call.
                Dim TakipNolar As New List(Of TakipNo)
                Dim _General As New Data.Eta.Genel(Command)

                For Each rota In RotaFis
                    ' An ID of 0 marks a header that is not yet stored; any other value is updated
                    ' in place by ID.
                    If rota.ID = 0 Then
                        ' The trailing SELECT SCOPE_IDENTITY() returns the identity created by
                        ' this insert, which ExecuteScalar reads back as the new header ID.
                        Command.CommandText = $"INSERT INTO {Islemler.SirketName}..TROTAFIS(ROTATAR,ROTAADI,
                        ROTATIPI,ROTACALFLAG,ROTATOPMESAFE,ROTATOPSURE,ROTASURUCUKOD,ROTAPLAKA,ROTAARACBASKM,ROTAARACBITKM,ROTAOZKOD1,
                        ROTAOZKOD2,ROTAOZKOD3,ROTAACIK1,ROTAACIK2,ROTAACIK3,ROTAURL,ROTAIPTALFLAG,ROTAEKLEYEN,
                        ROTAEKLEMETAR,ROTAGUNCELLEYEN,ROTAGUNCELLEMETAR) 
                        VALUES(@ROTATAR,@ROTAADI,
                        @ROTATIPI,@ROTACALFLAG,@ROTATOPMESAFE,@ROTATOPSURE,@ROTASURUCUKOD,@ROTAPLAKA,@ROTAARACBASKM,@ROTAARACBITKM,@ROTAOZKOD1,
                        @ROTAOZKOD2,@ROTAOZKOD3,@ROTAACIK1,@ROTAACIK2,@ROTAACIK3,@ROTAURL,@ROTAIPTALFLAG,@ROTAEKLEYEN,
                        @ROTAEKLEMETAR,@ROTAGUNCELLEYEN,@ROTAGUNCELLEMETAR) SELECT SCOPE_IDENTITY()"
                        ' Cleared because the shared command still holds the previous statement's
                        ' parameters; adding the same names again would duplicate them.
                        Command.Parameters.Clear()
                        Command.Parameters.AddWithValue("@ROTATAR", rota.ROTATAR)
                        ' Null strings are sent as "", because a parameter whose value is Nothing
                        ' counts as not supplied and the statement fails.
                        Command.Parameters.AddWithValue("@ROTAADI", If(rota.ROTAADI, ""))
                        Command.Parameters.AddWithValue("@ROTATIPI", rota.ROTATIPI)
                        Command.Parameters.AddWithValue("@ROTACALFLAG", rota.ROTACALFLAG)
                        Command.Parameters.AddWithValue("@ROTATOPMESAFE", rota.ROTATOPMESAFE)
                        Command.Parameters.AddWithValue("@ROTATOPSURE", If(rota.ROTATOPSURE, ""))
                        Command.Parameters.AddWithValue("@ROTASURUCUKOD", If(rota.ROTASURUCUKOD, ""))
                        Command.Parameters.AddWithValue("@ROTAPLAKA", If(rota.ROTAPLAKA, ""))
                        Command.Parameters.AddWithValue("@ROTAARACBASKM", If(rota.ROTAARACBASKM, ""))
                        Command.Parameters.AddWithValue("@ROTAARACBITKM", If(rota.ROTAARACBITKM, ""))
                        Command.Parameters.AddWithValue("@ROTAOZKOD1", If(rota.ROTAOZKOD1, ""))
                        Command.Parameters.AddWithValue("@ROTAOZKOD2", If(rota.ROTAOZKOD2, ""))
                        Command.Parameters.AddWithValue("@ROTAOZKOD3", If(rota.ROTAOZKOD3, ""))
                        Command.Parameters.AddWithValue("@ROTAACIK1", If(rota.ROTAACIK1, ""))
                        Command.Parameters.AddWithValue("@ROTAACIK2", If(rota.ROTAACIK2, ""))
                        Command.Parameters.AddWithValue("@ROTAACIK3", If(rota.ROTAACIK3, ""))
                        Command.Parameters.AddWithValue("@ROTAURL", If(rota.ROTAURL, ""))
                        Command.Parameters.AddWithValue("@ROTAIPTALFLAG", rota.ROTAIPTALFLAG)
                        Command.Parameters.AddWithValue("@ROTAEKLEYEN", rota.ROTAEKLEYEN)
                        Command.Parameters.AddWithValue("@ROTAEKLEMETAR", rota.ROTAEKLEMETAR)
                        Command.Parameters.AddWithValue("@ROTAGUNCELLEYEN", If(rota.ROTAGUNCELLEYEN, ""))
                        Command.Parameters.AddWithValue("@ROTAGUNCELLEMETAR", rota.ROTAGUNCELLEMETAR)
                        ' CInt converts the decimal returned by SCOPE_IDENTITY. The value is
                        ' stored on the input object so the lines below can point to it.
                        rota.ID = CInt(Command.ExecuteScalar())
                    Else
                        ' ROTATAR, ROTAEKLEYEN and ROTAEKLEMETAR are not in the SET list, so the
                        ' route date and the creation fields keep their first inserted values.
                        Command.CommandText = $"UPDATE {Islemler.SirketName}..TROTAFIS SET
                        ROTAADI =@ROTAADI,
                        ROTATIPI =@ROTATIPI,
                        ROTACALFLAG =@ROTACALFLAG,
                        ROTATOPMESAFE =@ROTATOPMESAFE,
                        ROTATOPSURE =@ROTATOPSURE,
                        ROTASURUCUKOD =@ROTASURUCUKOD,
                        ROTAPLAKA =@ROTAPLAKA,
                        ROTAARACBASKM =@ROTAARACBASKM,
                        ROTAARACBITKM =@ROTAARACBITKM,
                        ROTAOZKOD1 =@ROTAOZKOD1,
                        ROTAOZKOD2 =@ROTAOZKOD2,
                        ROTAOZKOD3 =@ROTAOZKOD3,
                        ROTAACIK1 =@ROTAACIK1,
                        ROTAACIK2 =@ROTAACIK2, 
                        ROTAACIK3 =@ROTAACIK3, 
                        ROTAURL =@ROTAURL,
                        ROTAIPTALFLAG =@ROTAIPTALFLAG,
                        ROTAGUNCELLEYEN =@ROTAGUNCELLEYEN,
                        ROTAGUNCELLEMETAR =@ROTAGUNCELLEMETAR
                        WHERE ID={rota.ID}"
                        Command.Parameters.Clear()
                        Command.Parameters.AddWithValue("@ROTAADI", If(rota.ROTAADI, ""))
                        Command.Parameters.AddWithValue("@ROTATIPI", rota.ROTATIPI)
                        Command.Parameters.AddWithValue("@ROTACALFLAG", rota.ROTACALFLAG)
                        Command.Parameters.AddWithValue("@ROTATOPMESAFE", rota.ROTATOPMESAFE)
                        Command.Parameters.AddWithValue("@ROTATOPSURE", If(rota.ROTATOPSURE, ""))
                        Command.Parameters.AddWithValue("@ROTASURUCUKOD", If(rota.ROTASURUCUKOD, ""))
                        Command.Parameters.AddWithValue("@ROTAPLAKA", If(rota.ROTAPLAKA, ""))
                        Command.Parameters.AddWithValue("@ROTAARACBASKM", If(rota.ROTAARACBASKM, ""))
                        Command.Parameters.AddWithValue("@ROTAARACBITKM", If(rota.ROTAARACBITKM, ""))
                        Command.Parameters.AddWithValue("@ROTAOZKOD1", If(rota.ROTAOZKOD1, ""))
                        Command.Parameters.AddWithValue("@ROTAOZKOD2", If(rota.ROTAOZKOD2, ""))
                        Command.Parameters.AddWithValue("@ROTAOZKOD3", If(rota.ROTAOZKOD3, ""))
                        Command.Parameters.AddWithValue("@ROTAACIK1", If(rota.ROTAACIK1, ""))
                        Command.Parameters.AddWithValue("@ROTAACIK2", If(rota.ROTAACIK2, ""))
                        Command.Parameters.AddWithValue("@ROTAACIK3", If(rota.ROTAACIK3, ""))
                        Command.Parameters.AddWithValue("@ROTAURL", If(rota.ROTAURL, ""))
                        Command.Parameters.AddWithValue("@ROTAIPTALFLAG", rota.ROTAIPTALFLAG)
                        Command.Parameters.AddWithValue("@ROTAGUNCELLEYEN", If(rota.ROTAGUNCELLEYEN, ""))
                        Command.Parameters.AddWithValue("@ROTAGUNCELLEMETAR", rota.ROTAGUNCELLEMETAR)
                        Command.ExecuteNonQuery()
                        ' Runs after the header update and removes all existing lines of the
                        ' header; the loop below rewrites them from rota.ROTAHAREKET. Any line
                        ' missing from the input is therefore gone after the save.
                        DeleteRotaHar(rota.ID)
                    End If
                    For Each harekt In rota.ROTAHAREKET
                        harekt.ROTAFISID = rota.ID
                        ' A line that already has a number keeps it and gets no new activity row.
                        ' For example, an update with line A numbered and line B empty rewrites
                        ' both lines, but only B gets a number, an activity row and an entry in
                        ' TakipNolar.
                        If harekt.ROTATAKIPNO = "" Then
                            ' The number must exist before InsertRotaAkt and InsertRotaHar run,
                            ' because both store it.
                            harekt.ROTATAKIPNO = Eta.Genel.GetEtaEvrakNo(Enums.Moduller.Rota, 1, Command)
                            ' Logged with the header's route date, this instance's KulKod and an
                            ' empty reason.
                            InsertRotaAkt(harekt.ROTAFISID, rota.ROTATAR, Enums.RotaDurumu.RotaOlusturuldu, harekt.ROTATAKIPNO, Me.KulKod, "")
                            TakipNolar.Add(New TakipNo With {.TakipNo = harekt.ROTATAKIPNO})
                        End If
                        InsertRotaHar(harekt)
                    Next
                    IResult.Add(New IResultRota With {.RefNo = rota.ID, .TakipNoları = TakipNolar})
                Next
                Return IResult
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Writes one line exactly as given. ROTAFISID must already refer to a stored header, which
        ''' InsertRotaFis ensures by setting it first.
        ''' </summary>
        Public Sub InsertRotaHar(RotaHar As TROTAHAR)
            Try
                Command.CommandText = $"INSERT INTO {Islemler.SirketName}..TROTAHAR(ROTAFISID,ROTASIRANO,ROTATAKIPNO,ROTACARKOD,ROTACARUNVAN,
                ROTAENLEMBOYLAM,ROTADURUM,ROTAKAYNAK,ROTAKAYNAKREFNO) 
                VALUES(@ROTAFISID,@ROTASIRANO,@ROTATAKIPNO,@ROTACARKOD,@ROTACARUNVAN,
                @ROTAENLEMBOYLAM,@ROTADURUM,@ROTAKAYNAK,@ROTAKAYNAKREFNO)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ROTAFISID", RotaHar.ROTAFISID)
                Command.Parameters.AddWithValue("@ROTASIRANO", RotaHar.ROTASIRANO)
                Command.Parameters.AddWithValue("@ROTATAKIPNO", If(RotaHar.ROTATAKIPNO, ""))
                Command.Parameters.AddWithValue("@ROTACARKOD", If(RotaHar.ROTACARKOD, ""))
                Command.Parameters.AddWithValue("@ROTACARUNVAN", If(RotaHar.ROTACARUNVAN, ""))
                Command.Parameters.AddWithValue("@ROTAENLEMBOYLAM", If(RotaHar.ROTAENLEMBOYLAM, ""))
                Command.Parameters.AddWithValue("@ROTADURUM", RotaHar.ROTADURUM)
                Command.Parameters.AddWithValue("@ROTAKAYNAK", RotaHar.ROTAKAYNAK)
                Command.Parameters.AddWithValue("@ROTAKAYNAKREFNO", RotaHar.ROTAKAYNAKREFNO)
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' ROTAAKTTIPI gets the enum value, while ROTAAKTDURUM gets the text from
        ''' Con.EnumToDescriptionStr. The description is KulAdi, then " Tarafından ", then that same
        ''' text. The KulKod written is this parameter, not the field with the same name.
        ''' </summary>
        Public Sub InsertRotaAkt(FisId As Integer, AktTar As Date, AktTipi As Enums.RotaDurumu, AktTakipNo As String, KulKod As String, Neden As String)
            Try
                Command.CommandText = $"INSERT INTO {Islemler.SirketName}..TROTAAKT(ROTAAKTTAR,ROTATAKIPNO,ROTAAKTTIPI,ROTAAKTREFNO,ROTAAKTDURUM,ROTAAKTKULKOD,ROTAAKTACIKLAMA,ROTAAKTNEDEN)
VALUES(@ROTAAKTTAR,@ROTATAKIPNO,@ROTAAKTTIPI,@ROTAAKTREFNO,@ROTAAKTDURUM,@ROTAAKTKULKOD,@ROTAAKTACIKLAMA,@ROTAAKTNEDEN)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ROTAAKTTAR", AktTar)
                Command.Parameters.AddWithValue("@ROTATAKIPNO", AktTakipNo)
                Command.Parameters.AddWithValue("@ROTAAKTTIPI", AktTipi)
                Command.Parameters.AddWithValue("@ROTAAKTREFNO", FisId)
                Command.Parameters.AddWithValue("@ROTAAKTDURUM", Me.Con.EnumToDescriptionStr(AktTipi))
                Command.Parameters.AddWithValue("@ROTAAKTKULKOD", KulKod)
                Command.Parameters.AddWithValue("@ROTAAKTACIKLAMA", Me.KulAdi & " Tarafından " & Me.Con.EnumToDescriptionStr(AktTipi))
                Command.Parameters.AddWithValue("@ROTAAKTNEDEN", Neden)
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Deletes every line of one header. The statement has no placeholders, so any parameters
        ''' left on the command from earlier calls are not used.
        ''' </summary>
        Public Sub DeleteRotaHar(FisId As Integer)
            Try
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TROTAHAR WHERE ROTAFISID=" & FisId & ""
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Reads only headers whose ROTAIPTALFLAG is 0. Their lines are not loaded here;
        ''' GetRotaHarList fetches them for one header at a time.
        ''' </summary>
        Public Function GetRotaFisList() As List(Of TROTAFIS)
            Try
                Dim Liste As New List(Of TROTAFIS)
                Command.CommandText = $"SELECT * FROM {Islemler.SirketName}..TROTAFIS WHERE ROTAIPTALFLAG=0"
                Dim Data As New DataTable
                ' The adapter runs the shared command as its select command. The connection is
                ' already open, so Fill leaves it open afterward.
                Dim Adt As New SqlClient.SqlDataAdapter(Command)
                Adt.Fill(Data)
                Liste = HelperList.DataTableToList(Of TROTAFIS)(Data)
                Return Liste
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the lines of one header as the database yields them. The query has no ORDER BY,
        ''' so ROTASIRANO does not set the order.
        ''' </summary>
        Public Function GetRotaHarList(RotaFisId As Integer) As List(Of TROTAHAR)
            Try
                Dim Liste As New List(Of TROTAHAR)
                Command.CommandText = $"SELECT * FROM {Islemler.SirketName}..TROTAHAR WHERE ROTAFISID={RotaFisId}" & ""
                Dim Data As New DataTable
                Dim Adt As New SqlClient.SqlDataAdapter(Command)
                Adt.Fill(Data)
                Liste = HelperList.DataTableToList(Of TROTAHAR)(Data)
                Return Liste
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
