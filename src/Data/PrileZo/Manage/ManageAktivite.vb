' Reads and writes activity rows (TEKAKT), their related rows (TEKAKTILG), activity types
' (TTANAKTTIP) and activity descriptions (TEKAKTACIK), with every table name prefixed by a catalog
' name. Most methods share one SqlCommand given to the constructor, and each clears its parameters
' and replaces its text before running, so calls on one instance must not overlap. Inserting an
' activity first fills in a sequence number if none is given, then writes the main row, then
' writes the related rows, and builds a default related row when none are supplied. Deleting an
' activity removes the main rows and then the related rows by the same key. The image lookup and
' drawing use their own short-lived connection, built from the connection string of
' Islemler.Command, and they swallow all errors.
Imports DevExpress.XtraEditors
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Data
Imports DevExpress.XtraPivotGrid
Imports System.IO
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports ElleVel.Obredex.Data.PrileZo.MdlAktivite

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Keeps one command and one catalog for the instance's lifetime. No method here disposes the
    ''' shared command, so the caller stays responsible for it and its connection.
    ''' </summary>
    Public Class ManageAktivite

        ''' <summary>
        ''' Shared by every statement except the type-image lookup and InsertAktiviteAciklama, which
        ''' receive or build their own command.
        ''' </summary>
        Private Command As SqlCommand
        ''' <summary>
        ''' Database name placed before "..", so "X" gives X..TEKAKT. It is joined into the SQL text
        ''' rather than passed as a parameter.
        ''' </summary>
        Private Catalog As String = ""
        ''' <summary>
        ''' Used only to turn the activity's date properties into the values sent as date
        ''' parameters.
        ''' </summary>
        Private Con As New Convert

        ''' <summary>
        ''' Rejects a connection with an empty connection string and opens the connection if it is
        ''' not already open. A command whose Connection is Nothing fails here with a
        ''' NullReferenceException.
        ''' </summary>
        Sub New(ByVal _Command As SqlCommand, ByVal _Catalog As String)
            Try
                Command = _Command
                If Command.Connection.ConnectionString = "" Then Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
                If Command.Connection.State = ConnectionState.Open Then
                Else
                    Command.Connection.Open()
                End If

                Catalog = _Catalog
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' An activity is identified by RefNo, Kod and Modul, plus a sequence number within that
        ''' key. A Nothing Kod is stored as "", and a missing RefNo or SiraNo is treated as 0.
        ''' </summary>
        Public Sub InsertAktivite(ByVal List As Aktivite)
            Try
                If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()
                If List.TEKAKTKOD Is Nothing Then List.TEKAKTKOD = ""
                If IsNothing(List.TEKAKTREFNO) Then List.TEKAKTREFNO = 0
                If IsNothing(List.TEKAKTSIRANO) Then List.TEKAKTSIRANO = 0

                ' A SiraNo of 0 means take the next free number: the maximum within the key plus
                ' one, or 1 when the key has no rows. For example, existing numbers 1, 2 and 5
                ' give 6.
                If List.TEKAKTSIRANO = 0 Then
                    Command.Parameters.Clear()
                    Command.CommandText = "select ISNULL(MAX(TEKAKTSIRANO),0)+1 
from " & Catalog & "..TEKAKT WITH(NOLOCK)
where TEKAKTREFNO=@TEKAKTREFNO AND TEKAKTKOD=@TEKAKTKOD AND TEKAKTMODUL=@TEKAKTMODUL"
                    Command.Parameters.AddWithValue("@TEKAKTREFNO", CStr(List.TEKAKTREFNO))
                    Command.Parameters.AddWithValue("@TEKAKTKOD", List.TEKAKTKOD)
                    Command.Parameters.AddWithValue("@TEKAKTMODUL", CStr(List.TEKAKTMODUL))

                    ' The number is written back into List, so the caller sees it and the default
                    ' related row built below uses it.
                    List.TEKAKTSIRANO = CInt(Command.ExecuteScalar())

                End If
                ' Clearing is required because the parameters from the sequence query are still on
                ' the shared command.
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Catalog & "..TEKAKT(TEKAKTREFNO,TEKAKTKOD,TEKAKTSIRANO,TEKAKTMODUL,TEKAKTTAMAM,TEKAKTTAR,TEKAKTNOT,
TEKAKTHATIRLAT,TEKAKTHATTAR,TEKAKTHATNOT,TEKAKTEKLEYEN,TEKAKTGUNCELLEYEN,TEKAKTEKLEMETAR,TEKAKTGUNCELLEMETAR,TEKAKTDURUMU,TEKAKTNEDEN,
TEKAKTOKMESAJ,TEKAKTENLEM,TEKAKTBOYLAM) VALUES(@TEKAKTREFNO,@TEKAKTKOD,@TEKAKTSIRANO,@TEKAKTMODUL,
@TEKAKTTAMAM,@TEKAKTTAR,@TEKAKTNOT,@TEKAKTHATIRLAT,
@TEKAKTHATTAR,@TEKAKTHATNOT,@TEKAKTEKLEYEN,@TEKAKTGUNCELLEYEN,
@TEKAKTEKLEMETAR,@TEKAKTGUNCELLEMETAR,
@TEKAKTDURUMU,@TEKAKTNEDEN,@TEKAKTOKMESAJ,@TEKAKTENLEM,@TEKAKTBOYLAM)"
                ' Numbers and enum values are sent as strings, and SQL Server converts them to the
                ' column types. Nothing strings are replaced with "", because ADO.NET treats a
                ' parameter whose value is Nothing as not supplied.
                Command.Parameters.AddWithValue("@TEKAKTREFNO", CStr(List.TEKAKTREFNO))
                Command.Parameters.AddWithValue("@TEKAKTKOD", List.TEKAKTKOD)
                Command.Parameters.AddWithValue("@TEKAKTSIRANO", CStr(List.TEKAKTSIRANO))
                Command.Parameters.AddWithValue("@TEKAKTMODUL", CStr(List.TEKAKTMODUL))
                Command.Parameters.AddWithValue("@TEKAKTTAMAM", CStr(List.TEKAKTTAMAM))
                Command.Parameters.AddWithValue("@TEKAKTTAR", Con.DateToSting(List.TEKAKTTAR, True))
                Command.Parameters.AddWithValue("@TEKAKTNOT", If(List.TEKAKTNOT, ""))
                Command.Parameters.AddWithValue("@TEKAKTHATIRLAT", CStr(List.TEKAKTHATIRLAT))
                Command.Parameters.AddWithValue("@TEKAKTHATTAR", Con.DateToSting(List.TEKAKTHATTAR, True))
                Command.Parameters.AddWithValue("@TEKAKTHATNOT", If(List.TEKAKTHATNOT, ""))
                Command.Parameters.AddWithValue("@TEKAKTEKLEYEN", If(List.TEKAKTEKLEYEN, ""))
                Command.Parameters.AddWithValue("@TEKAKTGUNCELLEYEN", If(List.TEKAKTGUNCELLEYEN, ""))
                Command.Parameters.AddWithValue("@TEKAKTEKLEMETAR", Con.DateToSting(List.TEKAKTEKLEMETAR, True))
                Command.Parameters.AddWithValue("@TEKAKTGUNCELLEMETAR", Con.DateToSting(List.TEKAKTGUNCELLEMETAR, True))
                Command.Parameters.AddWithValue("@TEKAKTDURUMU", If(List.TEKAKTDURUMU, ""))
                Command.Parameters.AddWithValue("@TEKAKTNEDEN", CStr(List.TEKAKTNEDEN))
                Command.Parameters.AddWithValue("@TEKAKTOKMESAJ", If(List.TEKAKTOKMESAJ, ""))
                Command.Parameters.AddWithValue("@TEKAKTENLEM", If(List.TEKAKTENLEM, ""))
                Command.Parameters.AddWithValue("@TEKAKTBOYLAM", If(List.TEKAKTBOYLAM, ""))
                Command.ExecuteNonQuery()
                ' When no related rows are given, one row is built from the activity's own key. It
                ' is marked complete, and its SATKOD is set to the creator (EKLEYEN). The list is
                ' attached to List, so the caller can see it.
                If (List.LISTILGILI Is Nothing) Then
                    Dim T As New List(Of Ilgili)
                    Dim X As New Ilgili With {.TEKAKTILGKOD = List.TEKAKTKOD, .TEKAKTILGSIRANO = List.TEKAKTSIRANO, .TEKAKTILGMODUL = List.TEKAKTMODUL, .TEKAKTILGREFNO = List.TEKAKTREFNO, .TEKAKTILGTAMAM = True, .TEKAKTILGSATKOD = List.TEKAKTEKLEYEN}
                    T.Add(X)
                    List.LISTILGILI = T
                End If
                ' Related rows are written after the main row with no transaction here, so a
                ' failure in this call leaves the main row already inserted.
                InsertAktiviteIlgili(List.LISTILGILI)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Runs one INSERT per item on the shared command and does not open the connection itself.
        ''' An empty list inserts nothing, and a Nothing list throws. Keys are stored as given and
        ''' are not checked against TEKAKT.
        ''' </summary>
        Public Sub InsertAktiviteIlgili(ByVal List As List(Of Ilgili))
            Try
                For Each S In List
                    Command.Parameters.Clear()
                    Command.CommandText = "INSERT INTO " & Catalog & "..TEKAKTILG(TEKAKTILGSATKOD,TEKAKTILGREFNO,TEKAKTILGSIRANO,TEKAKTILGTAMAM,
TEKAKTILGKOD,TEKAKTILGMODUL) VALUES(@TEKAKTILGSATKOD,@TEKAKTILGREFNO,@TEKAKTILGSIRANO,
@TEKAKTILGTAMAM,@TEKAKTILGKOD,@TEKAKTILGMODUL)"
                    Command.Parameters.AddWithValue("@TEKAKTILGSATKOD", If(S.TEKAKTILGSATKOD, ""))
                    Command.Parameters.AddWithValue("@TEKAKTILGREFNO", CStr(S.TEKAKTILGREFNO))
                    Command.Parameters.AddWithValue("@TEKAKTILGSIRANO", CStr(S.TEKAKTILGSIRANO))
                    Command.Parameters.AddWithValue("@TEKAKTILGTAMAM", CStr(S.TEKAKTILGTAMAM))
                    Command.Parameters.AddWithValue("@TEKAKTILGKOD", If(S.TEKAKTILGKOD, ""))
                    Command.Parameters.AddWithValue("@TEKAKTILGMODUL", CStr(S.TEKAKTILGMODUL))
                    Command.ExecuteNonQuery()
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Aktivite tiplerini getirir.
        ''' </summary>
        ''' <returns>List of AktiviteTip objects.</returns>
        Public Function GetAktiviteTip() As List(Of AktiviteTip)
            ' Returns only active types (AKTIF = 1), ordered by ID. An empty table gives an empty
            ' list, not Nothing.
            Dim L As New List(Of AktiviteTip)

            If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()
            Try
                Command.CommandText = "SELECT * FROM " & Catalog & "..TTANAKTTIP WITH(NOLOCK) WHERE AKTIF = 1 ORDER BY ID"

                ' The reader is closed after the loop so the shared connection can run its next
                ' command, because a connection allows one open reader at a time by default.
                Dim dr As SqlDataReader = Command.ExecuteReader()
                While dr.Read()
                    Dim aktTip As New AktiviteTip
                    aktTip.ID = CType(dr("ID"), Integer)
                    aktTip.AKTIF = CType(dr("AKTIF"), Integer)
                    aktTip.ACIKLAMA = dr("ACIKLAMA").ToString().Trim()
                    ' A null image leaves RESIM at its default. A value that cannot be cast to a
                    ' byte array becomes Nothing, so the rest of the list is still read.
                    If Not IsDBNull(dr("RESIM")) Then
                        Try
                            aktTip.RESIM = CType(dr("RESIM"), Byte())
                        Catch ex As Exception
                            aktTip.RESIM = Nothing
                        End Try
                    End If
                    L.Add(aktTip)
                End While
                dr.Close()
                If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()
            Catch ex As Exception
                Throw ex
            End Try
            Return L
        End Function
        ''' <summary>
        ''' The delete filters by RefNo, Kod and module. SiraNo 0 removes every sequence number under
        ''' that key, and any other value removes just that one.
        ''' </summary>
        Public Sub DeleteAktivite(ByVal Mdl As Enums.Moduller, ByVal Kod As String, ByVal RefNo As Integer, ByVal SiraNo As Integer)
            Try
                If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()
                If Kod Is Nothing Then Kod = ""
                Dim SrN As String = ""
                ' When SiraNo is 0, SrN stays empty and the filter is left out. @SiraNo is still
                ' added below, and SQL Server accepts an unused parameter.
                If SiraNo = 0 Then Else SrN = " AND TEKAKTSIRANO=@SiraNo"

                Command.Parameters.Clear()
                Command.CommandText = "DELETE FROM " & Catalog & "..TEKAKT WHERE TEKAKTREFNO=@RefNo
AND TEKAKTKOD=@Kod AND TEKAKTMODUL=@Modul " & SrN & ""
                Command.Parameters.AddWithValue("@RefNo", CStr(RefNo))
                Command.Parameters.AddWithValue("@Kod", Kod)
                Command.Parameters.AddWithValue("@Modul", CStr(Mdl))
                Command.Parameters.AddWithValue("@SiraNo", CStr(SiraNo))
                Command.ExecuteNonQuery()
                ' Related rows are removed with the same key and the same SiraNo rule. Kod has
                ' already been changed from Nothing to "" at this point.
                DeleteAktiviteIlgili(Mdl, Kod, RefNo, SiraNo)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Looks up the image by the type's description text, not its ID. It uses a new connection
        ''' of its own, so the shared command's text and parameters are left untouched. It returns
        ''' Nothing when no active row matches, when the image is null, or when any error occurs.
        ''' </summary>
        Public Function GetAktiviteTipResim(ByVal aktiviteTipi As String) As Byte()
            Try
                Using conn As New SqlClient.SqlConnection(Islemler.Command.Connection.ConnectionString)
                    If conn.State = ConnectionState.Open Then conn.Close()
                    conn.Open()
                    Using sqlCmd As New SqlClient.SqlCommand()
                        sqlCmd.Connection = conn
                        sqlCmd.CommandText = "SELECT RESIM FROM " & Catalog & "..TTANAKTTIP WITH(NOLOCK) WHERE ACIKLAMA = @aktiviteTipi AND AKTIF = 1"
                        sqlCmd.Parameters.AddWithValue("@aktiviteTipi", aktiviteTipi)
                        Dim result As Object = sqlCmd.ExecuteScalar()
                        If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                            Return DirectCast(result, Byte())
                        End If
                    End Using
                End Using
            Catch ex As Exception
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Runs one database query for each painted cell. The image is scaled to 16x16 and drawn at
        ''' the cell's top-left corner.
        ''' </summary>
        Public Sub DrawAktiviteTipImage(e As RowCellCustomDrawEventArgs)
            Try
                ' A Nothing cell value throws here, and the Catch below swallows it, so nothing is
                ' drawn for that cell.
                Dim aktiviteTipi As String = e.CellValue.ToString().Trim()
                Dim imageBytes As Byte() = GetAktiviteTipResim(aktiviteTipi)

                If imageBytes IsNot Nothing AndAlso imageBytes.Length > 0 Then
                    Using ms As New MemoryStream(imageBytes)
                        Using originalImage As Image = Image.FromStream(ms)

                            ' The stream, the source image and the scaled bitmap are all disposed
                            ' once the image has been drawn.
                            Using smallImage As Bitmap = New Bitmap(16, 16)
                                Using g As Graphics = Graphics.FromImage(smallImage)
                                    g.DrawImage(originalImage, 0, 0, 16, 16)
                                End Using

                                e.Cache.DrawImage(smallImage, e.Bounds.Location)
                            End Using
                        End Using
                    End Using
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Can also be called on its own. A Nothing Kod is sent as "" so it matches rows stored by
        ''' InsertAktivite.
        ''' </summary>
        Public Sub DeleteAktiviteIlgili(ByVal Mdl As Enums.Moduller, ByVal Kod As String, ByVal RefNo As Integer, ByVal SiraNo As Integer)
            Try
                If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()
                Dim SrN As String = ""
                ' A zero SiraNo deletes every related row for RefNo, Kod and module, the same as
                ' DeleteAktivite.
                If SiraNo = 0 Then Else SrN = " AND TEKAKTILGSIRANO=@SiraNo"
                Command.Parameters.Clear()
                Command.CommandText = "DELETE FROM " & Catalog & "..TEKAKTILG WHERE TEKAKTILGREFNO=@RefNo AND TEKAKTILGKOD=@Kod AND TEKAKTILGMODUL=@Modul " & SrN & ""
                Command.Parameters.AddWithValue("@RefNo", CStr(RefNo))
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.Parameters.AddWithValue("@Modul", CStr(Mdl))
                Command.Parameters.AddWithValue("@SiraNo", CStr(SiraNo))

                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Runs two queries with the same four parameters: first the related rows through an
        ''' adapter, then the first matching main row. SiraNo must match exactly, so 0 finds only
        ''' rows stored with 0. When no main row exists, a new Aktivite with default values is
        ''' returned, LISTILGILI is left unset and the related rows read first are dropped.
        ''' </summary>
        Public Function SelectAktivite(ByVal Kod As String, ByVal sirano As Integer, ByVal refno As Integer, ByVal modul As Enums.Moduller) As Aktivite
            Try

                Command.Parameters.Clear()
                If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()

                Dim L As New Aktivite

                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.Parameters.AddWithValue("@SiraNo", CStr(sirano))
                Command.Parameters.AddWithValue("@RefNo", CStr(refno))
                Command.Parameters.AddWithValue("@Modul", CStr(modul))
                Command.CommandText = "SELECT * FROM " & Catalog & "..TEKAKTILG WITH(NOLOCK)
WHERE TEKAKTILGKOD=@Kod AND TEKAKTILGSIRANO=@SiraNo 
AND TEKAKTILGREFNO=@RefNo AND TEKAKTILGMODUL=@Modul"

                Dim TD As New DataTable
                ' Because the connection is already open, Fill leaves it open afterwards, and the
                ' reader below can reuse it.
                Dim DrAdp As New SqlDataAdapter(Command)
                DrAdp.Fill(TD)
                Dim L_Ilg As New List(Of Ilgili)
                If TD.Rows.Count > 0 Then
                    For i As Integer = 0 To TD.Rows.Count - 1
                        L_Ilg.Add(New Ilgili With {
                                  .TEKAKTILGKOD = TD(i)("TEKAKTILGKOD").ToString.Trim,
                                  .TEKAKTILGMODUL = CType(TD(i)("TEKAKTILGMODUL").ToString.Trim, Enums.Moduller),
                                  .TEKAKTILGREFNO = TD(i)("TEKAKTILGREFNO").ToString.Trim,
                                  .TEKAKTILGSATKOD = TD(i)("TEKAKTILGSATKOD").ToString.Trim,
                                  .TEKAKTILGSIRANO = TD(i)("TEKAKTILGSIRANO").ToString.Trim,
                                  .TEKAKTILGTAMAM = TD(i)("TEKAKTILGTAMAM").ToString.Trim
                                  })
                    Next
                End If

                ' The parameters are not cleared, so the values bound for the related-row query
                ' also filter this one.
                Command.CommandText = "select top 1 * from " & Catalog & "..TEKAKT WITH(NOLOCK)
WHERE TEKAKTKOD=@Kod AND TEKAKTSIRANO=@SiraNo AND TEKAKTREFNO=@RefNo AND TEKAKTMODUL=@Modul"

                Using Dr As SqlDataReader = Command.ExecuteReader
                    If Dr.Read = True Then
                        L.TEKAKTREFNO = CType(Dr("TEKAKTREFNO").ToString.Trim, Integer)
                        L.TEKAKTKOD = Dr("TEKAKTKOD").ToString.Trim
                        L.TEKAKTSIRANO = Dr("TEKAKTSIRANO").ToString.Trim
                        L.TEKAKTMODUL = CType(Dr("TEKAKTMODUL").ToString.Trim, Enums.Moduller)
                        L.TEKAKTTAMAM = Dr("TEKAKTTAMAM").ToString.Trim
                        L.TEKAKTTAR = Dr("TEKAKTTAR").ToString.Trim
                        L.TEKAKTNOT = Dr("TEKAKTNOT").ToString.Trim
                        L.TEKAKTHATIRLAT = Dr("TEKAKTHATIRLAT").ToString.Trim
                        ' A DBNull column reads as "", and that case is replaced with the fixed
                        ' text "1900-01-01 00:00:00.000".
                        L.TEKAKTHATTAR = If(Dr("TEKAKTHATTAR").ToString.Trim = "" Or Dr("TEKAKTHATTAR") Is Nothing, "1900-01-01 00:00:00.000", Dr("TEKAKTHATTAR").ToString.Trim)
                        L.TEKAKTHATNOT = Dr("TEKAKTHATNOT").ToString.Trim
                        L.TEKAKTEKLEYEN = Dr("TEKAKTEKLEYEN").ToString.Trim
                        L.TEKAKTGUNCELLEYEN = Dr("TEKAKTGUNCELLEYEN").ToString.Trim
                        L.TEKAKTEKLEMETAR = Dr("TEKAKTEKLEMETAR").ToString.Trim
                        L.TEKAKTGUNCELLEMETAR = Dr("TEKAKTGUNCELLEMETAR").ToString.Trim
                        L.TEKAKTDURUMU = Dr("TEKAKTDURUMU").ToString.Trim
                        ' An empty or null TEKAKTNEDEN fails this Integer conversion and throws to
                        ' the caller.
                        L.TEKAKTNEDEN = CType(Dr("TEKAKTNEDEN").ToString.Trim, Integer)
                        L.TEKAKTOKMESAJ = Dr("TEKAKTOKMESAJ").ToString.Trim
                        L.LISTILGILI = L_Ilg
                        Dr.Close()
                    Else
                        Dr.Close()
                    End If
                End Using

                Return L
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Uses the komut and _catalog passed in, not the instance's fields. An id of 0 inserts a
        ''' new description row, and any other id updates the row whose TEKACIKID equals it. The
        ''' connection is always closed and reopened first.
        ''' </summary>
        Public Sub InsertAktiviteAciklama(ByVal komut As SqlClient.SqlCommand, ByVal id As Integer,
                                     ByVal aciklama As String, TekAcikKod As String,
                                     RefNo As String, SiraNo As String, Modul As Integer, _catalog As String,
                                     _kulKod As String)
            Try
                If komut.Connection.State = ConnectionState.Open Then komut.Connection.Close()
                komut.Connection.Open()
                komut.Connection = komut.Connection
                komut.Parameters.Clear()
                If id = 0 Then
                    komut.CommandText = "INSERT INTO " & _catalog & "..TEKAKTACIK([TEKACIKKULKOD], 
[TEKACIKACIKLAMA], [TEKACIKILKTAR], [TEKACIKSONTAR], [TEKACIKKOD], [TEKACIKREFNO],
[TEKACIKSIRANO], [TEKACIKMODUL])
VALUES(@KulKod,@Aciklama,
@IlkTar,
@SonTar,@Kod,@RefNo,
@SiraNo,@Modul)"
                    komut.Parameters.AddWithValue("@KulKod", If(_kulKod, ""))
                    ' A Nothing aciklama throws on Trim before any SQL runs.
                    komut.Parameters.AddWithValue("@Aciklama", aciklama.Trim)
                    ' Both times use the local clock in the format yyyyMMdd HH:mm:ss, eight date
                    ' digits then the time, as text. The update below changes only SonTar, so
                    ' IlkTar keeps the time of the first insert.
                    komut.Parameters.AddWithValue("@IlkTar", Now.ToString("yyyyMMdd HH:mm:ss"))
                    komut.Parameters.AddWithValue("@SonTar", Now.ToString("yyyyMMdd HH:mm:ss"))
                    komut.Parameters.AddWithValue("@Kod", If(TekAcikKod, ""))
                    komut.Parameters.AddWithValue("@RefNo", If(RefNo, ""))
                    komut.Parameters.AddWithValue("@SiraNo", If(SiraNo, ""))
                    komut.Parameters.AddWithValue("@Modul", CStr(Modul))
                    komut.ExecuteNonQuery()
                Else
                    komut.CommandText = "UPDATE " & _catalog & "..TEKAKTACIK SET TEKACIKKULKOD=@KulKod,
TEKACIKACIKLAMA=@Aciklama, TEKACIKSONTAR=@SonTar,
TEKACIKKOD=@Kod,TEKACIKREFNO=@RefNo,TEKACIKSIRANO=@SiraNo,TEKACIKMODUL=@Modul WHERE TEKACIKID=@Id"
                    komut.Parameters.AddWithValue("@KulKod", If(_kulKod, ""))
                    komut.Parameters.AddWithValue("@Aciklama", aciklama.Trim)
                    komut.Parameters.AddWithValue("@SonTar", Now.ToString("yyyyMMdd HH:mm:ss"))
                    komut.Parameters.AddWithValue("@Kod", If(TekAcikKod, ""))
                    komut.Parameters.AddWithValue("@RefNo", If(RefNo, ""))
                    komut.Parameters.AddWithValue("@SiraNo", If(SiraNo, ""))
                    komut.Parameters.AddWithValue("@Modul", CStr(Modul))
                    komut.Parameters.AddWithValue("@Id", CStr(id))
                    komut.ExecuteNonQuery()
                End If
                ' The connection is left closed. If komut is the instance's shared command, the
                ' other methods reopen it when they find it Closed.
                If komut.Connection.State = ConnectionState.Open Then komut.Connection.Close()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class

End Namespace
