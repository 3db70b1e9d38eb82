' Computes a theoretical cost total for a stock code by adding up MaliyetToplam pieces built from
' price rows returned by MaliyetGetir, machine hourly rates in TMAKINE and operation times.
' MaliyetHesaplaTeorik picks one of three paths. If the code has no active recipe, it prices it
' from a single price row. With AltSatirlariHesapla it expands the whole recipe tree in SQL and
' hands each flattened row to MaliyetHesaplaTeorikSatir. Otherwise it walks the code's own
' TURTRECDETAY rows and their semicolon lists of operations. Every query reuses the caller's one
' SqlCommand and clears its Parameters around each query, and each piece loads currency rates
' before DovizMaliyetleriniHesapla runs and MaliyetToplaminaEkle adds it to the total.
Imports DevExpress.Utils
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports Newtonsoft.Json
Imports System.Web
Imports DevExpress.Data.PivotGrid
Imports DevExpress.XtraPivotGrid

Namespace Data.PrileZo.Manage
Partial Public Class ManageUretim
    Inherits ElleVel.Obredex.Data.PrileZo.Models.ModelUretimGrup

    ''' <summary>
    ''' Returns the summed cost for miktar units of stkkod; when OprSiraNo is non-zero only the
    ''' operation at that 1-based position is costed, and MdlSart* values are passed through as
    ''' filters for price lookups.
    ''' </summary>
    Public Function MaliyetHesaplaTeorik(ByVal AltSatirlariHesapla As Boolean, ByVal stkkod As String, ByVal miktar As Decimal, ByVal komut As SqlClient.SqlCommand, ByVal MdlSartGcFlag As String, ByVal MdlSartFisTipi As String, ByVal MdlSartKaynak As String, ByVal MdlSartOperasyon As String, ByVal OprSiraNo As Integer) As MaliyetToplam
        Try


            Dim ToplamMaliyetler As New MaliyetToplam
            Dim varmi As Integer = 0
            ' The recipe check runs only when the recipe module is enabled; otherwise varmi stays
            ' 0 and the code is always priced as a plain item.
            If Islemler.Config(0).MdlUretimRecete = True Then
                komut.Parameters.Clear()
                komut.CommandText = "SELECT COUNT(*) FROM " & Islemler.SirketName & "..TURTRECKART WHERE URTRECKOD=@STKKOD AND URTRECCALFLAG=1 "
                komut.Parameters.Add("@STKKOD", SqlDbType.VarChar, 40).Value = If(stkkod, "")
                ' ExecuteScalar returns an Object that is converted implicitly to Integer here, so
                ' any header row with URTRECCALFLAG=1 sends control into the recipe branch.
                varmi = komut.ExecuteScalar
                komut.Parameters.Clear()
            End If
            ' No-recipe path: cost is the first price row's STKHARFIYAT times miktar, e.g. 12.5 ×
            ' 4 = 50.
            If varmi = 0 Then
                Dim Maliyetler As DataTable = MaliyetGetir(komut, stkkod, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak, MdlSartOperasyon)
                Dim yeniMaliyet As New MaliyetToplam
                If Maliyetler.Rows.Count > 0 Then
                    DovizBilgisiYukle(yeniMaliyet, komut, Maliyetler, Maliyetler(0)("STKHARTAR"))

                    yeniMaliyet.SatinalmaMaliyet = CDec(Maliyetler(0)("STKHARFIYAT")) * miktar
                    yeniMaliyet.ToplamMaliyet = yeniMaliyet.SatinalmaMaliyet
                    DovizMaliyetleriniHesapla(yeniMaliyet)
                    MaliyetToplaminaEkle(ToplamMaliyetler, yeniMaliyet)
                Else
                    ' A missing price adds nothing to the totals and only raises the
                    ' MaliyetsizSaha flag, so callers can tell a zero cost from an unpriced one.
                    ToplamMaliyetler.MaliyetsizSaha = True
                End If
            Else
                'BOM listeleri gidiyoruz...
                If AltSatirlariHesapla = True Then
                    ' CTE limit (özyinelemeli fonksiyonda aşırı özyineleme olmaması için)
                    komut.Parameters.Clear()
                    ' The recursive CTE multiplies each child's quantity by its parent's running
                    ' total, so a root line of 2 with a child of 3 gives 6. Rows are then grouped
                    ' and summed, and URTRECOPR is split on ';' into one row per operation. "A;B"
                    ' yields two rows with SIRANO from ROW_NUMBER and the same MIKTAR. A blank
                    ' list yields one row named 'SATINALMA' with SIRANO 0. TURTROTA supplies the
                    ' route code and description, and MAXRECURSION 100 caps tree depth.
                    komut.CommandText = "
DECLARE @ReceteSatirlari TABLE (
    ID VARCHAR(64),
    PARENTID VARCHAR(64),
    URTRECKOD VARCHAR(40),
    URTRECSTKKOD VARCHAR(40),
    URTRECSTKCINS VARCHAR(80),
    URTRECSTKBRM VARCHAR(40),
    URTRECMIKTAR DECIMAL(28,9),
    URTRECOPR VARCHAR(400),
    URTRECOPRSURE VARCHAR(200),
    URTRECSETUPSURE VARCHAR(200),
    URTRECISTASYON VARCHAR(200)
);

-- ID/PARENTID degerlerini ayni acilimdan alarak her kullanim yolunu koru.
INSERT INTO @ReceteSatirlari
SELECT ID,PARENTID,URTRECKOD,URTRECSTKKOD,URTRECSTKCINS,URTRECSTKBRM,
       URTRECMIKTAR,URTRECOPR,URTRECOPRSURE,URTRECSETUPSURE,URTRECISTASYON
FROM " & Islemler.SirketName & "..TRECETEIZLE(@RECKOD);

;WITH MiktarliRecete AS (
    SELECT R.*, CAST(R.URTRECMIKTAR AS DECIMAL(28,9)) AS TOPLAMMIKTAR
    FROM @ReceteSatirlari R
    WHERE R.PARENTID = '0'

    UNION ALL

    SELECT C.*, CAST(P.TOPLAMMIKTAR * C.URTRECMIKTAR AS DECIMAL(28,9)) AS TOPLAMMIKTAR
    FROM @ReceteSatirlari C
    INNER JOIN MiktarliRecete P ON C.PARENTID = P.ID
)



	SELECT 
    Final.URTRECSTKKOD,
    Final.URTRECSTKCINS,
    Final.URTRECSTKBRM,
    -- Operasyonu olmayanlar için SIRA_NO 0 döner, diğerleri 1, 2, 3...
    CASE WHEN Final.URTEMRHAROPERASYONADI = 'SATINALMA' THEN 0 ELSE Final.SIRANO END AS SIRANO,
    Final.URTEMRHAROPERASYON,
    Final.URTEMRHAROPERASYONADI,
    Final.URTRECOPR,
    Final.URTRECOPRSURE,
    Final.URTRECSETUPSURE,
    Final.URTRECISTASYON,
    SUM(Final.MIKTAR) AS MIKTAR
FROM (
    SELECT 
        T1.URTRECSTKKOD,
        T1.URTRECSTKCINS,
        T1.URTRECSTKBRM,
        T1.URTRECOPR,
        T1.URTRECOPRSURE,
        T1.URTRECSETUPSURE,
        T1.URTRECISTASYON,
        -- Operasyon doluysa sıra no ver, boşsa 0 ver (birleşmeleri için)
        CASE 
            WHEN LTRIM(RTRIM(ISNULL(n.v.value('.', 'nvarchar(100)'), ''))) = '' THEN 0 
            ELSE ROW_NUMBER() OVER (PARTITION BY T1.URTRECSTKKOD,T1.URTRECKOD ORDER BY (SELECT NULL)) 
        END AS SIRANO,
        ISNULL(T3.URTROTAKISAKOD, 
            CASE WHEN LTRIM(RTRIM(ISNULL(n.v.value('.', 'nvarchar(100)'), ''))) = '' THEN 'SATINALMA' ELSE LTRIM(RTRIM(n.v.value('.', 'nvarchar(100)'))) END
        ) AS URTEMRHAROPERASYON,
        ISNULL(T3.URTROTAACIKLAMA, 
            CASE WHEN LTRIM(RTRIM(ISNULL(n.v.value('.', 'nvarchar(100)'), ''))) = '' THEN 'SATINALMA' ELSE LTRIM(RTRIM(n.v.value('.', 'nvarchar(100)'))) END
        ) AS URTEMRHAROPERASYONADI,
        T1.URTRECMIKTAR AS MIKTAR
    FROM (
        SELECT 
            URTRECKOD,URTRECSTKKOD, URTRECSTKCINS, URTRECSTKBRM, SUM(TOPLAMMIKTAR) AS URTRECMIKTAR, URTRECOPR, URTRECOPRSURE, URTRECSETUPSURE, URTRECISTASYON,
            -- Operasyon alanı boşsa bile en az bir düğüm oluşturuyoruz (birleşme için)
            CAST('<x>' + REPLACE(CASE WHEN ISNULL(URTRECOPR,'') = '' THEN ' ' ELSE URTRECOPR END, ';', '</x><x>') + '</x>' AS XML) AS OprXML
        FROM MiktarliRecete
        WHERE TOPLAMMIKTAR <> 0
GROUP BY URTRECKOD,URTRECSTKKOD,URTRECSTKCINS,URTRECSTKBRM,URTRECOPR,URTRECOPRSURE,URTRECSETUPSURE,URTRECISTASYON
    ) T1
    CROSS APPLY OprXML.nodes('/x') AS n(v)
    LEFT JOIN " & Islemler.SirketName & "..TURTROTA T3 ON LTRIM(RTRIM(n.v.value('.', 'nvarchar(100)'))) = T3.URTROTAKOD
) AS Final
GROUP BY 
    Final.URTRECSTKKOD,
    Final.URTRECSTKCINS,
    Final.URTRECSTKBRM,
    CASE WHEN Final.URTEMRHAROPERASYONADI = 'SATINALMA' THEN 0 ELSE Final.SIRANO END,
    Final.URTEMRHAROPERASYON,
    Final.URTEMRHAROPERASYONADI,
    Final.URTRECOPR,
    Final.URTRECOPRSURE,
    Final.URTRECSETUPSURE,
    Final.URTRECISTASYON
ORDER BY final.URTRECSTKKOD,SIRANO
OPTION (MAXRECURSION 100)"
                    ' Unlike the other queries, stkkod is bound here without replacing Nothing
                    ' with an empty string.
                    komut.Parameters.Add("@RECKOD", SqlDbType.VarChar, 40).Value = stkkod
                    Dim dtiizle As New DataTable

                    Using dai As New SqlClient.SqlDataAdapter(komut)
                        dai.Fill(dtiizle)
                    End Using

                    komut.Parameters.Clear()

                    For Each ro As DataRow In dtiizle.Rows
                        Dim siraNo As Integer = CInt(ro("SIRANO"))
                        ' With OprSiraNo 2, rows with SIRANO 1 or 3 are skipped, while SIRANO 2
                        ' rows and SIRANO 0 (no-operation) rows are still costed.
                        If OprSiraNo <> 0 AndAlso siraNo <> 0 AndAlso siraNo <> OprSiraNo Then Continue For
                        Dim k As String = ro("URTEMRHAROPERASYON").ToString
                        ' 'SATINALMA' is turned back into an empty operation so the row-level
                        ' price lookup gets no operation filter.
                        Dim sonuc As MaliyetToplam = MaliyetHesaplaTeorikSatir(
                            ro("URTRECSTKKOD").ToString,
                            CDec(ro("MIKTAR")),
                            komut, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak,
                            If(k = "SATINALMA", "", k),
                            siraNo,
                            ro("URTRECOPR").ToString,
                            ro("URTRECOPRSURE").ToString,
                            ro("URTRECSETUPSURE").ToString,
                            ro("URTRECISTASYON").ToString)
                        MaliyetToplaminaEkle(ToplamMaliyetler, sonuc)
                    Next
                    ' Returning here means the TURTRECDETAY walk below runs only when
                    ' AltSatirlariHesapla is False.
                    Return ToplamMaliyetler
                End If
                komut.Parameters.Clear()
                ' Reads only the detail rows whose recipe code and component code both equal
                ' stkkod, that is, the code's own line with its operation lists.
                komut.CommandText = "SELECT * FROM " & Islemler.SirketName & "..TURTRECDETAY 
           WHERE URTRECSTKKOD=@STKKOD AND URTRECKOD=@STKKOD"
                komut.Parameters.Add("@STKKOD", SqlDbType.VarChar, 40).Value = If(stkkod, "")
                Dim dt As New DataTable
                ' DataAdapter oluştur ve DataTable'i doldur
                Dim da As New SqlClient.SqlDataAdapter(komut)
                ' A new adapter is created on the shared command, so the parameters must still be
                ' bound when Fill runs.
                da.Fill(dt)
                komut.Parameters.Clear()
                For i = 0 To dt.Rows.Count - 1
                    Dim uretataban As Integer = dt(i)("URTRECSATIRTIP")
                    Dim stkkodu As String = dt(i)("URTRECSTKKOD").ToString
                    Dim urtoprkod As String = dt(i)("URTRECOPR").ToString
                    Dim urtoprstkod As String = dt(i)("URTRECOPRSURE").ToString
                    Dim urtoprstsurekod As String = dt(i)("URTRECSETUPSURE").ToString
                    Dim urtoprstkstasyon As String = dt(i)("URTRECISTASYON").ToString
                    ' The quantity goes through ToString and an implicit string-to-Decimal
                    ' conversion, which uses the current culture.
                    Dim urtboyutekimik As Decimal = dt(i)("URTRECMIKTAR").ToString
                    ' Reached only with AltSatirlariHesapla False, so the caller's miktar replaces
                    ' the row quantity for every line.
                    If AltSatirlariHesapla = False Then urtboyutekimik = miktar
                    'İstenen stok başlangıcı ise (komponent ve façon olabilir defaultta satınalma girilecek)
                    If uretataban = 1 And stkkodu <> stkkod And AltSatirlariHesapla = True Then
                        ' This lookup passes no operation, unlike the no-recipe path, so only the
                        ' GcFlag, FisTipi and Kaynak conditions apply.
                        Dim satinalma As DataTable = MaliyetGetir(komut, stkkodu, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak)
                        Dim yeniMaliyet As New MaliyetToplam
                        If satinalma.Rows.Count > 0 Then
                            Dim hesaplanan As Decimal = satinalma(0)("STKHARFIYAT") * urtboyutekimik
                            DovizBilgisiYukle(yeniMaliyet, komut, satinalma, satinalma(0)("STKHARTAR"))

                            yeniMaliyet.SatinalmaMaliyet = hesaplanan
                            yeniMaliyet.ToplamMaliyet = hesaplanan
                            DovizMaliyetleriniHesapla(yeniMaliyet)
                            MaliyetToplaminaEkle(ToplamMaliyetler, yeniMaliyet)
                            Console.WriteLine(stkkodu & " - SATINALMA - " & hesaplanan)
                        Else
                            ToplamMaliyetler.MaliyetsizSaha = True
                        End If
                    End If
                    'Operasyon listesi boş değilse
                    If urtoprkod <> "" Then
                        ' The four lists are parallel: position j of each belongs to the j-th
                        ' operation.
                        Dim arrkod() As String = urtoprkod.Split(";")
                        Dim arrsure() As String = urtoprstkod.Split(";")
                        Dim subarrsure() As String = urtoprstsurekod.Split(";")
                        Dim arristasyon() As String = urtoprstkstasyon.Split(";")
                        'Dizi sayısı istasyon ve surekod ve urtoprkod için hep aynı olmak zorunda
                        If arrkod.Count <> arristasyon.Count Or arrkod.Count <> arrsure.Count Then
                            Return ToplamMaliyetler
                        End If

                        'Operasyonlar dönülüyor
                        For j = 0 To arrkod.Count - 1

                            If String.IsNullOrWhiteSpace(arrkod(j)) = False Then

                                komut.Parameters.Clear()
                                komut.CommandText = "SELECT TOP 1 URTROTAKISAKOD FROM " & Islemler.SirketName & "..TURTROTA WITH (NOLOCK) WHERE URTROTAKOD = @OPRKOD"
                                komut.Parameters.Add("@OPRKOD", SqlDbType.VarChar).Value = arrkod(j).ToString.Trim
                                ' Holds the route's URTROTAKISAKOD, used both as the operation
                                ' filter and in the price lookup for outside work.
                                Dim komponentOperasyonum As String = komut.ExecuteScalar()
                                komut.Parameters.Clear()

                                ' OprSiraNo is 1-based, so OprSiraNo 2 costs only j = 1. With
                                ' AltSatirlariHesapla False the route code must also equal
                                ' MdlSartOperasyon.
                                If OprSiraNo <> 0 Then
                                    If MdlSartOperasyon <> komponentOperasyonum And AltSatirlariHesapla = False Then Continue For
                                    If j + 1 <> OprSiraNo Then
                                        Continue For
                                    End If
                                End If
                                'Operasyon dış sahadan mı geliyor ?
                                komut.CommandText = "SELECT CASE WHEN URTROTAISLCINS='FASON İMALAT' THEN 1 ELSE 0 END AS SAY FROM " & Islemler.SirketName & "..TURTROTA WHERE URTROTAKOD=@OPRKOD"
                                komut.Parameters.Add("@OPRKOD", SqlDbType.VarChar).Value = arrkod(j).ToString.Trim
                                Dim disarimi As Integer = komut.ExecuteScalar()
                                komut.Parameters.Clear()
                                ' Routes whose URTROTAISLCINS is 'FASON İMALAT' are costed as
                                ' bought-in work from a price row filtered by that operation, not
                                ' from machine time.
                                If disarimi = 1 Then
                                    Dim satinalma As DataTable = MaliyetGetir(komut, stkkodu, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak, komponentOperasyonum)
                                    Dim yeniMaliyet As New MaliyetToplam

                                    If satinalma.Rows.Count > 0 Then
                                        Dim hesaplanan As Decimal = CDec(satinalma(0)("STKHARFIYAT")) * urtboyutekimik
                                        DovizBilgisiYukle(yeniMaliyet, komut, satinalma, satinalma(0)("STKHARTAR"))

                                        yeniMaliyet.SatinalmaMaliyet = hesaplanan
                                        yeniMaliyet.ToplamMaliyet = hesaplanan

                                        DovizMaliyetleriniHesapla(yeniMaliyet)
                                        MaliyetToplaminaEkle(ToplamMaliyetler, yeniMaliyet)

                                        Console.WriteLine(stkkodu & " - " & komponentOperasyonum & " - " & hesaplanan)
                                    Else
                                        ToplamMaliyetler.MaliyetsizSaha = True
                                    End If

                                Else
                                    Dim hesaplanatoplamsure As Decimal = (DecimalDeger(ListeDegeri(arrsure, j)) * If(disarimi = 1, 1, urtboyutekimik)) + DecimalDeger(ListeDegeri(subarrsure, j))
                                    ' Other operations are costed from the hourly labour and
                                    ' overhead rates of the station at the same list position.
                                    komut.CommandText = "SELECT MAKISCILIKMALIYET,MAKGENELURTMALIYET FROM " & Islemler.SirketName & "..TMAKINE WHERE MAKKOD=@MAKKOD"
                                    komut.Parameters.Add("@MAKKOD", SqlDbType.VarChar).Value = arristasyon(j).ToString.Trim
                                    Dim dtmaliyet As New DataTable
                                    Dim damaliyet As New SqlClient.SqlDataAdapter(komut)
                                    damaliyet.Fill(dtmaliyet)
                                    komut.Parameters.Clear()
                                    If dtmaliyet.Rows.Count > 0 Then
                                        Dim saatlikiscilik As Decimal = dtmaliyet(0)("MAKISCILIKMALIYET")
                                        Dim saatlikgenelgider As Decimal = dtmaliyet(0)("MAKGENELURTMALIYET")
                                        Dim surem As Decimal = DecimalDeger(ListeDegeri(arrsure, j))
                                        Dim surestm As Decimal = DecimalDeger(ListeDegeri(subarrsure, j))
                                        ' Setup time is added once per row, not per unit: run 0.5
                                        ' × 10 units + setup 1 = 6 hours. At rates 20 and 5 this
                                        ' gives 120 labour, 30 overhead and 150 total.
                                        Dim toplamsure As Decimal = (surem * urtboyutekimik) + surestm 'setupsüreside hesaba katıldı
                                        Dim iscilik As Decimal = toplamsure * saatlikiscilik
                                        Dim genelgider As Decimal = toplamsure * saatlikgenelgider
                                        Dim yeniMaliyet As New MaliyetToplam
                                        yeniMaliyet.IscilikMaliyet = iscilik
                                        yeniMaliyet.GenelUretimMaliyet = genelgider
                                        yeniMaliyet.ToplamSure = toplamsure
                                        yeniMaliyet.ToplamMaliyet = iscilik + genelgider
                                        ' Machine costs have no transaction date, so today's
                                        ' exchange rates are used.
                                        GuncelDovizBilgisiYukle(yeniMaliyet, komut)
                                        DovizMaliyetleriniHesapla(yeniMaliyet)
                                        MaliyetToplaminaEkle(ToplamMaliyetler, yeniMaliyet)
                                        Console.WriteLine(stkkodu & " - " & komponentOperasyonum & " - " & iscilik)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            Return ToplamMaliyetler
        Catch ex As Exception
            ' On any error the partial totals are discarded and an empty MaliyetToplam is returned
            ' after reporting.
            Msg.Hata(ex)
            Return New MaliyetToplam
        End Try
    End Function
    ''' <summary>
    ''' Costs one flattened recipe row: either from its price row, or for the single operation at
    ''' position OprSiraNo in the semicolon lists, as outside work or as machine time.
    ''' </summary>
    Public Function MaliyetHesaplaTeorikSatir(ByVal stkkod As String,
                                              ByVal miktar As Decimal,
                                              ByVal komut As SqlClient.SqlCommand,
                                              ByVal MdlSartGcFlag As String,
                                              ByVal MdlSartFisTipi As String,
                                              ByVal MdlSartKaynak As String,
                                              ByVal MdlSartOperasyon As String,
                                              ByVal OprSiraNo As Integer,
                                              ByVal operasyonlar As String,
                                              ByVal operasyonSureleri As String,
                                              ByVal setupSureleri As String,
                                              ByVal istasyonlar As String) As MaliyetToplam

        Dim sonuc As New MaliyetToplam

        Try
            ' SIRANO 0 rows and rows without operations are priced like plain items. A miktar of 0
            ' counts as 1, so price 8 gives 8. BirimMaliyet keeps the raw price.
            If OprSiraNo = 0 OrElse String.IsNullOrWhiteSpace(operasyonlar) Then
                Dim maliyetler As DataTable = MaliyetGetir(komut, stkkod, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak, MdlSartOperasyon)
                If maliyetler.Rows.Count > 0 Then
                    DovizBilgisiYukle(sonuc, komut, maliyetler, maliyetler(0)("STKHARTAR"))

                    sonuc.SatinalmaMaliyet = CDec(maliyetler(0)("STKHARFIYAT")) * If(miktar = 0, 1, miktar)
                    sonuc.BirimMaliyet = maliyetler(0)("STKHARFIYAT")
                    sonuc.ToplamMaliyet = sonuc.SatinalmaMaliyet
                End If
                ' Currency figures are still computed when no price row exists, and the result
                ' then carries only default amounts; MaliyetsizSaha is not set on this path.
                DovizMaliyetleriniHesapla(sonuc)
                Return sonuc
            End If

            Dim arrkod() As String = operasyonlar.Split(";")
            Dim arrsure() As String = operasyonSureleri.Split(";")
            Dim subarrsure() As String = setupSureleri.Split(";")
            Dim arristasyon() As String = istasyonlar.Split(";")
            ' Converts the 1-based sequence to an array index; OprSiraNo 3 with "A;B" is out of
            ' range and returns an empty result.
            Dim index As Integer = OprSiraNo - 1
            If index < 0 OrElse index > arrkod.Length - 1 Then Return sonuc

            Dim oprKod As String = arrkod(index).Trim
            If String.IsNullOrWhiteSpace(oprKod) Then Return sonuc

            komut.Parameters.Clear()
            komut.CommandText = "SELECT TOP 1 URTROTAKISAKOD FROM " & Islemler.SirketName & "..TURTROTA WITH (NOLOCK) WHERE URTROTAKOD = @OPRKOD"
            komut.Parameters.Add("@OPRKOD", SqlDbType.VarChar).Value = oprKod
            Dim komponentOperasyonum As String = komut.ExecuteScalar().ToString()
            komut.Parameters.Clear()
            ' A blank MdlSartOperasyon means no operation filter; otherwise a different route code
            ' yields an empty result.
            If Not String.IsNullOrWhiteSpace(MdlSartOperasyon) AndAlso MdlSartOperasyon <> komponentOperasyonum Then Return sonuc

            komut.CommandText = "SELECT CASE WHEN URTROTAISLCINS='FASON İMALAT' THEN 1 ELSE 0 END AS SAY FROM " & Islemler.SirketName & "..TURTROTA WHERE URTROTAKOD=@OPRKOD"
            komut.Parameters.Add("@OPRKOD", SqlDbType.VarChar).Value = oprKod
            Dim disarimi As Integer = komut.ExecuteScalar()
            komut.Parameters.Clear()

            ' Same outside-work test as in MaliyetHesaplaTeorik; the price row is filtered by the
            ' route code and multiplied by miktar, with 0 treated as 1.
            If disarimi = 1 Then
                Dim maliyetler As DataTable = MaliyetGetir(komut, stkkod, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak, komponentOperasyonum)
                If maliyetler.Rows.Count > 0 Then
                    DovizBilgisiYukle(sonuc, komut, maliyetler, maliyetler(0)("STKHARTAR"))

                    sonuc.SatinalmaMaliyet = CDec(maliyetler(0)("STKHARFIYAT")) * If(miktar = 0, 1, miktar)
                    sonuc.BirimMaliyet = maliyetler(0)("STKHARFIYAT")
                    sonuc.ToplamMaliyet = sonuc.SatinalmaMaliyet
                End If
                DovizMaliyetleriniHesapla(sonuc)
                Return sonuc
            End If

            ' The station comes from the same index as the operation, and a missing or blank
            ' station leaves the result empty.
            Dim istasyon As String = ListeDegeri(arristasyon, index)
            If String.IsNullOrWhiteSpace(istasyon) Then Return sonuc

            komut.CommandText = "SELECT MAKISCILIKMALIYET,MAKGENELURTMALIYET FROM " & Islemler.SirketName & "..TMAKINE WHERE MAKKOD=@MAKKOD"
            komut.Parameters.Add("@MAKKOD", SqlDbType.VarChar).Value = istasyon
            Dim dtmaliyet As New DataTable
            Dim damaliyet As New SqlClient.SqlDataAdapter(komut)
            damaliyet.Fill(dtmaliyet)
            komut.Parameters.Clear()

            If dtmaliyet.Rows.Count > 0 Then
                Dim saatlikiscilik As Decimal = dtmaliyet(0)("MAKISCILIKMALIYET")
                Dim saatlikgenelgider As Decimal = dtmaliyet(0)("MAKGENELURTMALIYET")
                Dim surem As Decimal = DecimalDeger(ListeDegeri(arrsure, index))
                Dim surestm As Decimal = DecimalDeger(ListeDegeri(subarrsure, index))
                ' Run 0.25 h × 8 units + setup 0.5 h = 2.5 h; at rates 40 and 10 this gives 100
                ' labour, 25 overhead, 125 total, and BirimMaliyet 125 / 8 = 15.625.
                Dim toplamsure As Decimal = (surem * If(miktar = 0, 1, miktar)) + surestm

                sonuc.IscilikMaliyet = toplamsure * saatlikiscilik
                sonuc.GenelUretimMaliyet = toplamsure * saatlikgenelgider
                sonuc.ToplamSure = toplamsure
                sonuc.BirimMaliyet = (sonuc.IscilikMaliyet + sonuc.GenelUretimMaliyet) / If(miktar = 0, 1, miktar)
                sonuc.ToplamMaliyet = sonuc.IscilikMaliyet + sonuc.GenelUretimMaliyet
                GuncelDovizBilgisiYukle(sonuc, komut)
                DovizMaliyetleriniHesapla(sonuc)
            End If
            Return sonuc
        Catch ex As Exception
            Msg.Hata(ex)
            ' Returns whatever fields were filled before the failure instead of a fresh object.
            Return sonuc
        End Try
    End Function

    ''' <summary>
    ''' Gives "" for a Nothing array or an out-of-range index, so shorter time or station lists read
    ''' as empty rather than throwing.
    ''' </summary>
    Public Function ListeDegeri(ByVal liste() As String, ByVal index As Integer) As String
        If liste Is Nothing OrElse index < 0 OrElse index > liste.Length - 1 Then Return ""
        Return liste(index).Trim
    End Function

    ''' <summary>
    ''' Blank input counts as 0. Other text is converted with CDec in the current culture, and
    ''' non-numeric text throws, which the callers' Try blocks catch.
    ''' </summary>
    Public Function DecimalDeger(ByVal deger As String) As Decimal
        If String.IsNullOrWhiteSpace(deger) Then Return 0D
        Return CDec(deger)
    End Function

    ''' <summary>
    ''' Expects dtFiyat to have at least one row; callers check Rows.Count first. The first row's
    ''' STKHARTAR, cut to its date part, sets both the rate date and SonHareketTarihi. Without that
    ''' column or value, varsayilanTarih is used and SonHareketTarihi is left unchanged.
    ''' </summary>
    Public Sub DovizBilgisiYukle(ByVal maliyet As MaliyetToplam, ByVal komut As SqlClient.SqlCommand, ByVal dtFiyat As DataTable, ByVal varsayilanTarih As DateTime)
        Dim satirTarihi As DateTime = varsayilanTarih
        If dtFiyat.Columns.Contains("STKHARTAR") AndAlso Not IsDBNull(dtFiyat.Rows(0)("STKHARTAR")) Then
            satirTarihi = CDate(dtFiyat.Rows(0)("STKHARTAR")).Date
            maliyet.SonHareketTarihi = satirTarihi
        End If
        DovizKurlariniYukle(maliyet, komut, satirTarihi)
    End Sub

    ''' <summary>
    ''' Used for machine-time costs, which have no source row date, so rates are taken for the
    ''' current day.
    ''' </summary>
    Public Sub GuncelDovizBilgisiYukle(ByVal maliyet As MaliyetToplam, ByVal komut As SqlClient.SqlCommand)
        DovizKurlariniYukle(maliyet, komut, Date.Today)
    End Sub

End Class
End Namespace
