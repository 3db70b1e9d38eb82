' Works out the realised cost of one production operation in local currency and in EUR and USD,
' and builds the stock-out lines that record material consumed against a production order.
' MaliyetHesaplaGerceklesen picks the price source by operation type: the latest open purchase
' order line, the STOKMALIYETGETIR procedure up to the order date, or machine rates times the
' recorded duration. It then loads exchange rates through DovizKurlariniYukle and converts through
' DovizMaliyetleriniHesapla. TuketimHareketleriniEkle uses PartiTuketimleriniDagit and
' PartiBakiyesiGetir to split a required quantity across the batches issued to the order. Most
' methods reuse the caller's SqlCommand, clearing its parameters and replacing its text, so its
' earlier contents are lost and the calls must run one after another.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.DbQueries
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Data.PrileZo.Modals
Imports ElleVel.Obredex.Data.Eta.Models

Namespace Data.PrileZo.Manage
    Partial Public Class ManageUretim
        Inherits ModelUretimGrup


        ''' <summary>
        ''' Fills EurKur and UsdKur with the first 'MBNKESAT' rate dated on or after kurTarihi,
        ''' ignoring zero rates; if no such rate exists, the rate is 0.
        ''' </summary>
        Public Sub DovizKurlariniYukle(maliyet As MaliyetToplam, komut As System.Data.SqlClient.SqlCommand, kurTarihi As DateTime)
            maliyet.KurTarihi = kurTarihi.Date
            ' A separate command on the same connection keeps komut's text and parameters intact
            ' for the caller; each rate is a scalar subquery wrapped in ISNULL, so the query
            ' always returns exactly one row.
            Using kurKomut = New SqlCommand("SELECT ISNULL((SELECT TOP 1 DOVHARTUT FROM " & Islemler.MasterName & "..DOVHAR WITH (NOLOCK) WHERE DOVHARTUR='MBNKESAT' AND DOVHARTUT<>0 AND DOVHARKOD='EURO' AND DOVHARTAR>=@TARIH ORDER BY DOVHARTAR ASC),0) AS EURKUR, ISNULL((SELECT TOP 1 DOVHARTUT FROM " & Islemler.MasterName & "..DOVHAR WITH (NOLOCK) WHERE DOVHARTUR='MBNKESAT' AND DOVHARTUT<>0 AND DOVHARKOD='USD' AND DOVHARTAR>=@TARIH ORDER BY DOVHARTAR ASC),0) AS USDKUR", komut.Connection)
                ' SqlClient rejects a command that lacks the connection's pending local
                ' transaction, so the caller's transaction is passed on whenever there is one.
                If komut.Transaction IsNot Nothing Then
                    kurKomut.Transaction = komut.Transaction
                End If
                ' Only the date part is sent, so rates dated earlier on the same day still satisfy
                ' DOVHARTAR >= @TARIH.
                kurKomut.Parameters.Add("@TARIH", SqlDbType.Date).Value = kurTarihi.Date

                Using drd = kurKomut.ExecuteReader
                    If drd.Read Then
                        maliyet.EurKur = CDec(drd("EURKUR"))
                        maliyet.UsdKur = CDec(drd("USDKUR"))
                    End If
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Divides each local-currency figure by the loaded rate; for example, ToplamMaliyet 130
        ''' with EurKur 32.5 gives ToplamMaliyetEuro 4.
        ''' </summary>
        Public Sub DovizMaliyetleriniHesapla(maliyet As MaliyetToplam)
            ' A zero rate means none was found, and the converted fields for that currency are
            ' left untouched rather than causing a division by zero.
            If maliyet.EurKur <> 0 Then
                maliyet.SatinalmaMaliyetEuro = maliyet.SatinalmaMaliyet / maliyet.EurKur
                maliyet.IscilikMaliyetEuro = maliyet.IscilikMaliyet / maliyet.EurKur
                maliyet.GenelUretimMaliyetEuro = maliyet.GenelUretimMaliyet / maliyet.EurKur
                maliyet.ToplamMaliyetEuro = maliyet.ToplamMaliyet / maliyet.EurKur
                maliyet.BirimMaliyetEuro = maliyet.BirimMaliyet / maliyet.EurKur
            End If

            If maliyet.UsdKur <> 0 Then
                maliyet.SatinalmaMaliyetUsd = maliyet.SatinalmaMaliyet / maliyet.UsdKur
                maliyet.IscilikMaliyetUsd = maliyet.IscilikMaliyet / maliyet.UsdKur
                maliyet.GenelUretimMaliyetUsd = maliyet.GenelUretimMaliyet / maliyet.UsdKur
                maliyet.ToplamMaliyetUsd = maliyet.ToplamMaliyet / maliyet.UsdKur
                maliyet.BirimMaliyetUsd = maliyet.BirimMaliyet / maliyet.UsdKur
            End If
        End Sub

        ''' <summary>
        ''' Adds one operation's figures into a running total; BirimMaliyet and the exchange rates
        ''' are not summed, so the caller must set those on the total separately if it needs them.
        ''' </summary>
        Public Sub MaliyetToplaminaEkle(toplam As MaliyetToplam, satir As MaliyetToplam)
            toplam.SatinalmaMaliyet += satir.SatinalmaMaliyet
            toplam.SatinalmaMaliyetEuro += satir.SatinalmaMaliyetEuro
            toplam.SatinalmaMaliyetUsd += satir.SatinalmaMaliyetUsd
            toplam.IscilikMaliyet += satir.IscilikMaliyet
            toplam.IscilikMaliyetEuro += satir.IscilikMaliyetEuro
            toplam.IscilikMaliyetUsd += satir.IscilikMaliyetUsd
            toplam.GenelUretimMaliyet += satir.GenelUretimMaliyet
            toplam.GenelUretimMaliyetEuro += satir.GenelUretimMaliyetEuro
            toplam.GenelUretimMaliyetUsd += satir.GenelUretimMaliyetUsd
            toplam.ToplamMaliyet += satir.ToplamMaliyet
            toplam.ToplamMaliyetEuro += satir.ToplamMaliyetEuro
            toplam.ToplamMaliyetUsd += satir.ToplamMaliyetUsd
            toplam.ToplamSure += satir.ToplamSure
        End Sub

        ''' <summary>
        ''' Runs STOKMALIYETGETIR for one stock code and returns its rows unchanged; optional
        ''' filters that are Nothing are sent as empty strings.
        ''' </summary>
        Public Function MaliyetGetir(
                                    komut As System.Data.SqlClient.SqlCommand,
                                    stkkod As String,
                                    MdlSartGcFlag As String,
                                    MdlSartFisTipi As String,
                                    MdlSartKaynak As String,
                                    Optional MdlSartOperasyonKisaKod As String = Nothing,
                                    Optional MdlSonTarih As DateTime? = Nothing) As DataTable

            Try
                ' The shared command is reset here, so any text or parameters the caller had on
                ' komut are discarded.
                komut.Parameters.Clear()
                komut.CommandText = "
EXEC STOKMALIYETGETIR
    @STKKOD = @STKKOD,
    @TIPLER = @TIPLER,
    @GCFLAGLIST = @GCFLAGLIST,
    @KAYNAKLAR = @KAYNAKLAR,
    @OPERASYON = @OPERASYON,
    @SONTARIH = @SONTARIH"
                komut.Parameters.Add("@STKKOD", SqlDbType.NVarChar, 50).Value = stkkod
                ' A size of -1 sends the list filters as nvarchar(max), so long filter lists are
                ' not truncated.
                komut.Parameters.Add("@TIPLER", SqlDbType.NVarChar, -1).Value = If(MdlSartFisTipi, "")
                komut.Parameters.Add("@GCFLAGLIST", SqlDbType.NVarChar, -1).Value = If(MdlSartGcFlag, "")
                komut.Parameters.Add("@KAYNAKLAR", SqlDbType.NVarChar, -1).Value = If(MdlSartKaynak, "")
                komut.Parameters.Add("@OPERASYON", SqlDbType.NVarChar, 100).Value = If(MdlSartOperasyonKisaKod, "")
                ' With no end date, the procedure is cut off at the current time.
                komut.Parameters.Add("@SONTARIH", SqlDbType.DateTime).Value = If(MdlSonTarih, DateTime.Now)

                Dim dt As New DataTable
                Using da As New SqlDataAdapter(komut)
                    da.Fill(dt)
                End Using

                Return dt
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns at most one row: the open purchase order line with the highest SIPHARREFNO for
        ''' this tracking number and stock code, or an empty table when there is none.
        ''' </summary>
        Public Function MaliyetGetirSiparis(komut As System.Data.SqlClient.SqlCommand, stkkod As String, OprTakipNo As String) As DataTable
            Try
                komut.Parameters.Clear()
                komut.CommandText = "SELECT TOP 1 * FROM " & Islemler.SirketName & "..SIPHAR WHERE SIPHARTAKIPNO=@TAKIPNO
            AND SIPHARSTKKOD=@STKKOD AND SIPHARGCFLAG=@GCFLAG AND SIPHARAKFLAG=@AKFLAG ORDER BY SIPHARREFNO DESC"
                komut.Parameters.Add("@TAKIPNO", SqlDbType.VarChar).Value = If(OprTakipNo, "")
                komut.Parameters.Add("@STKKOD", SqlDbType.VarChar).Value = stkkod
                ' The flag filters come from the Enums.Eta values, so only purchase-side lines
                ' whose open/closed flag equals Acik qualify.
                komut.Parameters.Add("@GCFLAG", SqlDbType.Int).Value = Enums.Eta.Gcflag.Alis
                komut.Parameters.Add("@AKFLAG", SqlDbType.Int).Value = Enums.Eta.AkFlag.Acik

                Dim dtSiparis As New DataTable
                Dim daSiparis As New SqlDataAdapter(komut)
                daSiparis.Fill(dtSiparis)

                Return dtSiparis
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns a MaliyetToplam for miktar units of stkkod consumed by one operation, and flags
        ''' MaliyetsizSaha when no price source is found; on any error it reports the message and
        ''' returns a flagged empty result instead of throwing.
        ''' </summary>
        Public Function MaliyetHesaplaGerceklesen(
        stkkod As String,
        komut As System.Data.SqlClient.SqlCommand,
        miktar As Decimal,
        oprTakipNo As String,
        operasyon As String,
        urtIsHarId As Integer,
        urtEmrId As Integer,
        operasyonKurTarihi As DateTime
            ) As MaliyetToplam

            Try
                Dim sonuc As New MaliyetToplam

                ' Operasyonun fason olup olmadığını kontrol et
                komut.Parameters.Clear()
                ' Takes the first route row with this short code; a missing row gives Nothing from
                ' ExecuteScalar, which the next test treats as not 'FASON İMALAT'.
                komut.CommandText = "SELECT TOP 1 CASE WHEN URTROTAISLCINS='FASON İMALAT' THEN 1 ELSE 0 END FROM " & Islemler.SirketName & "..TURTROTA WHERE URTROTAKISAKOD=@OPERASYON"
                komut.Parameters.Add("@OPERASYON", SqlDbType.VarChar).Value = operasyon
                Dim sonucObj As Object = komut.ExecuteScalar
                Dim fasonMu As Boolean

                ' AndAlso binds tighter than OrElse, so "SATINALMA" takes the order-price path
                ' even when the route lookup returns nothing.
                If sonucObj IsNot Nothing AndAlso Not IsDBNull(sonucObj) AndAlso CInt(sonucObj) = 1 OrElse
                   operasyon = "SATINALMA" Then
                    fasonMu = True
                Else
                    fasonMu = False
                End If

                ' Fason veya satınalma ise siparişten maliyet al
                If fasonMu = True Then
                    ' The order line's unit price times miktar becomes the purchase cost; labour
                    ' and overhead are not set on this path.
                    Dim dtSiparis As DataTable = MaliyetGetirSiparis(komut, stkkod, oprTakipNo)

                    If dtSiparis.Rows.Count > 0 Then
                        ' Siparişten fiyat var - Fason için satınalma maliyeti hesapla
                        sonuc.SatinalmaMaliyet = DecimalDeger(CStr(dtSiparis.Rows(0)("SIPHARFIYAT"))) * miktar
                        ' The rate date defaults to operasyonKurTarihi and is replaced by the
                        ' order line's SIPHARTAR when that column holds a value.
                        Dim operasyonKurTarihSiparis As DateTime = operasyonKurTarihi
                        If dtSiparis.Columns.Contains("SIPHARTAR") AndAlso Not IsDBNull(dtSiparis.Rows(0)("SIPHARTAR")) Then
                            operasyonKurTarihSiparis = CDate(dtSiparis.Rows(0)("SIPHARTAR")).Date
                        End If
                        DovizKurlariniYukle(sonuc, komut, operasyonKurTarihSiparis)
                    Else
                        ' Sipariş bulunamadı - maliyetsiz olarak işaretle
                        sonuc.MaliyetsizSaha = True
                    End If
                ElseIf operasyon = "DEPODAN TÜKETİLDİ" Then
                    Dim dtDepoFis As New DataTable
                    'Operasyon DEPODAN TÜKETİLDİ ise üretim emri tarihine kadarki stok hareketlerinden maliyet bulunur
                    komut.Parameters.Clear()
                    ' Reads the production order's date to use as the cut-off for the stock cost
                    ' procedure.
                    komut.CommandText = "SELECT TOP 1 URTEMRTAR FROM " & Islemler.SirketName & "..TURTEMRFIS WITH (NOLOCK) WHERE URTEMRID=@URTEMRID"
                    komut.Parameters.Add("@URTEMRID", SqlDbType.Int).Value = urtEmrId
                    Dim _sonucObj As Object = komut.ExecuteScalar()
                    If _sonucObj IsNot Nothing AndAlso Not IsDBNull(_sonucObj) Then
                        ' GcFlag "1" and document type "2" are passed with empty source and
                        ' operation filters; if the order date is missing, dtDepoFis stays empty
                        ' and the result is flagged MaliyetsizSaha.
                        dtDepoFis = MaliyetGetir(komut, stkkod, "1", "2", "", "", CDate(_sonucObj))
                    End If
                    If dtDepoFis.Rows.Count > 0 Then
                        ' Only the first row's STKHARFIYAT is used; the row order is whatever the
                        ' procedure returns.
                        sonuc.SatinalmaMaliyet = DecimalDeger(CStr(dtDepoFis.Rows(0)("STKHARFIYAT"))) * miktar
                        DovizBilgisiYukle(sonuc, komut, dtDepoFis, operasyonKurTarihi)
                    Else
                        sonuc.MaliyetsizSaha = True
                    End If
                Else
                    ' Fason olmayan operasyonlar için iş emri hareketinden maliyet bilgilerini al
                    komut.Parameters.Clear()
                    ' Duration is parsed from text as the first two characters times 60 plus the
                    ' last two, so "01:30" becomes 90. The closing date falls back from the line's
                    ' end date to the header date and then to the line date, skipping years up to
                    ' 1900.
                    komut.CommandText = "
SELECT
    T1.URTISHARISTASYON,
    CASE
        WHEN T1.URTISHARSURE IS NULL OR T1.URTISHARSURE = '' THEN 0
        ELSE (CAST(LEFT(T1.URTISHARSURE, 2) AS INT) * 60) + CAST(RIGHT(T1.URTISHARSURE, 2) AS INT)
    END AS GERCEKLESENSURE,
    CASE
        WHEN T1.URTISHARBITTAR IS NOT NULL AND YEAR(T1.URTISHARBITTAR) > 1900 THEN T1.URTISHARBITTAR
        WHEN T2.URTISTAR IS NOT NULL AND YEAR(T2.URTISTAR) > 1900 THEN T2.URTISTAR
        ELSE T1.URTISHARTAR
    END AS ISEMRIKAPAMATARIHI
FROM " & Islemler.SirketName & "..TURTISHAR T1 WITH (NOLOCK)
LEFT JOIN " & Islemler.SirketName & "..TURTISFIS T2 WITH (NOLOCK) ON T1.URTISHARFISID = T2.URTISID
WHERE T1.URTISHARID = @URTISHARID"
                    komut.Parameters.Add("@URTISHARID", SqlDbType.Int).Value = urtIsHarId

                    Dim dtOperasyon As New DataTable
                    Using da As New SqlDataAdapter(komut)
                        da.Fill(dtOperasyon)
                    End Using

                    If dtOperasyon.Rows.Count > 0 Then
                        Dim istasyon As String = dtOperasyon.Rows(0)("URTISHARISTASYON").ToString()
                        ' A blank or NULL duration has already become 0 in SQL, which gives zero
                        ' labour and overhead cost but still counts as costed when the machine row
                        ' exists.
                        Dim gerceklesenSure As Decimal = DecimalDeger(CStr(dtOperasyon.Rows(0)("GERCEKLESENSURE")))

                        ' İş emrinin kapama tarihini al ve kur tarihi olarak kullan
                        Dim isEmriKapamaTarihi As DateTime = operasyonKurTarihi

                        ' If the date is NULL, isEmriKapamaTarihi keeps operasyonKurTarihi for the
                        ' rate lookup, and sonuc.IsEmriKapamaTarihi is not set.
                        If Not IsDBNull(dtOperasyon.Rows(0)("ISEMRIKAPAMATARIHI")) Then
                            isEmriKapamaTarihi = CDate(dtOperasyon.Rows(0)("ISEMRIKAPAMATARIHI")).Date
                            ' Satıra düşmek için MaliyetToplam nesnesine kaydet
                            sonuc.IsEmriKapamaTarihi = isEmriKapamaTarihi
                        End If

                        ' Makine maliyetlerini al
                        komut.Parameters.Clear()
                        komut.CommandText = "SELECT TOP 1 MAKISCILIKMALIYET,MAKGENELURTMALIYET FROM " & Islemler.SirketName & "..TMAKINE WHERE MAKKOD=@ISTASYON"
                        komut.Parameters.Add("@ISTASYON", SqlDbType.VarChar).Value = istasyon

                        Dim dtMakine As New DataTable
                        Using da As New SqlDataAdapter(komut)
                            da.Fill(dtMakine)
                        End Using

                        If dtMakine.Rows.Count > 0 Then
                            ' SÜRE girildiğinde İŞÇİLİK ve GENEL ÜRETİM maliyetlerini hesapla
                            Dim iscilikMaliyetOran As Decimal = DecimalDeger(CStr(dtMakine.Rows(0)("MAKISCILIKMALIYET")))
                            Dim genelUretimMaliyetOran As Decimal = DecimalDeger(CStr(dtMakine.Rows(0)("MAKGENELURTMALIYET")))

                            ' Toplam süreyi kaydet
                            sonuc.ToplamSure = gerceklesenSure

                            ' Maliyetleri hesapla
                            sonuc.IscilikMaliyet = gerceklesenSure * iscilikMaliyetOran
                            ' Both costs scale linearly with duration; for example, 90 with a
                            ' labour rate of 2 and an overhead rate of 0.5 gives 180 and 45.
                            sonuc.GenelUretimMaliyet = gerceklesenSure * genelUretimMaliyetOran

                            ' İş emrinin kapama tarihine göre spot kurlarını yükle (BirimMaliyet'ten önce)
                            DovizKurlariniYukle(sonuc, komut, isEmriKapamaTarihi)
                        Else
                            ' Makine maliyet bilgisi bulunamadı, maliyetsiz saha olarak işaretle
                            sonuc.MaliyetsizSaha = True
                        End If
                    Else
                        ' Operasyon bilgisi bulunamadı, maliyetsiz saha olarak işaretle
                        sonuc.MaliyetsizSaha = True
                    End If
                End If

                ' Toplam maliyeti hesapla
                sonuc.ToplamMaliyet = sonuc.SatinalmaMaliyet + sonuc.IscilikMaliyet + sonuc.GenelUretimMaliyet

                ' Birim maliyeti hesapla
                Dim birimMiktar As Decimal = If(miktar = 0, 1D, miktar)

                ' A zero quantity is treated as 1, so the unit cost equals the total: 130 with
                ' miktar 0 gives 130, and with miktar 5 gives 26.
                sonuc.BirimMaliyet = sonuc.ToplamMaliyet / birimMiktar

                ' Döviz karşılıklarını hesapla
                DovizMaliyetleriniHesapla(sonuc)

                ' Branches that flagged MaliyetsizSaha load no rates here, so their converted
                ' figures are skipped by the zero-rate checks.
                Return sonuc
            Catch ex As Exception
                ' Errors from MaliyetGetir and MaliyetGetirSiparis are re-thrown there and end up
                ' here, where they are shown with the stock code prefixed.
                Msg.Mesaj(stkkod & " - " & ex.Message, True)
                Return New MaliyetToplam With {.MaliyetsizSaha = True}
            End Try
        End Function



        ''' <summary>
        ''' Splits TuketilecekMiktar across the batches issued to this production order, in PARTINO
        ''' order, and sets PartiKaydiVar to whether any issued batch exists. It throws if the
        ''' batches cannot cover the full quantity.
        ''' </summary>
        Private Function PartiTuketimleriniDagit(partiKomut As SqlCommand, UretimEmriId As Long, IsEmriNo As String, StokKod As String, DepoKod As String, TuketilecekMiktar As Decimal, BekleyenCikislar As System.Collections.Generic.List(Of ModelStokGrup.STKHAR), ByRef PartiKaydiVar As Boolean) As List(Of PartiTuketimSatiri)
            Dim SeciliPartiler As New List(Of PartiTuketimSatiri)
            PartiKaydiVar = False

            ' For each batch key (the trimmed serial number, else the barcode, else ''), the query
            ' sums the quantity issued through requests tied to UretimEmriId and subtracts the
            ' quantity already consumed through linked work-order lines. UPDLOCK,HOLDLOCK keep
            ' those rows locked for the rest of the transaction, so concurrent allocations for the
            ' same stock wait.
            partiKomut.CommandText = "WITH CikanPartiler AS (
            SELECT
                P.PARTINO,
                SUM(CAST(ISNULL(C.TALCIKISMIKTAR, 0)
                    AS DECIMAL(28,8))) AS CIKAN_MIKTAR
            FROM " & Islemler.SirketName & "..TDEPTALCIKIS C WITH(UPDLOCK,HOLDLOCK)
            CROSS APPLY
            (
                SELECT ISNULL(COALESCE
                (
                    NULLIF(LTRIM(RTRIM(ISNULL(C.TALCIKISSERINO, ''))), ''),
                    NULLIF(LTRIM(RTRIM(ISNULL(C.TALCIKISBARKOD, ''))), '')
                ), '') AS PARTINO
            ) P
            WHERE C.TALCIKISSTKKOD = '" & StokKod.Replace("'", "''") & "'
              AND EXISTS
              (
                  SELECT 1
                  FROM " & Islemler.SirketName & "..TDEPTALHAR H WITH(UPDLOCK,HOLDLOCK)
                  WHERE H.TALHARTAKIPNO = C.TALCIKISTAKIPNO
                    AND H.TALHARKAYNAKREF = " & UretimEmriId & "
                    AND H.TALHARKAYNAK = " & CStr(7) & "
                    AND H.TALHARSTKKOD = C.TALCIKISSTKKOD
              )
            GROUP BY P.PARTINO
        ),
        OncekiTuketim AS
        (
            SELECT
                LTRIM(RTRIM(ISNULL(S.STKHARPARTINO, ''))) AS PARTINO,
                SUM(CAST(ISNULL(S.STKHARMIKTAR, 0)
                    AS DECIMAL(28,8))) AS TUKETILEN_MIKTAR
            FROM " & Islemler.SirketName & "..STKHAR S WITH(UPDLOCK,HOLDLOCK)
            WHERE S.STKHARGCFLAG = 2
              AND ISNULL(S.STKHARIADE, 0) = 0
              AND ISNULL(S.STKHAROZELFIS, 0) = 0
              AND S.STKHARSTKKOD = '" & StokKod.Replace("'", "''") & "'
              AND S.STKHARANADEPO = '" & DepoKod.Replace("'", "''") & "'
              AND S.STKHARKAYNAK = " & CStr(7) & "
              AND EXISTS (
                  SELECT 1 FROM " & Islemler.SirketName & "..TURTISHAR K
                  WHERE K.URTISHARFISID = S.STKHARREFNO2
                    AND K.URTISHARURTEMRID = " & UretimEmriId & ")
            GROUP BY
                LTRIM(RTRIM(ISNULL(S.STKHARPARTINO, '')))
        )
        SELECT
            C.PARTINO,
            C.CIKAN_MIKTAR,
            ISNULL(O.TUKETILEN_MIKTAR, 0) AS TUKETILEN_MIKTAR,
            C.CIKAN_MIKTAR
                - ISNULL(O.TUKETILEN_MIKTAR, 0) AS KALAN_TAHSIS
        FROM CikanPartiler C
        LEFT JOIN OncekiTuketim O
            ON O.PARTINO = C.PARTINO
        ORDER BY C.PARTINO;"
            Dim DT As New DataTable
            Using da As New SqlDataAdapter(partiKomut)
                da.Fill(DT)
            End Using

            ' An empty result means nothing was issued to this order; the caller then throws
            ' instead of this method.
            PartiKaydiVar = (DT.Rows.Count > 0)
            If Not PartiKaydiVar Then
                Return SeciliPartiler
            End If

            ' Because the caller rejects quantities of 0 or less, reaching the check after the
            ' loop with a nonzero remainder always means a shortfall.
            Dim KalanTuketecekMiktar As Decimal = TuketilecekMiktar

            For Each Row As DataRow In DT.Rows
                If KalanTuketecekMiktar = 0 Then
                    Exit For
                End If

                Dim PartiNo As String = Row("PARTINO").ToString().Trim()
                ' A negative KALAN_TAHSIS, where consumption exceeds issues, is clamped to 0 and
                ' the batch is skipped.
                Dim KalanTahsisMiktari As Decimal = Math.Max(CDec(Row("KALAN_TAHSIS")), 0D)

                If KalanTahsisMiktari <= 0D Then
                    Continue For
                End If

                ' Pending exits in BekleyenCikislar, including lines already added to the caller's
                ' list, are subtracted from both the batch balance and the remaining allocation.
                ' This stops repeated calls from spending the same quantity twice.
                Dim PartiToplamBakiye As Decimal = PartiBakiyesiGetir(partiKomut, StokKod, DepoKod, PartiNo)
                Dim BekleyenAyniCikisMiktari As Decimal = 0D
                For Each BekleyenCikis In BekleyenCikislar
                    ' Matching is exact string equality against the trimmed stock and depot codes
                    ' and the trimmed batch number.
                    If BekleyenCikis.STKHARSTKKOD = StokKod.Trim() AndAlso
                    BekleyenCikis.STKHARANADEPO = DepoKod.Trim() AndAlso
                    BekleyenCikis.STKHARPARTINO = PartiNo Then
                        BekleyenAyniCikisMiktari += BekleyenCikis.STKHARMIKTAR
                    End If
                Next
                Dim PartiGercekBakiyesi As Decimal = Math.Max(PartiToplamBakiye - BekleyenAyniCikisMiktari, 0D)

                ' The usable amount is the smaller of what remains allocated and what is
                ' physically left. For example, an allocation of 8, a balance of 20 and a pending
                ' quantity of 2 gives min(6, 18) = 6.
                Dim KullanilabilirMiktar As Decimal = Math.Min(Math.Max(KalanTahsisMiktari - BekleyenAyniCikisMiktari, 0D), PartiGercekBakiyesi)

                ' For example, needing 10 with batch A usable at 4 and batch B at 6 takes 4 from A
                ' and 6 from B, leaving 0.
                Dim DagitimMiktari As Decimal = Math.Min(KalanTuketecekMiktar, KullanilabilirMiktar)

                If DagitimMiktari > 0 Then
                    SeciliPartiler.Add(New PartiTuketimSatiri With {.PartiNo = PartiNo, .Miktar = DagitimMiktari})
                    KalanTuketecekMiktar -= DagitimMiktari
                End If
            Next

            If KalanTuketecekMiktar <> 0 Then
                ' The message reports the uncovered remainder to four decimals.
                Throw New Exception(DepoKod & " kodlu depoda " & StokKod & " stok kodu için iş emrine çıkılmış partilerin bakiyesi yetersiz. Eksik miktar: " & KalanTuketecekMiktar.ToString("N4"))
            End If

            Return SeciliPartiler
        End Function

        ''' <summary>
        ''' Appends stock-out lines for TuketilecekMiktar to CikisListesi, either split by batch or
        ''' through SerbestKaynakCikislariniOlustur when partiTuketimiKapali is set.
        ''' </summary>
        Public Sub TuketimHareketleriniEkle(komut As SqlCommand, UretimEmriId As Long, IsEmriNo As String, OperasyonTakipNo As String, StokKod As String, StokCins As String, StokBirim As String, DepoKod As String, TuketilecekMiktar As Decimal, CikisListesi As System.Collections.Generic.List(Of ModelStokGrup.STKHAR), Optional partiTuketimiKapali As Boolean = False)
            ' Quantities of zero or less are rejected before any query runs.
            If TuketilecekMiktar <= 0D Then
                Throw New InvalidOperationException(StokKod & " için reçeteden hesaplanan tüketim miktarı sıfırdan büyük olmalıdır.")
            End If

            If partiTuketimiKapali Then
                Dim serbestKaynakCikislari = SerbestKaynakCikislariniOlustur(komut, IsEmriNo, OperasyonTakipNo, StokKod, StokCins, StokBirim, DepoKod, TuketilecekMiktar, CikisListesi)
                For Each serbestKaynakCikisi In serbestKaynakCikislari
                    ' Sequence numbers continue from the current list length, so they stay
                    ' consecutive across both paths and across repeated calls.
                    serbestKaynakCikisi.STKHARSIRANO = CikisListesi.Count + 1
                    CikisListesi.Add(serbestKaynakCikisi)
                Next
                Return
            End If

            Dim PartiKaydiVar As Boolean = False
            ' CikisListesi is passed as the pending-exit list, so quantities already appended in
            ' this run reduce what each batch can still give.
            Dim SeciliPartiler As List(Of PartiTuketimSatiri) =
                PartiTuketimleriniDagit(komut, UretimEmriId, IsEmriNo, StokKod, DepoKod, TuketilecekMiktar, CikisListesi, PartiKaydiVar)

            If PartiKaydiVar Then
                For Each PartiSatiri In SeciliPartiler
                    CikisListesi.Add(New ModelStokGrup.STKHAR() With {
                .STKHARSTKKOD = StokKod,
                .STKHARSTKCINS = StokCins,
                .STKHARSTKBRM = StokBirim,
                .STKHARANADEPO = DepoKod,
                .STKHARMIKTAR = PartiSatiri.Miktar,
                .STKHARPARTINO = PartiSatiri.PartiNo,
                .STKHARSIRANO = CikisListesi.Count + 1,
                .STKHARACIKLAMA = OperasyonTakipNo & " Takip Numaralı Operasyon İçin Oluşturulmuştur.",
                .STKHARACIKLAMA1 = IsEmriNo & " Takip Numaralı İş Emri İçin Oluşturulmuştur.",
                .STKHARACIKLAMA2 = "",
                .STKHARACIKLAMA3 = ""
            })
                Next
            Else
                ' Reached only when no batch was issued to the order; a shortfall on existing
                ' batches has already thrown inside PartiTuketimleriniDagit.
                Throw New InvalidOperationException(IsEmriNo & " iş emrinin " & StokKod & " stoğu için karşılanmış depo talebi bulunamadı.")
            End If
        End Sub

        ''' <summary>
        ''' Returns the net balance of one batch in one depot as incoming quantities (GCFLAG 1)
        ''' minus outgoing ones (GCFLAG 2), excluding special documents.
        ''' </summary>
        Public Function PartiBakiyesiGetir(anaKomut As SqlCommand, stokKodu As String, depoKodu As String, partiNo As String) As Decimal
            ' The command runs on the caller's connection and transaction with UPDLOCK,HOLDLOCK,
            ' so the balance rows stay locked until that transaction ends. An empty partiNo
            ' matches rows whose batch number is NULL.
            Using PartiBakiyeKomut As New SqlCommand("SELECT ISNULL(SUM(CASE WHEN STKHARGCFLAG=1 THEN STKHARMIKTAR WHEN STKHARGCFLAG=2 THEN -STKHARMIKTAR ELSE 0 END),0) FROM " & Islemler.SirketName & "..STKHAR WITH(UPDLOCK,HOLDLOCK) WHERE STKHARSTKKOD=@StokKodu AND STKHARANADEPO=@DepoKodu AND ISNULL(STKHAROZELFIS,0)=0 AND ISNULL(STKHARPARTINO,'')=@PartiNo", anaKomut.Connection, anaKomut.Transaction)

                PartiBakiyeKomut.Parameters.Add("@StokKodu", SqlDbType.VarChar, 100).Value = stokKodu
                PartiBakiyeKomut.Parameters.Add("@DepoKodu", SqlDbType.VarChar, 100).Value = depoKodu
                PartiBakiyeKomut.Parameters.Add("@PartiNo", SqlDbType.VarChar, 100).Value = partiNo
                ' ISNULL around the SUM makes a batch with no movements return 0 instead of
                ' DBNull.
                Return CDec(PartiBakiyeKomut.ExecuteScalar)
            End Using
        End Function

    End Class
End Namespace
