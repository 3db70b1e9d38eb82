' Three database tasks sit on this part of ManageUretim: listing the stock to consume for an
' operation tracking number with its warehouse balances, computing a station's working hours
' between two moments, and writing a production log row. A pure rule decides whether a production
' serial applies. The recipe query runs on a SqlCommand passed in by the caller. The hours and log
' methods instead reuse the class's Command, clearing its parameters and replacing its text on
' every call, so they must not run while that command is in use elsewhere. Every database failure
' is rethrown to the caller.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Tables
Imports ElleVel.Obredex.Data.PrileZo.Models


Namespace Data.PrileZo.Manage
    Partial Public Class ManageUretim
        Inherits ModelUretimGrup



        ''' <summary>
        ''' Builds one SQL batch and returns its rows. It locates the lowest-id TURTISHAR row for
        ''' OprTakipNo and uses LAG over rows sharing the same recipe, upper recipe, stock and work
        ''' order to find whether an earlier operation exists. If none exists, the result is
        ''' stkkod's sub-components, each with per-unit ratio (sum of quantity plus KARSILA divided
        ''' by the upper recipe quantity) and total ratio × miktar. For example, 25 over 10 gives
        ''' 2.5, and with miktar 4 the total is 10. If an earlier operation exists, the result is
        ''' stkkod itself with ratio 1 and total miktar.
        ''' </summary>
        Public Function UretimEmriReceteBilesenGetir(ByVal stkkod As String, ByVal urtEmrId As Integer,
                                           ByVal miktar As Decimal, ByVal command As SqlCommand, ByVal OprTakipNo As String) As DataTable
            Try
                ' When no TURTISHAR row matches, OperasyonDurumu is empty, so neither branch
                ' yields rows and an empty table comes back. A zero or missing upper recipe
                ' quantity also removes the first branch. Balances are entries (flag 1) minus
                ' exits (flag 2), excluding rows whose STKHAROZELFIS is non-zero. They are taken
                ' from the operation's route depot and, separately, from the order's MRP depots.
                ' urtEmrId and miktar are written into the SQL text, so only @OprTakipNo and
                ' @stkkod are bound.
                command.CommandText =
"
;WITH SeciliIsEmri AS
(
    SELECT TOP (1)
        T.URTISHARID,
        T.URTISHARRECKOD,
        T.URTISHARUSTRECKOD,
        T.URTISHARSTKKOD,
        T.URTISHARISEMRNO,
        T.URTISHAROPERASYON,
        T.URTISHARURTEMRID
    FROM " & Islemler.SirketName & "..TURTISHAR T WITH(NOLOCK)
    WHERE T.URTISHAROPRTAKIPNO = @OprTakipNo
    ORDER BY T.URTISHARID
),
IsEmriOperasyonlar AS
(
    SELECT
        T.URTISHARID,
        LAG(T.URTISHARID) OVER
        (
            PARTITION BY
                T.URTISHARRECKOD,
                T.URTISHARUSTRECKOD,
                T.URTISHARSTKKOD,
                T.URTISHARISEMRNO
            ORDER BY T.URTISHARID
        ) AS OncekiOperasyonID
    FROM " & Islemler.SirketName & "..TURTISHAR T WITH(NOLOCK)
    INNER JOIN SeciliIsEmri S
        ON T.URTISHARRECKOD = S.URTISHARRECKOD
       AND T.URTISHARUSTRECKOD = S.URTISHARUSTRECKOD
       AND T.URTISHARSTKKOD = S.URTISHARSTKKOD
       AND T.URTISHARISEMRNO = S.URTISHARISEMRNO
),
OperasyonDurumu AS
(
    SELECT O.OncekiOperasyonID
    FROM IsEmriOperasyonlar O
    INNER JOIN SeciliIsEmri S
        ON S.URTISHARID = O.URTISHARID
),
OperasyonDeposu AS
(
    SELECT TOP (1)
        R.URTROTADEPO AS DEPOKOD
    FROM SeciliIsEmri S
    INNER JOIN " & Islemler.SirketName & "..TURTROTA R WITH(NOLOCK)
        ON R.URTROTAKOD = S.URTISHAROPERASYON
),
MrpDepolari AS
(
    SELECT DISTINCT
        D.URTEMRDEPDEPKOD AS DEPOKOD
    FROM " & Islemler.SirketName & "..TURTEMRDEP D WITH(NOLOCK)
    INNER JOIN SeciliIsEmri S
        ON D.URTEMRDEPEMRID = S.URTISHARURTEMRID
),
STOK_BAKIYE AS
(
    SELECT
        H.STKHARSTKKOD,
        SUM
        (
            CASE
                WHEN H.STKHARGCFLAG = 1
                    THEN ISNULL(H.STKHARMIKTAR, 0)
                ELSE 0
            END
        ) AS GIRIS,
        SUM
        (
            CASE
                WHEN H.STKHARGCFLAG = 2
                    THEN ISNULL(H.STKHARMIKTAR, 0)
                ELSE 0
            END
        ) AS CIKIS
    FROM " & Islemler.SirketName & "..STKHAR H WITH(NOLOCK)
    INNER JOIN OperasyonDeposu D
        ON D.DEPOKOD = H.STKHARANADEPO
    WHERE ISNULL(H.STKHAROZELFIS, 0) = 0
    GROUP BY H.STKHARSTKKOD
),
STOK_BAKIYEMRPDEPO AS
(
    SELECT
        H.STKHARSTKKOD,
        SUM
        (
            CASE
                WHEN H.STKHARGCFLAG = 1
                    THEN ISNULL(H.STKHARMIKTAR, 0)
                ELSE 0
            END
        ) AS GIRIS,
        SUM
        (
            CASE
                WHEN H.STKHARGCFLAG = 2
                    THEN ISNULL(H.STKHARMIKTAR, 0)
                ELSE 0
            END
        ) AS CIKIS
    FROM " & Islemler.SirketName & "..STKHAR H WITH(NOLOCK)
    INNER JOIN MrpDepolari D
        ON D.DEPOKOD = H.STKHARANADEPO
    WHERE ISNULL(H.STKHAROZELFIS, 0) = 0
    GROUP BY H.STKHARSTKKOD
),
UstReceteOzet AS
(
    SELECT
        CAST
        (
            ISNULL
            (
                SUM(CAST(ISNULL(R.URTEMRHARMIKTAR, 0) AS DECIMAL(28,9))),
                0
            )
            AS DECIMAL(28,9)
        ) AS UST_RECETE_MIKTARI
    FROM " & Islemler.SirketName & "..TURTEMRHAR R WITH(NOLOCK)
    WHERE R.URTEMRHARFISID = " & urtEmrId & "
      AND R.URTEMRHARSTKKOD = @stkkod
),
AltReceteOzet AS
(
    SELECT
        R.URTEMRHARSTKKOD,
        MAX(R.URTEMRHARSTKCINS) AS URTEMRHARSTKCINS,
        MAX(R.URTEMRHARSTKBRM) AS URTEMRHARSTKBRM,
        CAST
        (
            SUM
            (
                CAST(ISNULL(R.URTEMRHARMIKTAR, 0) AS DECIMAL(28,9))
                + CAST(ISNULL(R.URTEMRHARKARSILA, 0) AS DECIMAL(28,9))
            )
            AS DECIMAL(28,9)
        ) AS ALT_RECETE_TOPLAMI
    FROM " & Islemler.SirketName & "..TURTEMRHAR R WITH(NOLOCK)
    WHERE R.URTEMRHARFISID = " & urtEmrId & "
      AND R.URTEMRHARUSTKOD = @stkkod
      AND R.URTEMRHARSTKKOD <> @stkkod
      AND
      (
          ISNULL(R.URTEMRHARMIKTAR, 0) > 0
          OR ISNULL(R.URTEMRHARKARSILA, 0) > 0
      )
    GROUP BY R.URTEMRHARSTKKOD
),
TuketilecekStoklar AS
(
    /* İlk operasyonda alt reçetedeki hammaddeler tüketilir. */
    SELECT
        A.URTEMRHARSTKKOD AS STKKOD,
        A.URTEMRHARSTKCINS AS STKCINS,
        A.URTEMRHARSTKBRM AS STKBRM,

        CAST
        (
            A.ALT_RECETE_TOPLAMI
            / NULLIF(U.UST_RECETE_MIKTARI, 0)
            AS DECIMAL(28,9)
        ) AS RECETEMIKTARI,

        CAST
        (
            (
                A.ALT_RECETE_TOPLAMI
                / NULLIF(U.UST_RECETE_MIKTARI, 0)
            ) * " & Con.DecimalToSting(CStr(miktar)) & "
            AS DECIMAL(28,9)
        ) AS URTRECMIKTAR
    FROM AltReceteOzet A
    CROSS JOIN UstReceteOzet U
    CROSS JOIN OperasyonDurumu O
    WHERE O.OncekiOperasyonID IS NULL
      AND U.UST_RECETE_MIKTARI > 0

    UNION ALL

    /* Sonraki operasyonda önceki operasyonun ürünü tüketilir. */
    SELECT
        @stkkod AS STKKOD,
        S.STKCINSI AS STKCINS,
        S.STKBIRIM AS STKBRM,
        CAST(1 AS DECIMAL(28,9)) AS RECETEMIKTARI,
        CAST(" & Con.DecimalToSting(CStr(miktar)) & " AS DECIMAL(28,9)) AS URTRECMIKTAR
    FROM OperasyonDurumu O
    LEFT JOIN " & Islemler.SirketName & "..STKKART S WITH(NOLOCK)
        ON S.STKKOD = @stkkod
    WHERE O.OncekiOperasyonID IS NOT NULL
)
SELECT
    ROW_NUMBER() OVER
    (
        ORDER BY
            ISNULL(S.STKRAFKODU, ''),
            ISNULL(S.STKREYKODU, ''),
            T.STKKOD
    ) AS SIRA,

    ISNULL(S.STKRAFKODU, '') AS RAFKODU,
    ISNULL(S.STKREYKODU, '') AS REYONKODU,
    T.STKKOD AS URTRECSTKKOD,
    COALESCE(NULLIF(T.STKCINS, ''), S.STKCINSI, '') AS URTRECSTKCINS,
    COALESCE(NULLIF(T.STKBRM, ''), S.STKBIRIM, '') AS URTRECSTKBRM,

    /* Toplam İhtiyaç Miktarı */
    T.URTRECMIKTAR,

    /* Birim Miktar */
    T.RECETEMIKTARI,

    /* Depo bakiyeleri miktarla çarpılmaz. */
    CAST
    (
        ISNULL(B.GIRIS, 0) - ISNULL(B.CIKIS, 0)
        AS DECIMAL(28,9)
    ) AS OPERASYONDEPOBAKIYE,

    CAST
    (
        ISNULL(M.GIRIS, 0) - ISNULL(M.CIKIS, 0)
        AS DECIMAL(28,9)
    ) AS OPERASYONDEPOBAKIYEMRP

FROM TuketilecekStoklar T
LEFT JOIN " & Islemler.SirketName & "..STKKART S WITH(NOLOCK)
    ON S.STKKOD = T.STKKOD
LEFT JOIN STOK_BAKIYE B
    ON B.STKHARSTKKOD = T.STKKOD
LEFT JOIN STOK_BAKIYEMRPDEPO M
    ON M.STKHARSTKKOD = T.STKKOD
ORDER BY
    RAFKODU,
    REYONKODU,
    URTRECSTKKOD;"
                ' The caller's command may still carry parameters from an earlier use, and a
                ' duplicate name would make execution fail.
                command.Parameters.Clear()
                ' Nothing becomes an empty string so the parameter always has a value. A tracking
                ' number of '' then simply matches no rows.
                command.Parameters.AddWithValue("@OprTakipNo", If(OprTakipNo, String.Empty))
                command.Parameters.AddWithValue("@stkkod", If(stkkod, String.Empty))

                ' The adapter runs on the caller's command, so it uses whatever connection and
                ' transaction the caller attached. Fill opens and closes that connection itself if
                ' it is closed.
                Dim adp As New SqlClient.SqlDataAdapter(command)
                Dim dt As New DataTable
                adp.Fill(dt)
                Return dt
            Catch ex As Exception
                ' Failures propagate to the caller; nothing is swallowed here.
                Throw ex
            End Try
        End Function


        '2020-10-24 Yarı Mamul için üretilenstok action yapan yerlerde stok seri no kontrolu kalktı. 
        ' İstenirse taslak action yapan yerlerde kontrol edilecek.
        ' Kalite kontrol tarafında da bu methodlar kullanıldığından bu kontrolün yapılması Engellenmiş bir fonksiyon kullanılır.
        Public Shared Function UretimSerisiKullanilacakMi(ByVal uretilenStokMu As Boolean,
                                                   ByVal seriZorunlu As Boolean,
                                                   ByVal atanmisSeriVar As Boolean) As Boolean
            ' True only for produced stock. Then, if a serial is mandatory, the answer is True;
            ' otherwise it depends on a serial already being assigned. For example, (True, False,
            ' False) gives False, (True, False, True) gives True, and any call with uretilenStokMu
            ' False gives False.
            Return uretilenStokMu AndAlso If(seriZorunlu, True, atanmisSeriVar)
        End Function

#Region "MESAİ İÇİ SÜRE"
        ''' <summary>
        ''' Returns hours, not a TimeSpan. For each weekday from basTarih's date through bitTarih's
        ''' date, each shift window is clipped to the production interval, and overlapping breaks
        ''' are then subtracted. For example, shift 08:00–17:00, break 12:00–13:00 and production
        ''' Monday 10:00–15:00 clip to 5 hours, minus 1 break hour, giving 4. Shift and break times
        ''' are added to the same calendar date, so a shift whose end time precedes its start
        ''' contributes nothing.
        ''' </summary>
        Public Function IstasyonCalismaSuresiHesapla(ByVal istasyonKodu As String, ByVal basTarih As DateTime, ByVal bitTarih As DateTime) As Decimal
            Try
                ' An empty or reversed interval yields zero before any database call.
                If basTarih >= bitTarih Then Return 0

                ' Tuples hold time-of-day offsets (start, end), applied to each day later.
                Dim mesaiAraliklari As New List(Of (TimeSpan, TimeSpan))()
                Dim molaAraliklari As New List(Of (TimeSpan, TimeSpan))()
                Dim toplamSure As Decimal = 0

                ' 1. Makine mesaiyi çek
                Command.CommandText = $"SELECT MAKMESBASSAAT, MAKMESBITSAAT FROM {Islemler.SirketName}..TMAKINEMESAI WITH(NOLOCK) WHERE MAKMESMAKKOD = @istasyonKodu"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@istasyonKodu", istasyonKodu)

                ' The reader must be disposed before the next query runs on the same Command,
                ' because a connection without MARS allows only one open reader.
                Using reader = Command.ExecuteReader()
                    While reader.Read()
                        Dim basSaatStr = reader("MAKMESBASSAAT").ToString()
                        Dim bitSaatStr = reader("MAKMESBITSAAT").ToString()

                        ' TimeSpan.Parse throws on text it cannot read, including the empty string
                        ' a NULL column turns into. That exception ends the calculation.
                        Dim basSaat = TimeSpan.Parse(basSaatStr)
                        Dim bitSaat = TimeSpan.Parse(bitSaatStr)

                        mesaiAraliklari.Add((basSaat, bitSaat))
                    End While
                End Using

                ' Without shift rows no time can count, so the break query is skipped.
                If mesaiAraliklari.Count = 0 Then Return 0

                ' 2. Makine mola bilgilerini çek
                Command.CommandText = $"SELECT MAKMOLABASSAAT, MAKMOLABITSAAT FROM {Islemler.SirketName}..TMAKINEMOLA WITH(NOLOCK) WHERE MAKMOLAMAKKOD = @istasyonKodu"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@istasyonKodu", istasyonKodu)

                Using readerMola = Command.ExecuteReader()
                    While readerMola.Read()
                        Dim basSaatStr = readerMola("MAKMOLABASSAAT").ToString()
                        Dim bitSaatStr = readerMola("MAKMOLABITSAAT").ToString()

                        Dim basSaat = TimeSpan.Parse(basSaatStr)
                        Dim bitSaat = TimeSpan.Parse(bitSaatStr)

                        molaAraliklari.Add((basSaat, bitSaat))
                    End While
                End Using

                ' 1. Gün mesaileri ve moladan sonra hesaplama yapılır
                Dim tarih As Date = basTarih.Date
                ' Whole-day stepping includes the end date; clipping against basTarih and bitTarih
                ' trims the first and last days.
                While tarih <= bitTarih.Date
                    ' Saturdays and Sundays are excluded regardless of what the shift table says.
                    If tarih.DayOfWeek = DayOfWeek.Saturday OrElse tarih.DayOfWeek = DayOfWeek.Sunday Then
                        tarih = tarih.AddDays(1)
                        Continue While ' Cumartesi ve Pazar gününü atla
                    End If

                    For Each mesai In mesaiAraliklari
                        Dim mesaiBasTarih = tarih.Add(mesai.Item1)
                        Dim mesaiBitTarih = tarih.Add(mesai.Item2)

                        ' Mesai aralığını üretim başlangıç ve bitiş tarihleri ile kesiştir
                        Dim gerceklesenBasTarih = If(basTarih > mesaiBasTarih, basTarih, mesaiBasTarih)
                        ' The effective window is the later start and the earlier end. For
                        ' example, shift 08:00–17:00 with production starting at 10:00 gives a
                        ' window of 10:00–17:00.
                        Dim gerceklesenBitTarih = If(bitTarih < mesaiBitTarih, bitTarih, mesaiBitTarih)

                        ' The production interval misses this shift on this day.
                        If gerceklesenBitTarih <= gerceklesenBasTarih Then Continue For

                        Dim sure = gerceklesenBitTarih - gerceklesenBasTarih

                        ' 3. Mola çıkarımı
                        For Each mola In molaAraliklari
                            Dim molaBasTarih = tarih.Add(mola.Item1)
                            Dim molaBitTarih = tarih.Add(mola.Item2)

                            ' A break touching the window only at an edge, or lying outside it,
                            ' removes no time.
                            If molaBitTarih <= gerceklesenBasTarih OrElse molaBasTarih >= gerceklesenBitTarih Then
                                Continue For
                            End If

                            ' Only the part of the break inside the effective window is removed.
                            ' For example, break 12:00–13:00 in window 12:30–15:00 removes 30
                            ' minutes.
                            Dim gercekMolaBas = If(molaBasTarih > gerceklesenBasTarih, molaBasTarih, gerceklesenBasTarih)
                            Dim gercekMolaBit = If(molaBitTarih < gerceklesenBitTarih, molaBitTarih, gerceklesenBitTarih)

                            If gercekMolaBit > gercekMolaBas Then
                                sure -= (gercekMolaBit - gercekMolaBas)
                            End If
                        Next

                        ' Only positive remainders are added, so a window swallowed by breaks adds
                        ' nothing.
                        If sure.TotalHours > 0 Then
                            ' Fractional hours are kept; for example, 90 minutes adds 1.5.
                            toplamSure += CDec(sure.TotalHours)
                        End If
                    Next

                    ' 3. Bir sonraki güne geç
                    tarih = tarih.AddDays(1)
                End While

                Return toplamSure
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region


#Region "Urtlog"
        ''' <summary>
        ''' Inserts exactly one TURTLOG row through the shared Command, mapping each argument to its
        ''' same-named column. LOGTAR is bound as the text produced by Con.DateToSting, not as a
        ''' Date value.
        ''' </summary>
        Public Sub InsertUrtLog(ByVal LogTar As Date, ByVal Konu As Enums.UrtLogKonu, ByVal KytKodu As String, ByVal KytKodu2 As String, ByVal Refno As Integer, ByVal Refno2 As String, ByVal KulKod As String, ByVal Acik1 As String, ByVal Acik2 As String, ByVal Acik3 As String, ByVal Acik4 As String, ByVal Acik5 As String, ByVal Say1 As Decimal, ByVal Say2 As Decimal, ByVal Say3 As Decimal, ByVal Say4 As Decimal, ByVal Say5 As Decimal, ByVal TakipNo As String)
            Try
                ' Clearing first drops parameters left by an earlier use of Command, such as
                ' @istasyonKodu.
                Command.Parameters.Clear()
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TURTLOG(LOGTAR,LOGKONU,LOGKYTKOD,LOGKYTKOD2,LOGREFNO,LOGREFNO2,LOGKULKOD,LOGTAKIPNO,
                                        LOGACIK1,LOGACIK2,LOGACIK3,LOGACIK4,LOGACIK5,LOGSAY1,LOGSAY2,LOGSAY3,LOGSAY4,LOGSAY5) 
                                        VALUES(@LOGTAR,@LOGKONU,@LOGKYTKOD,@LOGKYTKOD2,@LOGREFNO,@LOGREFNO2,@LOGKULKOD,@LOGTAKIPNO,
                                        @LOGACIK1,@LOGACIK2,@LOGACIK3,@LOGACIK4,@LOGACIK5,@LOGSAY1,@LOGSAY2,@LOGSAY3,@LOGSAY4,@LOGSAY5)"
                Command.Parameters.AddWithValue("@LOGTAR", Con.DateToSting(CStr(LogTar), True))
                Command.Parameters.AddWithValue("@LOGKONU", Konu)
                ' Unlike the recipe query, strings are not guarded. A Nothing argument leaves its
                ' parameter without a value, and SqlClient then rejects the command when it
                ' executes.
                Command.Parameters.AddWithValue("@LOGKYTKOD", KytKodu)
                Command.Parameters.AddWithValue("@LOGKYTKOD2", KytKodu2)
                Command.Parameters.AddWithValue("@LOGREFNO", Refno)
                Command.Parameters.AddWithValue("@LOGREFNO2", Refno2)
                Command.Parameters.AddWithValue("@LOGKULKOD", KulKod)
                Command.Parameters.AddWithValue("@LOGACIK1", Acik1)
                Command.Parameters.AddWithValue("@LOGACIK2", Acik2)
                Command.Parameters.AddWithValue("@LOGACIK3", Acik3)
                Command.Parameters.AddWithValue("@LOGACIK4", Acik4)
                Command.Parameters.AddWithValue("@LOGACIK5", Acik5)
                Command.Parameters.AddWithValue("@LOGSAY1", Say1)
                Command.Parameters.AddWithValue("@LOGSAY2", Say2)
                Command.Parameters.AddWithValue("@LOGSAY3", Say3)
                Command.Parameters.AddWithValue("@LOGSAY4", Say4)
                Command.Parameters.AddWithValue("@LOGSAY5", Say5)
                Command.Parameters.AddWithValue("@LOGTAKIPNO", TakipNo)
                ' Parameters are matched by name, so the order they were added in does not matter.
                ' The insert runs on whatever connection and transaction Command currently holds.
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
#End Region


    End Class
End Namespace
