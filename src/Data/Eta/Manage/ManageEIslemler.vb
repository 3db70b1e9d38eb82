' Reads company identity settings from a constants table and translates stock unit and currency
' codes between two code sets, all through one SqlCommand supplied by the caller. The constructor
' stores that command, opens its connection when needed, and keeps the master database name that
' the conversion queries use as a prefix. Every method reuses the same command and overwrites its
' CommandText, so one call must finish before the next starts. The two conversion methods add a
' named parameter and remove it in Finally, which keeps the shared parameter collection empty
' between calls. The settings query takes its database prefix from Islemler.SirketName, not from
' MasterName.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Desktop
Imports ElleVel.Obredex.Data.Xml
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Exceptions
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Enums.Eta
Imports ElleVel.Obredex.Enums.Invoice
Imports ElleVel.Obredex.Enums.OzelTanimlar

Namespace Data.Eta.Manage
    ''' <summary>
    ''' Wraps a caller-owned command; nothing here closes or disposes the command or its connection,
    ''' so the caller keeps ownership of both.
    ''' </summary>
    Public Class ManageEIslemler


        ''' <summary>
        ''' Shared by every query in the class; each method replaces CommandText before it executes.
        ''' </summary>
        Private Command As SqlCommand
        ''' <summary>
        ''' Joined into the SQL text as "MasterName..TABLE" by the conversion methods; it is not
        ''' passed as a parameter.
        ''' </summary>
        Private MasterName As String
        Private KulKod As String
        Dim Msg As New Messages
        Private General As Genel
        Dim Con As New Obredex.Convert

        Public Sub New(_Command As SqlCommand,
                       _MasterName As String,
                       _KulKod As String)

            Command = _Command

            ' An empty connection string stops construction here, before any attempt to open the
            ' connection.
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            End If

            ' Open is called only when the state is not Open; a connection in any other state,
            ' such as Broken, still goes to Open.
            If (Command.Connection.State = ConnectionState.Open) Then

            Else

                Command.Connection.Open()

            End If

            MasterName = _MasterName
            KulKod = _KulKod


        End Sub


        ''' <summary>
        ''' İşletme bilgileri Getiriyor.
        ''' </summary>
        Public Function SelectIsletmeBilgileri() As IResultIsl
            Try
                Dim ResultIsl As New IResultIsl
                ' Selects every row with SABITMODUL '25' and an empty SABITKULKOD; the number 25
                ' is concatenated as text inside the quotes.
                Command.CommandText = "SELECT * FROM " & Islemler.SirketName & "..TSABITLER WITH(NOLOCK)
WHERE SABITMODUL ='" & 25 & "' AND SABITKULKOD=''"
                ' The Using block closes the reader even if a cast throws; the shared command
                ' cannot run another query on this connection while the reader is open.
                Using Reader As SqlDataReader = Command.ExecuteReader()

                    ' Each row carries one setting: SABITKONU says which field it fills and
                    ' SABITSTR holds the value. Rows whose SABITKONU matches no branch are
                    ' skipped. When two rows share a SABITKONU, the later row overwrites the
                    ' earlier one. Fields with no row keep whatever value a new IResultIsl starts
                    ' with.
                    Do While Reader.Read()

                        ' SABITKONU is turned into text and then into an integer. A NULL becomes
                        ' empty text, and CInt on empty or non-numeric text throws, which ends the
                        ' whole read. CStr on a NULL SABITSTR also throws.
                        If SabitKonuTip.Unvan = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.Unvan = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Soyad = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.Soyad = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Adi = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.Adi = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.TcKimlikNo = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.TcNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.TicaretSicilNo = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.TicaretSicilNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Yetkili = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.Yetkili = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.SirketTuru = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.SirketTuru = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.FaaliyetTuru = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.FaaliyetTuru = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.FaaliyetKonusu = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.FAKonusu = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Mersis_No = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.MersisNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.VergiDairesiKodu = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.VergiDairesiKodu = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.VergiDairesiAdi = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.VergiDairesiAdi = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.VergiDairesiHesapNo = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.VergiDairesiHesapNo = CStr(Reader("SABITSTR"))


                        ElseIf SabitKonuTip.IsletmeMerkezi = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.IsletmeMerkezi = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Bulvar_Cadde_Sokak = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.BulvarCaddeSokak = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Bina_Adi = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.BinaAdi = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Bina_No = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.BinaNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Kapi_No = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.KapiNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Kasaba_Koy = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.KasabaKoy = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Mahalle_Semt_Ilce = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.MahalleSemtIlce = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Sehir = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.Sehir = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Posta_Kodu = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.PostaKodu = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Ulke = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.Ulke = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Telefon_No = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.TelefonNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Faks_No = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.FaksNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.Eposta_Kodu = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EpostaKodu = CStr(Reader("SABITSTR"))


                        ElseIf SabitKonuTip.Web_Adresi = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.WebAdresi = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.KimlikTuru = CInt(Reader("SABITKONU").ToString) Then
                            ' Unlike the other fields, KimlikTuru is parsed as an integer, so
                            ' SABITSTR must hold numeric text; for example, "1" gives 1.
                            ResultIsl.KimlikTuru = CInt(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.MerkezIsyeri = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.MerkezIsyeriKodu = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_TcNo = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaTcNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_VKNo = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaVergiHesNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Kimlik_Turu = CInt(Reader("SABITKONU").ToString) Then
                            ' Parsed as an integer in the same way as KimlikTuru above.
                            ResultIsl.EImzaKimlikTuru = CInt(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Unvan = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaUnvan = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Soyad = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaSoyad = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Ad = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaAd = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Bulvar_Cadde_Sokak = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaBulvarCaddeSokak = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Bina_Adi = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaBinaAdi = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Bina_No = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaBinaNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Kapi_No = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaKapiNo = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Kasaba_Koy = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaKasabaKoy = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_MahalleSemtIlce = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaMahalleSemtIlce = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Sehir = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaSehir = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Posta_Kodu = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaPostaKodu = CStr(Reader("SABITSTR"))

                        ElseIf SabitKonuTip.EImza_Ulke = CInt(Reader("SABITKONU").ToString) Then
                            ResultIsl.EImzaUlke = CStr(Reader("SABITSTR"))

                        End If

                    Loop
                    Reader.Close()
                End Using

                ' Returned even when no row matched, in which case every field has its initial
                ' value.
                Return ResultIsl

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Looks up a unit code in TSTKBIRIMDON. GibToObredex searches the STKBRMDONKOD column and
        ''' returns STKBRMKOD; ObredexToGib does the reverse. When nothing matches, it falls back to
        ''' a fixed default for each direction.
        ''' </summary>
        Public Function BirimDonusum(stkBirim As String, yon As BirimTip) As String

            ' Added before Try, so Finally can always remove it. Nothing becomes "" and the code
            ' is upper-cased, so "adet" is searched as "ADET".
            Dim birimPrm As SqlParameter = Command.Parameters.AddWithValue("@STKBIRIM", If(stkBirim, "").ToUpper)

            Try

                If BirimTip.GibToObredex = yon Then
                    Command.CommandText = "SELECT TOP 1 STKBRMKOD FROM " & MasterName & "..TSTKBIRIMDON WITH(NOLOCK) WHERE STKBRMDONKOD=@STKBIRIM"

                ElseIf BirimTip.ObredexToGib = yon Then
                    Command.CommandText = "SELECT TOP 1 STKBRMDONKOD FROM " & MasterName & "..TSTKBIRIMDON WITH(NOLOCK) WHERE STKBRMKOD=@STKBIRIM"
                End If

                Dim brmResult As String

                ' ExecuteScalar returns Nothing when no row matches, and Nothing stored in a
                ' String compares equal to "" below. A NULL column value cannot convert to String
                ' and throws instead.
                brmResult = Command.ExecuteScalar

                ' Worked case: with GibToObredex and no STKBRMDONKOD row for "XYZ", the result is
                ' "ADET". With ObredexToGib, a missing or empty match gives "C62".
                If "" = brmResult Then
                    If BirimTip.GibToObredex = yon Then
                        brmResult = "ADET"
                    ElseIf BirimTip.ObredexToGib = yon Then
                        brmResult = "C62"
                    End If
                End If

                Return brmResult

            Catch ex As Exception
                Throw ex
            Finally
                ' Removing the parameter lets the next call add @STKBIRIM again, and it keeps
                ' other queries on this shared command from receiving a leftover parameter.
                Command.Parameters.Remove(birimPrm)
            End Try

        End Function

        ''' <summary>
        ''' Uses the same pattern as BirimDonusum, applied to currency codes in TDOVBIRIMDON.
        ''' GibToObredex maps DOVBRMDONKOD to DOVBRMKOD, and ObredexToGib maps the other way.
        ''' </summary>
        Public Function DovizDonusum(dovKod As String, yon As BirimTip) As String

            ' The currency code is upper-cased and Nothing becomes "", so the lookup does not
            ' depend on the caller's casing.
            Dim dovizPrm As SqlParameter = Command.Parameters.AddWithValue("@DOVKOD", If(dovKod, "").ToUpper)

            Try

                If BirimTip.GibToObredex = yon Then
                    Command.CommandText = "SELECT TOP 1 DOVBRMKOD FROM " & MasterName & "..TDOVBIRIMDON WITH(NOLOCK) WHERE DOVBRMDONKOD=@DOVKOD"

                ElseIf BirimTip.ObredexToGib = yon Then
                    Command.CommandText = "SELECT TOP 1 DOVBRMDONKOD FROM " & MasterName & "..TDOVBIRIMDON WITH(NOLOCK) WHERE DOVBRMKOD=@DOVKOD"
                End If

                Dim dovResult As String

                ' A missing row yields Nothing, which the check below treats as empty. A NULL
                ' column value throws during the String conversion.
                dovResult = Command.ExecuteScalar

                ' Worked case: ObredexToGib with "usd" searches for "USD". If no row is found, the
                ' result is "TRY"; in the GibToObredex direction, the default is "TL".
                If "" = dovResult Then
                    If BirimTip.GibToObredex = yon Then
                        dovResult = "TL"
                    ElseIf BirimTip.ObredexToGib = yon Then
                        dovResult = "TRY"
                    End If
                End If

                Return dovResult

            Catch ex As Exception
                Throw ex
            Finally
                ' The parameter is always removed, on success or failure, so @DOVKOD is never left
                ' on the shared command.
                Command.Parameters.Remove(dovizPrm)
            End Try

        End Function

    End Class


End Namespace
