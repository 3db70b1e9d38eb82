' Hands out and records numbering and bookkeeping rows in a company database, reaching each table
' by a database name plus "..". The database name is the Sirket or sirket argument, or
' Islemler.SirketName when an overload has none. Shared methods work on a SqlCommand the caller
' passes in; instance methods use the command stored by the parameterized constructor. Reference
' numbers come in pairs: GetEtaRefNo returns the larger of a stored HARREFNO value and the
' module's highest voucher reference plus one, then deletes the stored row, and SetEtaRefNo writes
' a row back. Lock rows, document numbers, company log rows, images and VAT rates follow the same
' pattern of building SQL text on the one command, and any SQL parameters added are removed in
' Finally so the command can be reused.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Enums
Namespace Data.Eta
    Public Class Genel
        ''' <summary>
        ''' Shared by every instance method and set only by the parameterized constructor, so
        ''' whatever connection and transaction it carries apply to all of them.
        ''' </summary>
        Dim Command As SqlClient.SqlCommand

        Dim Ac As New Connections
        ''' <summary>
        ''' Rejects a command whose connection string is empty and opens the connection unless its
        ''' state is exactly Open, so instance methods can execute on it straight away.
        ''' </summary>
        Public Sub New(ByVal _Command As SqlClient.SqlCommand)
            Command = _Command
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            End If
            If Command.Connection.State = ConnectionState.Open Then
            Else
                Command.Connection.Open()
            End If
            Ac.Open(Command)
        End Sub
        ''' <summary>
        ''' Leaves Command as Nothing, so the instance methods, all of which read Command, need the
        ''' other constructor.
        ''' </summary>
        Sub New()

        End Sub
        ''' <summary>
        ''' Same as the three-argument overload, using Islemler.SirketName as the database name.
        ''' </summary>
        Public Shared Function GetEtaRefNo(ByVal Modul As Moduller, ByVal Kmt As SqlClient.SqlCommand) As Integer
            Try
                Return GetEtaRefNo(Modul, Kmt, Islemler.SirketName)
            Catch ex As Exception
                Throw
            End Try
        End Function
        Public Shared Function GetEtaRefNo(ByVal Modul As Moduller, ByVal Kmt As SqlClient.SqlCommand, ByVal Sirket As String) As Integer
            Try
                Dim QueryTbl As String = "", QueryFld As String = ""
                ' Maps the module to its voucher table and reference column; a module outside
                ' these cases leaves both names empty.
                Select Case Modul
                    Case Moduller.Stok
                        QueryTbl += "STKFIS"
                        QueryFld = "STKFISREFNO"
                    Case Moduller.Cari
                        QueryTbl += "CARFIS"
                        QueryFld = "CARFISREFNO"
                    Case Moduller.Fatura
                        QueryTbl += "FATFIS"
                        QueryFld = "FATFISREFNO"
                    Case Moduller.Muhasebe
                        QueryTbl += "MUHFIS"
                        QueryFld = "MUHFISREFNO"
                    Case Moduller.CekSenet
                        QueryTbl += "CSNFIS"
                        QueryFld = "CSNFISREFNO"
                    Case Moduller.Irsaliye
                        QueryTbl += "IRSFIS"
                        QueryFld = "IRSFISREFNO"
                    Case Moduller.Uretim
                        QueryTbl += "URTFIS"
                        QueryFld = "URTFISREFNO"
                    Case Moduller.Siparis
                        QueryTbl += "SIPFIS"
                        QueryFld = "SIPFISREFNO"
                    Case Moduller.Kasa
                        QueryTbl += "KASAFIS"
                        QueryFld = "KASFISREFNO"
                    Case Moduller.Banka
                        QueryTbl += "BANKAFIS"
                        QueryFld = "BANFISREFNO"
                    Case Moduller.SatinAlma
                        QueryTbl += "SATFIS"
                        QueryFld = "SATFISREFNO"
                End Select
                ' The enum is joined into the text as its number. @TBLID is the stored HARREFDEGER
                ' for this module with HARREFKONU=1, or 1 if there is none. @FISID is the highest
                ' existing reference plus one, or 1 for an empty table. The larger wins: with a
                ' max of 41 and a stored 45 the result is 45, and with a stored 30 it is 42.
                Kmt.CommandText = "DECLARE @FISID int,@TBLID int" & vbCrLf &
                    "SET @TBLID=ISNULL((select HARREFDEGER from " & Sirket & "..HARREFNO WITH(NOLOCK) where HARREFMODUL='" & Modul & "' AND HARREFKONU=1),1)" & vbCrLf &
                    "SET @FISID=ISNULL((SELECT MAX(" & QueryFld & ") FROM " & Sirket & ".." & QueryTbl & "),0)+1" & vbCrLf &
                    "SELECT CASE WHEN @FISID>@TBLID THEN @FISID ELSE @TBLID END"
                Dim RefNo As Integer = CInt(Kmt.ExecuteScalar)
                ' Consumes the stored value once read, so the next call falls back to MAX+1 unless
                ' SetEtaRefNo stores a value again. Both statements run on Kmt, so they share
                ' whatever transaction Kmt already carries.
                Kmt.CommandText = "DELETE FROM " & Sirket & "..HARREFNO where HARREFMODUL='" & Modul & "' AND HARREFKONU=1"
                Kmt.ExecuteNonQuery()
                Return RefNo
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same as the four-argument overload, using Islemler.SirketName as the database name.
        ''' </summary>
        Public Shared Sub SetEtaRefNo(ByVal Modul As Moduller, ByVal Kmt As SqlClient.SqlCommand, ByVal RefNo As String)
            Try
                SetEtaRefNo(Modul, Kmt, RefNo, Islemler.SirketName)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        Public Shared Sub SetEtaRefNo(ByVal Modul As Moduller, ByVal Kmt As SqlClient.SqlCommand, ByVal RefNo As String, ByVal Sirket As String)
            Try
                Dim QueryTbl As String = "", QueryFld As String = ""
                Select Case Modul
                    Case Moduller.Stok
                        QueryTbl += "STKFIS"
                        QueryFld = "STKFISREFNO"
                    Case Moduller.Cari
                        QueryTbl += "CARFIS"
                        QueryFld = "CARFISREFNO"
                    Case Moduller.Fatura
                        QueryTbl += "FATFIS"
                        QueryFld = "FATFISREFNO"
                    Case Moduller.Muhasebe
                        QueryTbl += "MUHFIS"
                        QueryFld = "MUHFISREFNO"
                    Case Moduller.CekSenet
                        QueryTbl += "CSNFIS"
                        QueryFld = "CSNFISREFNO"
                    Case Moduller.Irsaliye
                        QueryTbl += "IRSFIS"
                        QueryFld = "IRSFISREFNO"
                    Case Moduller.Uretim
                        QueryTbl += "URTFIS"
                        QueryFld = "URTFISREFNO"
                    Case Moduller.Siparis
                        QueryTbl += "SIPFIS"
                        QueryFld = "SIPFISREFNO"
                    Case Moduller.Kasa
                        QueryTbl += "KASAFIS"
                        QueryFld = "KASFISREFNO"
                    Case Moduller.Banka
                        QueryTbl += "BANKAFIS"
                        QueryFld = "BANFISREFNO"
                    Case Moduller.SatinAlma
                        QueryTbl += "SATFIS"
                        QueryFld = "SATFISREFNO"
                End Select
                ' Stores RefNo as given, whereas the instance SetEtaRefNo stores RefNo + 1. The
                ' next GetEtaRefNo returns this value only if it is at least the table's MAX+1.
                Kmt.CommandText = "INSERT INTO " & Sirket & "..HARREFNO(HARREFMODUL,HARREFKONU,HARREFDEGER)" & vbCrLf &
                    "VALUES('" & Modul & "',1,@HARREFDEGER)"
                ' A Nothing RefNo is sent as an empty string.
                Kmt.Parameters.AddWithValue("@HARREFDEGER", If(RefNo, ""))
                Kmt.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            Finally
                ' Drops the parameter so a later call on the same command does not start with it
                ' already present.
                If Kmt IsNot Nothing AndAlso Kmt.Parameters.Contains("@HARREFDEGER") Then Kmt.Parameters.RemoveAt("@HARREFDEGER")
            End Try
        End Sub
        ''' <summary>
        ''' Runs the select with ExecuteNonQuery, so no row is returned to the caller, then deletes
        ''' every LOCKTABLE row for the module. That delete clears what SetLockTable inserts.
        ''' </summary>
        Public Shared Sub GetLockTable(ByVal Modul As Moduller, ByVal kmt As SqlClient.SqlCommand)
            Try
                kmt.CommandText = "select top 1 * from " & Islemler.SirketName & "..LOCKTABLE WITH(NOLOCK) WHERE LOCKMODUL='" & Modul & "'"
                kmt.ExecuteNonQuery()
                kmt.CommandText = "delete from " & Islemler.SirketName & "..LOCKTABLE WHERE LOCKMODUL='" & Modul & "'"
                kmt.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Inserts a LOCKTABLE row for the module with LOCKDEGER 0; repeated calls add one row
        ''' each, and GetLockTable removes them all.
        ''' </summary>
        Public Shared Sub SetLockTable(ByVal Modul As Moduller, ByVal kmt As SqlClient.SqlCommand)
            Try
                kmt.CommandText = "INSERT INTO " & Islemler.SirketName & "..LOCKTABLE(LOCKMODUL,LOCKDEGER)" & vbCrLf &
                      "VALUES('" & Modul & "',0)"
                kmt.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Builds the next document number from the EVRAKNO row for this sequence number and
        ''' module: the prefix, then zeros up to EVRHANEBOY digits, then EVRNO. For example, prefix
        ''' A, EVRNO 7 and width 4 give A0007. If no row matches, the prefix is NULL, or the width
        ''' is shorter than the number (REPLICATE with a negative count gives NULL), ISNULL yields
        ''' 1.
        ''' </summary>
        Public Shared Function GetEtaEvrakNo(ByVal Modul As Moduller, ByVal EvrSiraNo As Integer, ByVal kmt As SqlClient.SqlCommand) As String
            Try
                kmt.CommandText = "DECLARE @SIRANO INT,@EVRNO INT,@HANEBOY INT,@TAKI VARCHAR(40)" & vbCrLf &
                                  "SET @SIRANO='" & EvrSiraNo & "'" & vbCrLf &
                                "select @TAKI=EVRONTAKI,@EVRNO=EVRNO,@HANEBOY=EVRHANEBOY from " & Islemler.SirketName & "..EVRAKNO WITH(NOLOCK) WHERE EVRSIRANO=@SIRANO AND EVRNOMODUL='" & Modul & "'" & vbCrLf &
                                 "SELECT ISNULL( @TAKI + REPLICATE('0', @HANEBOY- LEN(@EVRNO))  + CAST(@EVRNO AS varchar),1) AS EVRAK"

                ' Holds the number before the increment below, so each call returns the current
                ' counter and then advances it.
                Dim EvrakNo As String = kmt.ExecuteScalar
                ' Advances the counter after reading it. When no row matched, this update changes
                ' nothing and later calls return 1 again.
                kmt.CommandText = "update " & Islemler.SirketName & "..EVRAKNO" & vbCrLf &
                                "SET EVRNO=EVRNO+1 WHERE EVRSIRANO='" & EvrSiraNo & "' AND EVRNOMODUL='" & Modul & "'"
                kmt.ExecuteNonQuery()
                Return EvrakNo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Identical to the overload above except that the database is given by sirketname instead
        ''' of Islemler.SirketName.
        ''' </summary>
        Public Shared Function GetEtaEvrakNo(ByVal Modul As Moduller, ByVal EvrSiraNo As Integer, ByVal kmt As SqlClient.SqlCommand, ByVal sirketname As String) As String
            Try
                kmt.CommandText = "DECLARE @SIRANO INT,@EVRNO INT,@HANEBOY INT,@TAKI VARCHAR(40)" & vbCrLf &
                                  "SET @SIRANO='" & EvrSiraNo & "'" & vbCrLf &
                                "select @TAKI=EVRONTAKI,@EVRNO=EVRNO,@HANEBOY=EVRHANEBOY from " & sirketname & "..EVRAKNO WITH(NOLOCK) WHERE EVRSIRANO=@SIRANO " & vbCrLf &
                                "AND EVRNOMODUL='" & Modul & "'" & vbCrLf &
                                 "SELECT ISNULL( @TAKI + REPLICATE('0', @HANEBOY- LEN(@EVRNO))  + CAST(@EVRNO AS varchar),1) AS EVRAK"

                Dim EvrakNo As String = kmt.ExecuteScalar
                kmt.CommandText = "update " & sirketname & "..EVRAKNO" & vbCrLf &
                                "SET EVRNO=EVRNO+1 WHERE EVRSIRANO='" & EvrSiraNo & "' AND EVRNOMODUL='" & Modul & "'"
                kmt.ExecuteNonQuery()
                Return EvrakNo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Delegates to the shared overload with the stored command and Islemler.SirketName.
        ''' </summary>
        Public Function GetEtaEvrakNo(ByVal Modul As Moduller, ByVal EvrSiraNo As Integer) As String
            Try
                Return GetEtaEvrakNo(Modul, EvrSiraNo, Command, Islemler.SirketName)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Repeats the shared GetEtaRefNo logic on the stored command against Islemler.SirketName,
        ''' including deleting the stored HARREFNO row after reading it.
        ''' </summary>
        Public Function GetEtaRefNo(ByVal Modul As Moduller) As Integer
            Try

                Dim QueryTbl As String = "", QueryFld As String = ""
                Select Case Modul
                    Case Moduller.Stok
                        QueryTbl += "STKFIS"
                        QueryFld = "STKFISREFNO"
                    Case Moduller.Cari
                        QueryTbl += "CARFIS"
                        QueryFld = "CARFISREFNO"
                    Case Moduller.Fatura
                        QueryTbl += "FATFIS"
                        QueryFld = "FATFISREFNO"
                    Case Moduller.Muhasebe
                        QueryTbl += "MUHFIS"
                        QueryFld = "MUHFISREFNO"
                    Case Moduller.CekSenet
                        QueryTbl += "CSNFIS"
                        QueryFld = "CSNFISREFNO"
                    Case Moduller.Irsaliye
                        QueryTbl += "IRSFIS"
                        QueryFld = "IRSFISREFNO"
                    Case Moduller.Uretim
                        QueryTbl += "URTFIS"
                        QueryFld = "URTFISREFNO"
                    Case Moduller.Siparis
                        QueryTbl += "SIPFIS"
                        QueryFld = "SIPFISREFNO"
                    Case Moduller.Kasa
                        QueryTbl += "KASAFIS"
                        QueryFld = "KASFISREFNO"
                    Case Moduller.Banka
                        QueryTbl += "BANKAFIS"
                        QueryFld = "BANFISREFNO"
                    Case Moduller.SatinAlma
                        QueryTbl += "SATFIS"
                        QueryFld = "SATFISREFNO"
                End Select

                Command.CommandText = "DECLARE @FISID int,@TBLID int" & vbCrLf &
                    "SET @TBLID=ISNULL((select HARREFDEGER from " & Islemler.SirketName & "..HARREFNO WITH(NOLOCK) where HARREFMODUL='" & Modul & "' AND HARREFKONU=1),1)" & vbCrLf &
                    "SET @FISID=ISNULL((SELECT MAX(" & QueryFld & ") FROM " & Islemler.SirketName & ".." & QueryTbl & "),0)+1" & vbCrLf &
                    "SELECT CASE WHEN @FISID>@TBLID THEN @FISID ELSE @TBLID END"

                Dim RefNo As Integer = CInt(Command.ExecuteScalar)

                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..HARREFNO where HARREFMODUL='" & Modul & "' AND HARREFKONU=1"
                Command.ExecuteNonQuery()

                Return RefNo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Stores RefNo + 1, not RefNo. In VB, + binds before &amp;, so 50 is written as 51 and the
        ''' next GetEtaRefNo returns at least 51.
        ''' </summary>
        Public Sub SetEtaRefNo(ByVal Modul As Moduller, ByVal RefNo As Integer)
            Try
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..HARREFNO(HARREFDEGER,HARREFKONU,HARREFMODUL) VALUES('" & RefNo + 1 & "',1,'" & Modul & "')"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Instance counterpart of the shared GetLockTable, run on the stored command.
        ''' </summary>
        Public Sub GetLockTable(ByVal Modul As Moduller)
            Try
                Command.CommandText = "select top 1 * from " & Islemler.SirketName & "..LOCKTABLE WITH(NOLOCK) WHERE LOCKMODUL='" & Modul & "'"
                Command.ExecuteNonQuery()
                Command.CommandText = "delete from " & Islemler.SirketName & "..LOCKTABLE WHERE LOCKMODUL='" & Modul & "'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Instance counterpart of the shared SetLockTable, run on the stored command.
        ''' </summary>
        Public Sub SetLockTable(ByVal Modul As Moduller)
            Try
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..LOCKTABLE(LOCKMODUL,LOCKDEGER)" & vbCrLf &
                    "VALUES('" & Modul & "',0)"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Inserts or updates the SIRKETLOG row identified by module, record reference, code, type
        ''' and subject. An existing row gets only its last user and last time changed. A new row
        ''' gets KulKod and the current time as both first and last values.
        ''' </summary>
        Public Sub SetSirketLog(ByVal Modul As Moduller, ByVal KulKod As String, ByVal RefNo As Integer, ByVal Kod As String, ByVal Tip As ElleVel.Obredex.Enums.Eta.SirlogKytTipi, ByVal Konu As ElleVel.Obredex.Enums.Eta.SirlogKonu)
            Try
                ' Timestamp stored as text in the yyyyMMdd HH:mm form.
                Dim Tarih As String = Now.ToString("yyyyMMdd HH:mm")
                ' The same WHERE text serves the lookup and the update, so both address the same
                ' row.
                Dim Where As String = " WHERE SIRLOGMODUL='" & Modul & "'" & vbCrLf &
                        "                        AND SIRLOGKYTREFNO='" & RefNo & "' AND SIRLOGKYTKODU=@SIRLOGKYTKODU" & vbCrLf &
                        "                        AND SIRLOGKYTTIPI='" & Tip & "' AND SIRLOGKONU='" & Konu & "'"
                ' Both parameters are added before any statement runs because the lookup, update
                ' and insert all refer to them; Nothing becomes an empty string.
                Command.Parameters.AddWithValue("@SIRLOGKYTKODU", If(Kod, ""))
                Command.Parameters.AddWithValue("@SIRLOGKULKOD", If(KulKod, ""))

                Command.CommandText = "select top 1 * from " & Islemler.SirketName & "..SIRKETLOG WITH(NOLOCK) " & Where
                Dim dr As SqlDataReader = Command.ExecuteReader
                ' The reader must be closed before the command is executed again on the same
                ' connection, so it is closed in both branches before ExecuteNonQuery.
                If dr.Read Then
                    dr.Close()
                    Command.CommandText = "UPDATE " & Islemler.SirketName & "..SIRKETLOG SET SIRLOGSONKULKOD=@SIRLOGKULKOD,SIRLOGSONTAR='" & Tarih & "' " & Where
                Else
                    dr.Close()
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..SIRKETLOG(SIRLOGMODUL,SIRLOGKYTTIPI,SIRLOGKONU," & vbCrLf &
                        "SIRLOGKYTKODU,SIRLOGKYTREFNO,SIRLOGILKKULKOD,SIRLOGSONKULKOD,SIRLOGILKTAR,SIRLOGSONTAR)" & vbCrLf &
                        "VALUES('" & Modul & "','" & Tip & "','" & Konu & "',@SIRLOGKYTKODU,'" & RefNo & "',@SIRLOGKULKOD,@SIRLOGKULKOD,'" & Tarih & "','" & Tarih & "')"
                End If
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            Finally
                ' Removes both parameters so the stored command can be reused by later calls that
                ' add them again.
                If Command IsNot Nothing Then
                    If Command.Parameters.Contains("@SIRLOGKYTKODU") Then Command.Parameters.RemoveAt("@SIRLOGKYTKODU")
                    If Command.Parameters.Contains("@SIRLOGKULKOD") Then Command.Parameters.RemoveAt("@SIRLOGKULKOD")
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Uses Islemler.SirketName as the database name.
        ''' </summary>
        Public Sub DeleteSirketLog(ByVal Modul As Moduller, ByVal RefNo As Integer, ByVal Kod As String, ByVal Tip As ElleVel.Obredex.Enums.Eta.SirlogKytTipi, ByVal Konu As ElleVel.Obredex.Enums.Eta.SirlogKonu)
            DeleteSirketLog(Modul, RefNo, Kod, Tip, Konu, Islemler.SirketName)
        End Sub
        ''' <summary>
        ''' Deletes every SIRKETLOG row matching module, reference, code, type and subject in the
        ''' given database; zero matches is not an error.
        ''' </summary>
        Public Sub DeleteSirketLog(ByVal Modul As Moduller, ByVal RefNo As Integer, ByVal Kod As String, ByVal Tip As ElleVel.Obredex.Enums.Eta.SirlogKytTipi, ByVal Konu As ElleVel.Obredex.Enums.Eta.SirlogKonu, ByVal sirket As String)
            Try
                Dim Where As String = " WHERE SIRLOGMODUL='" & Modul & "'" & vbCrLf &
                        "AND SIRLOGKYTREFNO='" & RefNo & "' AND SIRLOGKYTKODU=@SIRLOGKYTKODU" & vbCrLf &
                        "AND SIRLOGKYTTIPI='" & Tip & "' AND SIRLOGKONU='" & Konu & "'"
                Command.Parameters.AddWithValue("@SIRLOGKYTKODU", If(Kod, ""))
                Command.CommandText = "Delete FROM " & sirket & "..SIRKETLOG " & Where
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                If Command IsNot Nothing AndAlso Command.Parameters.Contains("@SIRLOGKYTKODU") Then Command.Parameters.RemoveAt("@SIRLOGKYTKODU")
            End Try
        End Sub
        ''' <summary>
        ''' Reads the first image for a module and code through its own new connection with the
        ''' stored connection string, leaving the stored command and its connection untouched. It
        ''' returns Nothing when no row exists and also for any failure, including a cast or image
        ''' decoding error.
        ''' </summary>
        Public Function GetResim(ByVal modul As Moduller, ByVal kod As String) As Image
            Try
                Using ConnectionSql As New SqlConnection
                    ConnectionSql.ConnectionString = Command.Connection.ConnectionString
                    If ConnectionSql.State = ConnectionState.Open Then ConnectionSql.Close()
                    ConnectionSql.Open()
                    Using Komut As New SqlCommand
                        Komut.Connection = ConnectionSql
                        Komut.CommandText = "SELECT TOP 1 RESIMDETAY FROM " & Islemler.SirketName & "..RESIMLER WITH(NOLOCK) WHERE RESIMMODUL='" & modul & "' AND RESIMKONU=1 AND RESIMTIP=1 AND RESIMKOD=@RESIMKOD AND RESIMITEMNO=1"
                        Komut.Parameters.AddWithValue("@RESIMKOD", If(kod, ""))
                        Dim bytes() As Byte = CType(Komut.ExecuteScalar, Byte())
                        If bytes Is Nothing Then Return Nothing
                        ' The stream is left open because Image.FromStream needs it for the
                        ' lifetime of the returned image.
                        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(bytes)
                        Return System.Drawing.Image.FromStream(ms)
                    End Using
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Returns the KDVKISORAN of the given KDV number from the named master database, or 0 when
        ''' no row matches.
        ''' </summary>
        Public Function GetKdvOran(ByVal KdvNo As Integer, ByVal MasterName As String) As Decimal

            Try
                Ac.Open(Command)
                Command.CommandText = "declare @kdv numeric(28,9)" & vbCrLf &
                                        "SET @kdv=(SELECT KDVKISORAN FROM " & MasterName & "..KDVKISIM WHERE KDVKISNO=" & KdvNo & ")" & vbCrLf &
                                        "SELECT ISNULL(@kdv,0)"

                Return CDec(Command.ExecuteScalar)
            Catch ex As Exception
                Throw
            End Try
        End Function
    End Class
End Namespace
