' Computes stock quantity balances by running aggregate SQL through an ADO.NET SqlCommand against
' tables in the database named by Islemler.SirketName. The constructor stores the command and
' opens its connection. DepoBakiyeGetir returns entries minus exits for one stock code in one
' depot, optionally for one lot. NetBakiyeGetir adds open orders, requests and work orders to that
' stock balance, and turns its depot list into SQL through DepoListesiHazirla. Both balance
' functions add parameters to the command they receive and remove them again in Finally, so the
' same command can serve the next call.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Text
Imports System.Windows.Forms
Imports ElleVel.Obredex.Data.Eta
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Editors

Namespace Data.PrileZo.Manage

    Partial Public Class ManageUretim : Inherits ModelUretimGrup

        ''' <summary>
        ''' Shared command for this instance; the constructor opens its connection and passes it to
        ''' Genel.
        ''' </summary>
        Dim Command As SqlCommand
        Dim MasterName As String
        Dim KulKod As String
        Dim SirketName As String
        Dim Msg As New Messages
        Dim Con As New Convert
        Dim General As Genel
        ''' <summary>
        ''' Fails before any field is set if the connection has an empty connection string. An
        ''' already open connection is left as is; otherwise Open is called here, so connection
        ''' errors surface from the constructor rather than from the first query.
        ''' </summary>
        Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String, _SirketName As String)
            Command = _Command
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            Else
                If Command.Connection.State <> ConnectionState.Open Then
                    Command.Connection.Open()
                End If
            End If

            MasterName = _MasterName
            KulKod = _KulKod
            SirketName = _SirketName
            General = New Genel(Command)
        End Sub

        ''' <summary>
        ''' Works on the komut argument, not the Command field, so the caller decides which
        ''' connection and transaction the query runs on.
        ''' </summary>
        Public Function DepoBakiyeGetir(komut As SqlClient.SqlCommand, StkKod As String, DepoKod As String,
                                        Optional PartiNo As String = "") As Decimal

            ' If(x, "") turns Nothing into an empty string, so none of the parameters carries a
            ' null value.
            Dim PrmStkKod As New SqlParameter("@BakStkKod", If(StkKod, ""))
            Dim PrmDepoKod As New SqlParameter("@BakDepoKod", If(DepoKod, ""))
            Dim PrmPartiNo As New SqlParameter("@BakPartiNo", If(PartiNo, ""))
            Try
                komut.Parameters.Add(PrmStkKod)
                komut.Parameters.Add(PrmDepoKod)
                ' The lot parameter is always added, even when PartiNo is empty and the query text
                ' does not reference it.
                komut.Parameters.Add(PrmPartiNo)

                ' Rows with STKHARGCFLAG 1 are summed as GIRIS and rows with 2 as CIKIS, e.g.
                ' entries 50 and 20 with an exit of 30 give 40. IN with a single parameter acts as
                ' equality on the depot. The lot filter is appended only for a non-empty PartiNo;
                ' VB string = treats Nothing as "", so Nothing also skips it.
                komut.CommandText = "WITH STOK_BAKIYE AS (
                                        SELECT 
                                            ISNULL(SUM(CASE WHEN T1.STKHARGCFLAG = 1 THEN T1.STKHARMIKTAR ELSE 0 END), 0) AS GIRIS,
                                            ISNULL(SUM(CASE WHEN T1.STKHARGCFLAG = 2 THEN T1.STKHARMIKTAR ELSE 0 END), 0) AS CIKIS
                                        FROM " + Islemler.SirketName + "..STKHAR T1 WITH(NOLOCK)
                                       WHERE T1.STKHARSTKKOD = @BakStkKod 
                                       AND T1.STKHARANADEPO IN (@BakDepoKod) 
                                       AND T1.STKHAROZELFIS = 0
                                       " + If(PartiNo = "", "", " AND STKHARPARTINO=@BakPartiNo") + "
                                    )
                                    SELECT 
                                        (ISNULL(SUM(SB.GIRIS), 0) - ISNULL(SUM(SB.CIKIS), 0)) 
                                    FROM STOK_BAKIYE SB;"

                ' The outer SUM has no GROUP BY, so the query returns exactly one row, and ISNULL
                ' makes that value 0 when no movement matches; the Object result is converted
                ' implicitly to Decimal.
                Dim Sonuc As Decimal = komut.ExecuteScalar
                Return Sonuc
            Catch ex As Exception
                Throw
            Finally
                ' Runs on success and on failure, so these parameters are not left on the shared
                ' command to be sent again with the next call's own parameters of the same names.
                If komut.Parameters.Contains(PrmStkKod) Then komut.Parameters.Remove(PrmStkKod)
                If komut.Parameters.Contains(PrmDepoKod) Then komut.Parameters.Remove(PrmDepoKod)
                If komut.Parameters.Contains(PrmPartiNo) Then komut.Parameters.Remove(PrmPartiNo)
            End Try

        End Function
        Private Function DepoListesiHazirla(Depolar As String, Parametreler As List(Of SqlParameter)) As String
            Dim Ogeler As New List(Of String)
            Dim i As Integer = 0
            Dim n As Integer = Depolar.Length
            Do
                ' Whitespace before an item is skipped; reaching the end here means an empty item,
                ' so empty or all-whitespace input and a trailing comma all throw.
                While i < n AndAlso Char.IsWhiteSpace(Depolar(i))
                    i += 1
                End While
                If i >= n Then Throw New ArgumentException("Geçersiz depo listesi.", "Depolar")
                ' N is skipped only when a quote follows it directly; otherwise it falls to the
                ' numeric branch and fails to parse.
                If (Depolar(i) = "N"c OrElse Depolar(i) = "n"c) AndAlso i + 1 < n AndAlso Depolar(i + 1) = "'"c Then i += 1
                If Depolar(i) = "'"c Then
                    i += 1
                    Dim Deger As New StringBuilder()
                    Do
                        If i >= n Then Throw New ArgumentException("Geçersiz depo listesi.", "Depolar")
                        ' Inside a quoted item a doubled quote adds one quote character and a
                        ' single quote ends the item; running off the end means the quote was
                        ' never closed.
                        If Depolar(i) = "'"c Then
                            If i + 1 < n AndAlso Depolar(i + 1) = "'"c Then
                                Deger.Append("'"c)
                                i += 2
                            Else
                                i += 1
                                Exit Do
                            End If
                        Else
                            Deger.Append(Depolar(i))
                            i += 1
                        End If
                    Loop
                    ' Names are numbered from the list count, giving @BakDepo0, @BakDepo1 and so
                    ' on, so they stay distinct within one call as long as the list starts empty.
                    ' The text is passed as a parameter value, not inserted into the SQL.
                    Dim Prm As New SqlParameter("@BakDepo" & Parametreler.Count.ToString(CultureInfo.InvariantCulture), Deger.ToString())
                    Parametreler.Add(Prm)
                    Ogeler.Add(Prm.ParameterName)
                Else
                    ' An unquoted token ends at a comma or whitespace.
                    Dim Baslangic As Integer = i
                    While i < n AndAlso Depolar(i) <> ","c AndAlso Not Char.IsWhiteSpace(Depolar(i))
                        i += 1
                    End While
                    Dim Sayi As String = Depolar.Substring(Baslangic, i - Baslangic)
                    Dim Sonuc As Decimal
                    ' The number is only checked, then the original token is inserted: "-2.5" and
                    ' "7" pass, while "1e3" or "abc" throw because exponents and letters are not
                    ' allowed.
                    If Not Decimal.TryParse(Sayi, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, Sonuc) Then
                        Throw New ArgumentException("Geçersiz depo listesi.", "Depolar")
                    End If
                    Ogeler.Add(Sayi)
                End If
                ' After an item only whitespace and then a comma or the end of input may follow,
                ' so "3 4" throws.
                While i < n AndAlso Char.IsWhiteSpace(Depolar(i))
                    i += 1
                End While
                If i >= n Then Exit Do
                If Depolar(i) <> ","c Then Throw New ArgumentException("Geçersiz depo listesi.", "Depolar")
                i += 1
            Loop
            Return String.Join(",", Ogeler)
        End Function

        ''' <summary>
        ''' Returns stock entries minus exits, plus remaining SIPHAR quantities with SIPHARGCFLAG 1,
        ''' plus sales requests in active states, plus remaining work-order quantities, minus depot
        ''' requests not yet issued, minus remaining SIPHAR quantities with SIPHARGCFLAG 2. Only the
        ''' stock term is limited to the given depots; the other terms cover the stock code in all
        ''' depots.
        ''' </summary>
        Public Function NetBakiyeGetir(komut As SqlClient.SqlCommand, StkKod As String, Depolar As String) As Decimal

            Dim PrmStkKod As New SqlParameter("@BakStkKod", If(StkKod, ""))
            Dim PrmDepolar As New List(Of SqlParameter)
            Try
                komut.Parameters.Add(PrmStkKod)
                ' An empty or Nothing Depolar adds no depot filter, so the stock term then sums
                ' every depot. The list is parsed before any depot parameter reaches the command.
                Dim DepoFiltre As String = If(Depolar = "", "", " AND T1.STKHARANADEPO IN (" & DepoListesiHazirla(Depolar, PrmDepolar) & ")")
                ' Parameters are attached only after parsing has fully succeeded; if parsing
                ' throws, none of them is on the command.
                For Each PrmDepo As SqlParameter In PrmDepolar
                    komut.Parameters.Add(PrmDepo)
                Next

                ' Order quantities in a unit other than the card's main unit are converted with
                ' the first of unit slots 2 to 5 that has a non-empty name and positive factors:
                ' remaining 10 with CAR 12 and BOL 1 gives 120. Order groups whose total is not
                ' positive are dropped. A sales request's state is SATAKTTIPI of its latest SATAKT
                ' row by date then ID, or 0 without one, and only 1, 3, 4 and 5 count. A
                ' work-order line's remainder is its quantity minus non-cancelled type-2 slip
                ' lines sharing its tracking number.
                komut.CommandText = "WITH STOK_BAKIYE AS (
                                SELECT 
                                    ISNULL(SUM(CASE WHEN T1.STKHARGCFLAG = 1 THEN T1.STKHARMIKTAR ELSE 0 END), 0) AS GIRIS,
                                    ISNULL(SUM(CASE WHEN T1.STKHARGCFLAG = 2 THEN T1.STKHARMIKTAR ELSE 0 END), 0) AS CIKIS
                                FROM " + Islemler.SirketName + "..STKHAR T1 WITH (NOLOCK)
                               WHERE T1.STKHARSTKKOD = @BakStkKod " + DepoFiltre + " AND T1.STKHAROZELFIS = 0
                            ),
                               DEPO_TALEP_MIKTAR AS (
                                  SELECT 
                                        (ISNULL((SELECT SUM(TALHARSTKMIKTAR) FROM " + Islemler.SirketName + "..TDEPTALHAR WITH (NOLOCK) WHERE TALHARSTKKOD = @BakStkKod), 0) 
                                            -
                                            ISNULL((SELECT SUM(TALCIKISMIKTAR) FROM " + Islemler.SirketName + "..TDEPTALCIKIS WITH (NOLOCK) WHERE TALCIKISSTKKOD = @BakStkKod), 0) 
                                        ) AS TALEP
                                ),
                                SAT_TALEP_MIKTAR AS(
                              SELECT * FROM(
                              SELECT 
                                 T1.SIPHARSTKKOD,
                                SUM(
                                    CASE 
                                        WHEN T1.SIPHARSTKBRM <> T2.STKBIRIM THEN 
                                            CASE 
                                                WHEN T2.STKBIRIM2 <> '' AND T2.STKBRM2CAR > 0 AND T2.STKBRM2BOL > 0 THEN 
                                                    ISNULL(T1.SIPHARKALMIKTAR,0) * T2.STKBRM2CAR / T2.STKBRM2BOL
                                                WHEN T2.STKBIRIM3 <> '' AND T2.STKBRM3CAR > 0 AND T2.STKBRM3BOL > 0 THEN 
                                                    ISNULL(T1.SIPHARKALMIKTAR,0) * T2.STKBRM3CAR / T2.STKBRM3BOL
                                                WHEN T2.STKBIRIM4 <> '' AND T2.STKBRM4CAR > 0 AND T2.STKBRM4BOL > 0 THEN 
                                                    ISNULL(T1.SIPHARKALMIKTAR,0) * T2.STKBRM4CAR / T2.STKBRM4BOL
                                                WHEN T2.STKBIRIM5 <> '' AND T2.STKBRM5CAR > 0 AND T2.STKBRM5BOL > 0 THEN 
                                                    ISNULL(T1.SIPHARKALMIKTAR,0) * T2.STKBRM5CAR / T2.STKBRM5BOL
                                                ELSE ISNULL(T1.SIPHARKALMIKTAR,0)
                                            END
                                        ELSE ISNULL(T1.SIPHARKALMIKTAR,0)
                                    END
                                ) AS SIPHARKALMIKTAR
                            FROM " + Islemler.SirketName + "..SIPHAR T1 WITH(NOLOCK)
                            LEFT JOIN " + Islemler.SirketName + "..STKKART T2 WITH(NOLOCK) ON (T1.SIPHARSTKKOD = T2.STKKOD)
                            WHERE T1.SIPHARSTKKOD = @BakStkKod 
                            AND T1.SIPHARAKFLAG = '" & 1 & "' 
                            AND T1.SIPHARGCFLAG = '" & 1 & "'
                            GROUP BY T1.SIPHARSTKKOD)SS WHERE SS.SIPHARKALMIKTAR>0
                            ),
                   SATIS_SIP_MIKTAR AS(
	                     SELECT * FROM(
                      SELECT 
                            T1.SIPHARSTKKOD,
                        SUM(
                            CASE 
                                WHEN T1.SIPHARSTKBRM <> T2.STKBIRIM THEN 
                                    CASE 
                                        WHEN T2.STKBIRIM2 <> '' AND T2.STKBRM2CAR > 0 AND T2.STKBRM2BOL > 0 THEN 
                                            ISNULL(T1.SIPHARKALMIKTAR,0) * T2.STKBRM2CAR / T2.STKBRM2BOL
                                        WHEN T2.STKBIRIM3 <> '' AND T2.STKBRM3CAR > 0 AND T2.STKBRM3BOL > 0 THEN 
                                            ISNULL(T1.SIPHARKALMIKTAR,0) * T2.STKBRM3CAR / T2.STKBRM3BOL
                                        WHEN T2.STKBIRIM4 <> '' AND T2.STKBRM4CAR > 0 AND T2.STKBRM4BOL > 0 THEN 
                                            ISNULL(T1.SIPHARKALMIKTAR,0) * T2.STKBRM4CAR / T2.STKBRM4BOL
                                        WHEN T2.STKBIRIM5 <> '' AND T2.STKBRM5CAR > 0 AND T2.STKBRM5BOL > 0 THEN 
                                            ISNULL(T1.SIPHARKALMIKTAR,0) * T2.STKBRM5CAR / T2.STKBRM5BOL
                                        ELSE ISNULL(T1.SIPHARKALMIKTAR,0)
                                    END
                                ELSE ISNULL(T1.SIPHARKALMIKTAR,0)
                            END
                        ) AS SIPHARKALMIKTAR
                    FROM " + Islemler.SirketName + "..SIPHAR T1 WITH(NOLOCK)
                    LEFT JOIN " + Islemler.SirketName + "..STKKART T2 WITH(NOLOCK) ON (T1.SIPHARSTKKOD = T2.STKKOD)
                    WHERE T1.SIPHARSTKKOD = @BakStkKod
                    AND T1.SIPHARGCFLAG = '" & 2 & "'
                    AND T1.SIPHARAKFLAG = '" & 1 & "'  
                    GROUP BY T1.SIPHARSTKKOD)SS WHERE SS.SIPHARKALMIKTAR>0
                    ),
                    SATTALEP_MIKTARI AS ( 
	                        SELECT TALSTKKOD,SUM(TALMIKTAR) AS TALMIKTAR
                        FROM (SELECT ISNULL((SELECT TOP 1 SATAKTTIPI FROM " + Islemler.SirketName + "..SATAKT WITH(NOLOCK) WHERE SATAKTREFNO=TALID ORDER BY SATAKTTAR DESC,SATAKTID DESC),0) AS DURUM,TALSTKKOD,TALMIKTAR
                        FROM " + Islemler.SirketName + "..SATTALEP WITH(NOLOCK))SS WHERE 1=1 AND SS.DURUM IN(" & 1 & "," & 3 & "," & 4 & "," & 5 & ")
                        AND SS.TALSTKKOD = @BakStkKod
                        GROUP BY SS.TALSTKKOD
                    ),
                     IS_EMRI AS(
	                     SELECT * FROM (SELECT
                         T5.URTISHARSTKKOD,
                         T5.URTISHARID,
                         T5.URTISHAROPRTAKIPNO,
                         T5.URTISHARISEMRNO,
                         T5.URTISHARMIKTAR 
                         - ISNULL((
                             SELECT SUM(TX1.URTISHARMIKTAR)
                             FROM " + Islemler.SirketName + "..TURTISHAR TX1 WITH(NOLOCK)
                             JOIN " + Islemler.SirketName + "..TURTISFIS TX2 WITH(NOLOCK) ON TX1.URTISHARFISID = TX2.URTISID
                             WHERE TX2.URTISTIPNO IN (SELECT URTGENFTNO FROM " + Islemler.MasterName + "..TURTGENFISTIP WITH(NOLOCK) WHERE URTGENFTTIP='" & 2 & "') 
                             AND TX1.URTISHAROPRTAKIPNO = T5.URTISHAROPRTAKIPNO AND TX1.URTISHARIPTALFLAG=0 GROUP BY TX1.URTISHAROPRTAKIPNO
                         ), 0) AS URTISHARKALMIKTAR
                     FROM " + Islemler.SirketName + "..TURTISHAR T5 WITH(NOLOCK)
                     LEFT JOIN " + Islemler.SirketName + "..TURTISFIS T6 WITH(NOLOCK) ON(T5.URTISHARFISID = T6.URTISID) 
                    WHERE T5.URTISHARSTKKOD=@BakStkKod 
                    AND T5.URTISHARIPTALFLAG=0 AND URTISHARSONRAKIOPR='' 
                    AND T6.URTISTIPNO IN (SELECT URTGENFTNO FROM " + Islemler.MasterName + "..TURTGENFISTIP WITH(NOLOCK) WHERE URTGENFTTIP='" & 1 & "')

                    AND T5.URTISHARISEMRNO NOT IN (SELECT TY.URTISHARISEMRNO FROM " + Islemler.SirketName + "..TURTISHAR TY WHERE TY.URTISHAROPRTAKIPNO IN(SELECT TX.SIPHARTAKIPNO FROM " + Islemler.SirketName + "..SIPHAR TX WHERE TX.SIPHARAKFLAG = '" & 1 & "' AND TX.SIPHARGCFLAG = '" & 1 & "' AND TX.SIPHARKALMIKTAR>0))

                    AND T5.URTISHARISEMRNO NOT IN (SELECT TY.URTISHARISEMRNO FROM " + Islemler.SirketName + "..TURTISHAR TY  WHERE TY.URTISHAROPRTAKIPNO IN(SELECT DISTINCT TALTAKIPNO AS TALMIKTAR 
                    FROM (SELECT ISNULL((SELECT TOP 1 SATAKTTIPI FROM " + Islemler.SirketName + "..SATAKT WITH(NOLOCK) WHERE SATAKTREFNO=TALID ORDER BY SATAKTTAR DESC,SATAKTID DESC),0) AS DURUM,TALTAKIPNO
                    FROM " + Islemler.SirketName + "..SATTALEP WITH(NOLOCK) WHERE TALKAYNAK=" & 7 & ")SS WHERE 1=1  AND SS.DURUM IN(" & 1 & "," & 3 & "," & 4 & "," & 5 & ")))


                    )SS WHERE SS.URTISHARKALMIKTAR>0
                )
                           
                            SELECT 
                                (ISNULL(SUM(SB.GIRIS), 0) - ISNULL(SUM(SB.CIKIS), 0)) +
                                (SELECT ISNULL(SUM(STP.SIPHARKALMIKTAR), 0) FROM SAT_TALEP_MIKTAR STP) +
	                            (SELECT ISNULL(SUM(ONAYLITALMIKTAR.TALMIKTAR), 0) FROM SATTALEP_MIKTARI ONAYLITALMIKTAR) +
                                (SELECT ISNULL(SUM(EMR.URTISHARKALMIKTAR), 0) FROM IS_EMRI EMR) -
                                (SELECT ISNULL(SUM(TM.TALEP), 0) FROM DEPO_TALEP_MIKTAR TM)-
	                            (SELECT ISNULL(SUM(SM.SIPHARKALMIKTAR), 0) FROM SATIS_SIP_MIKTAR SM) AS BAKIYE
                            FROM STOK_BAKIYE SB;"

                ' STOK_BAKIYE is an aggregate without GROUP BY, so the final SELECT yields one
                ' row, and each ISNULL keeps an empty term at 0 instead of turning the whole sum
                ' NULL.
                Dim Sonuc As Decimal = komut.ExecuteScalar
                Return Sonuc
            Catch ex As Exception
                Throw
            Finally
                ' The Contains checks matter when parsing failed partway: PrmDepolar may then hold
                ' parameters that were created but never added to the command.
                If komut.Parameters.Contains(PrmStkKod) Then komut.Parameters.Remove(PrmStkKod)
                For Each PrmDepo As SqlParameter In PrmDepolar
                    If komut.Parameters.Contains(PrmDepo) Then komut.Parameters.Remove(PrmDepo)
                Next
            End Try

        End Function

    End Class
End Namespace
