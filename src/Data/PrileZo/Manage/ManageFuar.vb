Imports System.Data.SqlClient
Imports System.IO
Imports System.Linq.Expressions
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Globals.Convert
Imports ElleVel.Obredex.IO

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Wraps one SqlCommand and a database name so that fair records (a TFUARFIS header with
    ''' TFUARHAR detail rows) can be saved or deleted. Every method reuses that same command object,
    ''' so each one clears its parameters before it sets new SQL text.
    ''' </summary>
    Public Class ManageFuar
        Inherits ModelFuar


        ''' <summary>
        ''' This command is shared by all methods. Any transaction attached to it also applies to
        ''' DeleteFuarHar and DeleteFuarFis, including when FuarKayitOlustur calls them.
        ''' </summary>
        Private Command As SqlClient.SqlCommand
        ''' <summary>
        ''' Put in front of table names as "Catalog..TABLE", so statements target that database and
        ''' its default schema rather than the connection's current one.
        ''' </summary>
        Private Catalog As String
        Private Con As New Convert
        ''' <summary>
        ''' Rejects a command whose connection string is empty and opens the connection if it is not
        ''' already open. The object is therefore ready to run statements straight after
        ''' construction.
        ''' </summary>
        Sub New(_Command As SqlCommand, _Catalog As String)
            Try
                Command = _Command
                If Command.Connection.ConnectionString = "" Then Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
                If Not (Command.Connection.State = ConnectionState.Open) Then Command.Connection.Open()
                Catalog = _Catalog

            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Returned once per saved record and carries the header ID that the record ended up with.
        ''' </summary>
        Public Class ResultFuar
            Public Property RefNo As Integer
        End Class

        ''' <summary>
        ''' Saves each header in input order. An item with nonzero ID is updated, and an item with
        ''' ID 0 is inserted and gets its new identity. Its card-image folder and files follow, then
        ''' its detail rows are replaced. For input IDs {0, 17} the result could be {58, 17}, in the
        ''' same order as the input.
        ''' </summary>
        Public Function FuarKayitOlustur(model As List(Of TFUARFIS)) As List(Of ResultFuar)
            Dim Tran As SqlTransaction = Nothing
            Try
                Dim List As New List(Of ResultFuar)
                Dim RefNo As Integer
                If Command.Connection.State = ConnectionState.Closed Then Command.Connection.Open()
                ' A transaction is started only when the caller has not attached one. If the
                ' caller has, committing or rolling back is left to the caller.
                If Command.Transaction Is Nothing Then
                    Tran = Command.Connection.BeginTransaction()
                    Command.Transaction = Tran
                End If

                Dim FS As New FileSystem
                For Each item In model
                    ' ID 0 marks a record that is not yet in the table.
                    RefNo = item.ID
                    If RefNo <> 0 Then
                        Command.Parameters.Clear()
                        Command.CommandText = "UPDATE " & Catalog & "..TFUARFIS SET 
                    FUARADI = @FUARADI,
                    GORUSMEYAPAN = @GORUSMEYAPAN,
                    TARIH = @TARIH,
                    FIRMAADI = @FIRMAADI,
                    ULKE = @ULKE,
                    ADSOYAD = @ADSOYAD,
                    UNVAN = @UNVAN,
                    MAIL = @MAIL,
                    TELEFON = @TELEFON,
                    ONERIKOD = @ONERIKOD,
                    DIL = @DIL,
                    ONCELIK = @ONCELIK,
                    ZIYARETCITIPI = @ZIYARETCITIPI,
                    AKTIVITETIPI = @AKTIVITETIPI,
                    NOTLAR = @NOTLAR,
                    WEB = @WEB
                    WHERE ID = @ID"

                        With Command.Parameters
                            .AddWithValue("@FUARADI", item.FUARADI)
                            .AddWithValue("@GORUSMEYAPAN", item.GORUSMEYAPAN)
                            ' The update and insert branches both pass TARIH through the same
                            ' Con.DateToSting call, so both store the date in the same form.
                            .AddWithValue("@TARIH", Con.DateToSting(CStr(item.TARIH), True))
                            .AddWithValue("@FIRMAADI", item.FIRMAADI)
                            .AddWithValue("@ULKE", item.ULKE)
                            .AddWithValue("@ADSOYAD", item.ADSOYAD)
                            .AddWithValue("@UNVAN", item.UNVAN)
                            .AddWithValue("@MAIL", item.MAIL)
                            .AddWithValue("@TELEFON", item.TELEFON)
                            .AddWithValue("@ONERIKOD", item.ONERIKOD)
                            .AddWithValue("@DIL", item.DIL)
                            .AddWithValue("@ONCELIK", item.ONCELIK)
                            .AddWithValue("@ZIYARETCITIPI", item.ZIYARETCITIPI)
                            .AddWithValue("@AKTIVITETIPI", item.AKTIVITETIPI)
                            .AddWithValue("@NOTLAR", item.NOTLAR)
                            .AddWithValue("@WEB", item.WEB)
                            .AddWithValue("@ID", RefNo)
                        End With

                        Command.ExecuteNonQuery()
                    Else
                        Command.Parameters.Clear()
                        Command.CommandText = "INSERT INTO " & Catalog & "..TFUARFIS 
                    (FUARADI, GORUSMEYAPAN, TARIH, FIRMAADI, ULKE, ADSOYAD, UNVAN, MAIL, TELEFON, ONCELIK, ZIYARETCITIPI, AKTIVITETIPI, NOTLAR, WEB,ONERIKOD,DIL)
                    VALUES 
                    (@FUARADI, @GORUSMEYAPAN, @TARIH, @FIRMAADI, @ULKE, @ADSOYAD, @UNVAN, @MAIL, @TELEFON, @ONCELIK, @ZIYARETCITIPI, @AKTIVITETIPI, @NOTLAR, @WEB,@ONERIKOD,@DIL);
                    SELECT SCOPE_IDENTITY()"

                        With Command.Parameters
                            .AddWithValue("@FUARADI", item.FUARADI)
                            .AddWithValue("@GORUSMEYAPAN", item.GORUSMEYAPAN)
                            .AddWithValue("@TARIH", Con.DateToSting(CStr(item.TARIH), True))
                            .AddWithValue("@FIRMAADI", item.FIRMAADI)
                            .AddWithValue("@ULKE", item.ULKE)
                            .AddWithValue("@ADSOYAD", item.ADSOYAD)
                            .AddWithValue("@UNVAN", item.UNVAN)
                            .AddWithValue("@MAIL", item.MAIL)
                            .AddWithValue("@TELEFON", item.TELEFON)
                            .AddWithValue("@ONERIKOD", item.ONERIKOD)
                            .AddWithValue("@DIL", item.DIL)
                            .AddWithValue("@ONCELIK", item.ONCELIK)
                            .AddWithValue("@ZIYARETCITIPI", item.ZIYARETCITIPI)
                            .AddWithValue("@AKTIVITETIPI", item.AKTIVITETIPI)
                            .AddWithValue("@NOTLAR", item.NOTLAR)
                            .AddWithValue("@WEB", item.WEB)
                        End With

                        ' The batch ends with SELECT SCOPE_IDENTITY(), so the scalar is the
                        ' identity created by this INSERT. It is converted to Integer to become
                        ' RefNo.
                        RefNo = CInt(Command.ExecuteScalar)
                    End If
                    ' Each record gets its own subfolder named after its ID. For example, path
                    ' "C:\Kart" and RefNo 58 give "C:\Kart\58". The folder is created only when
                    ' the path is not blank and the folder is missing.
                    Dim KartVizitFile As String = item.KARTVIZITPATH & "\" & RefNo
                    If item.KARTVIZITPATH.ToString.Trim <> "" AndAlso Not My.Computer.FileSystem.DirectoryExists(KartVizitFile) Then
                        My.Computer.FileSystem.CreateDirectory(KartVizitFile)
                    End If
                    ' Existing detail rows are removed before the item's rows are inserted again,
                    ' so a re-save replaces them instead of doubling them. For a new record
                    ' nothing matches.
                    DeleteFuarHar(RefNo)
                    ' Characters not allowed in file names split the firm name and are joined back
                    ' with "_". For example, "A/B Ltd" becomes "A_B Ltd", and the front image is
                    ' named "A_B Ltd-58-on.png".
                    Dim FirmaDosyaAdi As String = DosyaAdiParcasi(item.FIRMAADI)
                    If item.KARTVIZITON.ToString.Trim <> "" And item.KARTVIZITPATH.ToString.Trim <> "" Then
                        ' Files are written outside the database transaction, so a later rollback
                        ' does not remove them.
                        FS.Upload(item.KARTVIZITON, item.KARTVIZITPATH & "\" & RefNo, FirmaDosyaAdi & "-" & RefNo & "-on.png", True)
                    End If

                    If item.KARTVIZITARKA.ToString.Trim <> "" And item.KARTVIZITPATH.ToString.Trim <> "" Then
                        FS.Upload(item.KARTVIZITARKA, item.KARTVIZITPATH & "\" & RefNo, FirmaDosyaAdi & "-" & RefNo & "-arka.png", True)
                    End If
                    ' The result is recorded before the detail rows are inserted. A failure in the
                    ' detail loop still ends in the Catch, which rolls back and rethrows.
                    List.Add(New ResultFuar With {.RefNo = RefNo})

                    ' Every detail row is linked to the header through RefNo, the existing ID or
                    ' the one just generated.
                    For Each item2 In item.TFUARHAREKET
                        Command.Parameters.Clear()
                        Command.CommandText = "INSERT INTO " & Catalog & "..TFUARHAR (FISID, ANABASLIKID, ALTBASLIKID, DEGER)
                    VALUES (@FISID, @ANABASLIKID, @ALTBASLIKID, @DEGER)"

                        With Command.Parameters
                            .AddWithValue("@FISID", RefNo)
                            .AddWithValue("@ANABASLIKID", item2.ANABASLIKID)
                            .AddWithValue("@ALTBASLIKID", item2.ALTBASLIKID)
                            .AddWithValue("@DEGER", item2.DEGER)
                        End With

                        Command.ExecuteNonQuery()
                    Next

                Next
                ' Commits only the transaction started here and detaches it, so the next statement
                ' on this command does not refer to a finished transaction.
                If Tran IsNot Nothing Then
                    Tran.Commit()
                    Command.Transaction = Nothing
                End If
                Return List
            Catch ex As Exception
                ' Rolls back only a transaction this method started. Throw rethrows the original
                ' exception.
                If Tran IsNot Nothing Then
                    Tran.Rollback()
                    Command.Transaction = Nothing
                End If
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing for Nothing and an empty string for an empty string. Otherwise each
        ''' invalid character is replaced by "_".
        ''' </summary>
        Private Shared Function DosyaAdiParcasi(ad As String) As String
            If ad Is Nothing Then Return ad
            Return String.Join("_", ad.Split(System.IO.Path.GetInvalidFileNameChars()))
        End Function

        ''' <summary>
        ''' Removes every TFUARHAR row of one header. It runs inside whatever transaction is
        ''' attached to the shared command, and for an ID with no rows it deletes nothing.
        ''' </summary>
        Public Sub DeleteFuarHar(RefNo As Integer)
            Try

                Command.Parameters.Clear()
                Command.CommandText = "DELETE FROM " & Catalog & "..TFUARHAR WHERE FISID=@FISID"
                Command.Parameters.AddWithValue("@FISID", RefNo)
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Deletes the TFUARFIS row with this ID only. Its detail rows are the job of
        ''' DeleteFuarHar.
        ''' </summary>
        Public Sub DeleteFuarFis(RefNo As Integer)
            Try
                Command.Parameters.Clear()
                Command.CommandText = "DELETE FROM " & Catalog & "..TFUARFIS WHERE ID=@ID"
                Command.Parameters.AddWithValue("@ID", RefNo)
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub
    End Class
End Namespace
