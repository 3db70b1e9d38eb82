' Closes production work orders and posts the stock movements that follow from them. For each
' order the header is inserted or updated first, so its id exists before each closed operation is
' written under it. Each operation then gets machine activity rows and, unless stock consumption
' is switched off, component or lot consumption lines plus a finished-product entry line. At the
' end of each order these lines become two stock vouchers posted through ManageStok. Every
' statement reuses the one shared Command and its transaction, so parameters are cleared between
' statements. One result per order is returned, listing the depot and operation of each movement.
Imports System.Data.SqlClient

Imports ElleVel.Obredex.Data.Eta
Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.PrileZo.Models

Namespace Data.PrileZo.Manage

    Partial Public Class ManageUretim
        Inherits ModelUretimGrup

#Region "Private"
#End Region

#Region "İş Emri Kapama"
        ''' <summary>
        ''' Walks the orders in input order and returns one IResultUretim per order, in the same
        ''' order. Any failure throws out of the loop. Rows already written for earlier orders stay
        ''' in the caller's transaction, and the caller decides whether to commit or roll back.
        ''' </summary>
        Public Function IsEmriKapama(IsEmri As List(Of ModelUretimGrup.TURTISFIS)) As List(Of IResultUretim)
            ' Header, operation, machine activity and stock voucher writes all go through Command.
            ' Without an open transaction on it the method refuses to write anything.
            If Command Is Nothing OrElse Command.Transaction Is Nothing Then
                Throw New InvalidOperationException("İş emri ve stok hareketleri aynı veritabanı işlemi içinde kaydedilmelidir.")
            End If

            ' Binds a null value as an empty string. Every value, numeric ids included, goes
            ' through this String parameter, so it reaches SQL as text.
            Dim Parametre As Action(Of String, String) = Sub(Ad, Deger) Command.Parameters.AddWithValue(Ad, If(Deger, ""))

            ' Gains one entry for each order that completes without an exception.
            Dim ResultUretim As New List(Of IResultUretim)

            ' These four values are declared outside both loops, so they carry over from one
            ' movement and one order to the next. ExDepoKodu is assigned only when stock
            ' consumption is on. With consumption off it keeps the value from an earlier order, or
            ' stays empty.
            Dim DepoKodu As String = ""
            Dim ExDepoKodu As String = ""
            Dim Operasyon As String = ""
            Dim SonrakiOperasyon As String = ""

            Try
                ' The stock lists, the voucher type managers and depolist are rebuilt for each
                ' order, so nothing posts across orders.
                For Each Satir As ModelUretimGrup.TURTISFIS In IsEmri
                    'sonuç dönecek değile: each work order's result holds its own movements
                    Dim depolist As New List(Of IResultUretimHar)

                    ' An order without movements stops the whole call before its header is
                    ' written. Rows for earlier orders in the list are already in the transaction
                    ' by then.
                    If Satir.ISHAREKET Is Nothing OrElse Satir.ISHAREKET.Count = 0 Then
                        Throw New InvalidOperationException("Kapatılacak iş emri hareketi bulunamadı.")
                    End If

                    ' The production voucher type is chosen by the order's URTISTIPNO. Its
                    ' parameters name the stock exit and stock entry voucher types loaded just
                    ' below.
                    Dim FisTipManager As New ManageFisTip(Command, Satir.URTISTIPNO, Enums.Moduller.Uretim, Islemler.MasterName, Islemler.SirketName)
                    Dim ParamGnl = FisTipManager.ParamFisTip.UretimGenel
                    Dim ParamFis = FisTipManager.ParamFisTip.Uretim
                    ' Both stock voucher types are read through the same Command, so the lookups
                    ' run inside the caller's transaction.
                    Dim ParamStkGirisManage = New ManageFisTip(Command, ParamFis.URTFTSTKGIRFTNO, Enums.Moduller.Stok, Islemler.MasterName, Islemler.SirketName)
                    Dim ParamStkGirisFis = ParamStkGirisManage.ParamFisTip.StokGenel
                    Dim ParamStkGirisFisDetay = ParamStkGirisManage.ParamFisTip.Stok

                    Dim ParamStkCikisManage = New ManageFisTip(Command, ParamFis.URTFTSTKCIKFTNO, Enums.Moduller.Stok, Islemler.MasterName, Islemler.SirketName)
                    Dim ParamStkCikisFis = ParamStkCikisManage.ParamFisTip.StokGenel
                    Dim ParamStkCikisFisDetay = ParamStkCikisManage.ParamFisTip.Stok

                    ' Passes only when the exit type has STKGENFTTIP 2, the entry type has 1, and
                    ' both have STKGENFTOZELFIS and STKGENFTDEPO equal to 0. Swapping the two
                    ' types, or giving either a fixed depot, throws before any row of this order
                    ' is written.
                    If Not (ParamStkCikisFis.STKGENFTTIP = 2 AndAlso ParamStkGirisFis.STKGENFTTIP = 1) OrElse
                        ParamStkCikisFis.STKGENFTOZELFIS <> 0 OrElse ParamStkGirisFis.STKGENFTOZELFIS <> 0 OrElse
                        ParamStkCikisFis.STKGENFTDEPO <> 0 OrElse ParamStkGirisFis.STKGENFTDEPO <> 0 Then
                        Throw New InvalidOperationException("Üretim kapatma için bakiyeyi etkileyen ayrı stok çıkış ve giriş fiş tipleri seçilmelidir.")
                    End If

                    ' StkHarList collects consumption lines posted under the exit voucher type.
                    ' StkHarCikisList collects finished-product lines posted under the entry
                    ' voucher type.
                    Dim StkManage As New ManageStok(Command, Islemler.MasterName, Islemler.KulKod)
                    Dim StkFisList As New List(Of ModelStokGrup.STKFIS)
                    Dim StkHarList As New List(Of ModelStokGrup.STKHAR)
                    Dim StkFisCikisList As New List(Of ModelStokGrup.STKFIS)
                    Dim StkHarCikisList As New List(Of ModelStokGrup.STKHAR)

                    ' A document number is drawn only when the order has none and the production
                    ' type has numbering configured. An order that arrives with a number keeps it.
                    If Satir.URTISNO = "" AndAlso ParamFis.URTFTEVRAKNO <> 0 Then
                        Satir.URTISNO = Eta.Genel.GetEtaEvrakNo(Enums.Moduller.Uretim, ParamFis.URTFTEVRAKNO, Command, Islemler.SirketName)
                    End If
                    ' URTISID 0 marks a new header. The insert ends with SELECT SCOPE_IDENTITY(),
                    ' which returns the new id so the movements inserted later can point at it
                    ' through URTISHARFISID.
                    If Satir.URTISID = 0 Then
                        Command.Parameters.Clear()
                        Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TURTISFIS(URTISTAR,URTISNO,URTISNO2,URTISACIKLAMA,URTISOZKOD1,URTISOZKOD2,URTISOZKOD3,URTISILKKULKOD,
URTISSONKULKOD,URTISILKTAR,URTISSONTAR,URTISTIPNO) 
VALUES(@URTISTAR,@URTISNO,@URTISNO2,@URTISACIKLAMA,@URTISOZKOD1,@URTISOZKOD2,@URTISOZKOD3,
@URTISILKKULKOD,@URTISSONKULKOD,@URTISILKTAR,@URTISSONTAR,@URTISTIPNO)
                    SELECT SCOPE_IDENTITY()"
                        Parametre("@URTISTAR", Con.DateToSting(Satir.URTISTAR))
                        Parametre("@URTISNO", Satir.URTISNO)
                        Parametre("@URTISNO2", Satir.URTISNO2)
                        Parametre("@URTISACIKLAMA", Satir.URTISACIKLAMA)
                        Parametre("@URTISOZKOD1", Satir.URTISOZKOD1)
                        Parametre("@URTISOZKOD2", Satir.URTISOZKOD2)
                        Parametre("@URTISOZKOD3", Satir.URTISOZKOD3)
                        Parametre("@URTISILKKULKOD", Satir.URTISILKKULKOD)
                        Parametre("@URTISSONKULKOD", Satir.URTISSONKULKOD)
                        Parametre("@URTISILKTAR", Con.DateToSting(Satir.URTISILKTAR))
                        Parametre("@URTISSONTAR", Con.DateToSting(Satir.URTISSONTAR))
                        Parametre("@URTISTIPNO", Satir.URTISTIPNO)
                        ' The identity value comes back as an object and is converted implicitly
                        ' into URTISID, which the rest of the loop uses as the header id.
                        Satir.URTISID = Command.ExecuteScalar()
                        Command.Parameters.Clear()
                    Else
                        ' The update leaves URTISNO2, the first user, the first date and
                        ' URTISTIPNO as they were stored, and changes only the document,
                        ' descriptive and last-change fields.
                        Command.Parameters.Clear()
                        Command.CommandText = "UPDATE " & Islemler.SirketName & "..TURTISFIS SET 
                        URTISTAR =@URTISTAR,URTISNO=@URTISNO,URTISACIKLAMA=@URTISACIKLAMA,
                        URTISOZKOD1 =@URTISOZKOD1,URTISOZKOD2=@URTISOZKOD2,URTISOZKOD3=@URTISOZKOD3,
                        URTISSONKULKOD =@URTISSONKULKOD,URTISSONTAR=@URTISSONTAR WHERE URTISID=@URTISID"
                        Parametre("@URTISTAR", Con.DateToSting(Satir.URTISTAR))
                        Parametre("@URTISNO", Satir.URTISNO)
                        Parametre("@URTISACIKLAMA", Satir.URTISACIKLAMA)
                        Parametre("@URTISOZKOD1", Satir.URTISOZKOD1)
                        Parametre("@URTISOZKOD2", Satir.URTISOZKOD2)
                        Parametre("@URTISOZKOD3", Satir.URTISOZKOD3)
                        Parametre("@URTISSONKULKOD", Satir.URTISSONKULKOD)
                        Parametre("@URTISSONTAR", Con.DateToSting(Satir.URTISSONTAR))
                        Parametre("@URTISID", Satir.URTISID)
                        Command.ExecuteNonQuery()
                        Command.Parameters.Clear()
                    End If

                    ' Movements are handled in list order. The order matters because the lot path
                    ' subtracts quantities already queued by earlier movements of the same order.
                    For i = 0 To Satir.ISHAREKET.Count - 1
                        'Kapatılmak İstenen İşlemin Detay Kontrolü
                        If String.IsNullOrWhiteSpace(Satir.ISHAREKET(i).URTISHARSTKKOD) OrElse String.IsNullOrWhiteSpace(Satir.ISHAREKET(i).URTISHARSTKBRM) OrElse Satir.ISHAREKET(i).URTISHARMIKTAR <= 0 Then
                            Throw New InvalidOperationException("İş emrinin stok kodu, birimi ve pozitif kapatma miktarı zorunludur.")
                        End If

                        If Satir.ISHAREKET(i).URTISHARSTKKOD <> "" Then
                            ' The work order number is trimmed for the duplicate lookup, the lot
                            ' lookup and the lot choice below. The inserted row and the recipe
                            ' consumption still receive the untrimmed value.
                            Dim IsEmriNo = (If(Satir.ISHAREKET(i).URTISHARISEMRNO, "")).Trim()
                            If String.IsNullOrWhiteSpace(IsEmriNo) Then
                                Throw New InvalidOperationException("Stok hareketi için iş emri numarası boş olamaz.")
                            End If

                            ' The open quantity is read before this movement is inserted, so it
                            ' does not yet include the amount being closed now.
                            Dim AcikIsEmriMik = AcikIsEmriMiktari(Satir.ISHAREKET(i).URTISHAROPRTAKIPNO)
                            If AcikIsEmriMik <= 0 Then
                                Throw New Exception(Satir.ISHAREKET(i).URTISHAROPRTAKIPNO & " Takip Numaralı Operasyon Zaten Kapatılmış ...")
                            End If

                            ' With 10 open, closing 10 passes and closing 12 throws with the open
                            ' amount 10 in the message.
                            If Satir.ISHAREKET(i).URTISHARMIKTAR > AcikIsEmriMik Then
                                Throw New Exception(Satir.ISHAREKET(i).URTISHAROPRTAKIPNO & " Takip Numaralı Operasyon İçin Kapatılabilecek Miktar : " & AcikIsEmriMik & " ...")
                            End If
                            'operasyon
                            Command.Parameters.Clear()
                            ' Stores the closed operation under the header through URTISHARFISID =
                            ' URTISID. The row becomes visible inside the transaction to the
                            ' lookups that follow.
                            Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TURTISHAR(URTISHARFISID,URTISHAROPRID,URTISHARURTEMRID,URTISHAROPRTAKIPNO,
                            URTISHARISEMRNO,URTISHARTAR,URTISHARDEPOKOD,URTISHARRECKOD,
                            URTISHARUSTRECKOD,URTISHARSTKKOD,URTISHARSTKCINS,URTISHARSTKBRM,URTISHARMIKTAR,
                            URTISHARISTASYON,URTISHAROPERATORKOD,URTISHAROPERASYON,URTISHARSONRAKIOPR,URTISHARACIKLAMA,
                            URTISHARBASTAR,URTISHARBITTAR,URTISHAREKSURE,URTISHARBASFLAG,URTISHARSURE,
                            URTISHARRECKEY,URTISHARPARENT)
                            VALUES(@URTISHARFISID,@URTISHAROPRID,@URTISHARURTEMRID,@URTISHAROPRTAKIPNO,
                            @URTISHARISEMRNO,@URTISHARTAR,@URTISHARDEPOKOD,@URTISHARRECKOD,
                            @URTISHARUSTRECKOD,@URTISHARSTKKOD,@URTISHARSTKCINS,@URTISHARSTKBRM,@URTISHARMIKTAR,
                            @URTISHARISTASYON,@URTISHAROPERATORKOD,@URTISHAROPERASYON,@URTISHARSONRAKIOPR,@URTISHARACIKLAMA,
                            @URTISHARBASTAR,@URTISHARBITTAR,@URTISHAREKSURE,@URTISHARBASFLAG,@URTISHARSURE,
                            @URTISHARRECKEY,@URTISHARPARENT)"
                            Parametre("@URTISHARFISID", Satir.URTISID)
                            Parametre("@URTISHAROPRID", Satir.ISHAREKET(i).URTISHAROPRID)
                            Parametre("@URTISHARURTEMRID", Satir.ISHAREKET(i).URTISHARURTEMRID)
                            Parametre("@URTISHAROPRTAKIPNO", Satir.ISHAREKET(i).URTISHAROPRTAKIPNO)
                            Parametre("@URTISHARISEMRNO", Satir.ISHAREKET(i).URTISHARISEMRNO)
                            Parametre("@URTISHARTAR", Con.DateToSting(Satir.ISHAREKET(i).URTISHARTAR))
                            Parametre("@URTISHARDEPOKOD", Satir.ISHAREKET(i).URTISHARDEPOKOD)
                            Parametre("@URTISHARRECKOD", Satir.ISHAREKET(i).URTISHARRECKOD)
                            Parametre("@URTISHARUSTRECKOD", Satir.ISHAREKET(i).URTISHARUSTRECKOD)
                            Parametre("@URTISHARSTKKOD", Satir.ISHAREKET(i).URTISHARSTKKOD)
                            Parametre("@URTISHARSTKCINS", Satir.ISHAREKET(i).URTISHARSTKCINS)
                            Parametre("@URTISHARSTKBRM", Satir.ISHAREKET(i).URTISHARSTKBRM)
                            Parametre("@URTISHARMIKTAR", Con.DecimalToSting(Satir.ISHAREKET(i).URTISHARMIKTAR))
                            Parametre("@URTISHARISTASYON", Satir.ISHAREKET(i).URTISHARISTASYON)
                            Parametre("@URTISHAROPERATORKOD", Satir.ISHAREKET(i).URTISHAROPERATORKOD)
                            Parametre("@URTISHAROPERASYON", Satir.ISHAREKET(i).URTISHAROPERASYON)
                            Parametre("@URTISHARSONRAKIOPR", Satir.ISHAREKET(i).URTISHARSONRAKIOPR)
                            Parametre("@URTISHARACIKLAMA", Satir.ISHAREKET(i).URTISHARACIKLAMA)
                            Parametre("@URTISHARBASTAR", Con.DateToSting(Satir.ISHAREKET(i).URTISHARBASTAR, True))
                            Parametre("@URTISHARBITTAR", Con.DateToSting(Satir.ISHAREKET(i).URTISHARBITTAR, True))
                            Parametre("@URTISHAREKSURE", Satir.ISHAREKET(i).URTISHAREKSURE)
                            Parametre("@URTISHARBASFLAG", Satir.ISHAREKET(i).URTISHARBASFLAG)
                            Parametre("@URTISHARSURE", Satir.ISHAREKET(i).URTISHARSURE)
                            Parametre("@URTISHARRECKEY", Satir.ISHAREKET(i).URTISHARRECKEY)
                            Parametre("@URTISHARPARENT", Satir.ISHAREKET(i).URTISHARPARENT)
                            Command.ExecuteNonQuery()
                            Command.Parameters.Clear()

                            'operasyon deposu
                            Command.CommandText = "SELECT TOP 1 ISNULL(URTROTADEPO,'') FROM " & Islemler.SirketName & "..TURTROTA WITH(NOLOCK) WHERE URTROTAKOD=@URTROTAKOD"
                            ' The depot of the route whose code equals the operation code becomes
                            ' the depot for consumption and lot balances. ISNULL covers only a
                            ' null column value.
                            Parametre("@URTROTAKOD", Satir.ISHAREKET(i).URTISHAROPERASYON)
                            ' When no route row matches, ExecuteScalar returns Nothing and
                            ' DepoKodu becomes Nothing rather than an empty string.
                            DepoKodu = Command.ExecuteScalar()
                            Command.Parameters.Clear()
                            ' Operation and next operation are kept only to be reported in this
                            ' movement's result entry.
                            Operasyon = Satir.ISHAREKET(i).URTISHAROPERASYON
                            SonrakiOperasyon = Satir.ISHAREKET(i).URTISHARSONRAKIOPR
                            Dim KapatmaMiktari = Satir.ISHAREKET(i).URTISHARMIKTAR
                            ' Returns the earliest movement id for this tracking number. After the
                            ' insert above, at least one row exists for it.
                            Command.CommandText = "SELECT TOP 1 URTISHARID FROM " & Islemler.SirketName & " ..TURTISHAR With(NOLOCK) WHERE URTISHAROPRTAKIPNO = @URTISHAROPRTAKIPNO ORDER BY URTISHARID ASC"
                            Parametre("@URTISHAROPRTAKIPNO", Satir.ISHAREKET(i).URTISHAROPRTAKIPNO)
                            Dim OpTakipNo As Integer = Command.ExecuteScalar()
                            Command.Parameters.Clear()

                            ' Returns the earliest non-cancelled movement for the same work order
                            ' number, production order and stock code. Quotes are doubled before
                            ' being placed into the SQL text.
                            Command.CommandText = "SELECT TOP 1 URTISHARID FROM " & Islemler.SirketName & "..TURTISHAR WHERE URTISHARISEMRNO = '" & IsEmriNo.Replace("'", "''") & "' AND URTISHARURTEMRID=" & Satir.ISHAREKET(i).URTISHARURTEMRID & " AND URTISHARSTKKOD='" & Satir.ISHAREKET(i).URTISHARSTKKOD.Replace("'", "''") & "' AND ISNULL(URTISHARIPTALFLAG,0)=0 ORDER BY URTISHARID ASC"
                            Dim IsEmriNo2 As Integer = Command.ExecuteScalar()

                            ' When stock consumption is switched off for the order, only operation
                            ' rows and machine activity are written, and no stock voucher is
                            ' built.
                            If Satir.STOKTUKETIMIKAPALI = False Then
                                'RECETE ALTINDAKİ STOKLARIN KAPATILMASI
                                Dim KapatilacakMiktar = Satir.ISHAREKET(i).URTISHARMIKTAR
                                ' Holds the lot-number and quantity pairs chosen on the lot path.
                                Dim stkList As New List(Of KeyValuePair(Of String, Decimal))

                                ' Counts consumption lines produced on the lead-operation path. It
                                ' stays 0 only when the lot path below should run.
                                Dim UrtStkCnt = 0

                                ' The ids match when this tracking number's first movement is also
                                ' the first movement of this work order, production order and
                                ' stock code. Only that lead operation consumes recipe components.
                                If OpTakipNo = IsEmriNo2 Then
                                    Command.Parameters.Clear()
                                    ' The CTE sums the parent stock line's quantity in the
                                    ' production order. Each child line under that parent is then
                                    ' reduced to a per-unit quantity, (sum of KARSILA + MIKTAR) /
                                    ' parent quantity. HAVING drops groups whose parent quantity
                                    ' is 0, and a missing parent line yields no rows.
                                    Command.CommandText = "WITH UstRecete AS (
                                SELECT 
                                    T1.URTEMRHARSTKKOD,
                                SUM(T1.URTEMRHARMIKTAR) as UST_RECETE_MIKTAR
                                FROM " & Islemler.SirketName & "..TURTEMRHAR T1 WITH(NOLOCK)
                                WHERE T1.URTEMRHARFISID = @URTEMRHARFISID 
                                AND T1.URTEMRHARSTKKOD = @URTEMRHARSTKKOD  -- Ana reçete stok kodu
                                GROUP BY T1.URTEMRHARSTKKOD
                            )
                            SELECT 
                                T1.URTEMRHARSTKKOD AS URTRECSTKKOD,
                                T1.URTEMRHARSTKCINS AS URTRECSTKCINS,
                                T1.URTEMRHARSTKBRM AS URTRECSTKBRM,
                                SUM(T1.URTEMRHARKARSILA+T1.URTEMRHARMIKTAR) / NULLIF(UR.UST_RECETE_MIKTAR, 0) AS URTRECMIKTAR
                            FROM " & Islemler.SirketName & "..TURTEMRHAR T1 WITH(NOLOCK)
                            CROSS JOIN UstRecete UR
                            WHERE T1.URTEMRHARFISID = @URTEMRHARFISID
                            AND T1.URTEMRHARUSTKOD = @URTEMRHARSTKKOD  -- Üst reçeteye bağlı olanları getir
                            AND T1.URTEMRHARSTKKOD<>@URTEMRHARSTKKOD
                            GROUP BY 
                                T1.URTEMRHARSTKKOD,
                                T1.URTEMRHARSTKCINS,
                                T1.URTEMRHARSTKBRM,
                                UR.UST_RECETE_MIKTAR
                            HAVING 
                                CASE 
                                    WHEN SUM(T1.URTEMRHARKARSILA) > 0 THEN 
                                        SUM(T1.URTEMRHARKARSILA) / NULLIF(UR.UST_RECETE_MIKTAR, 0)
                                    ELSE 
                                        SUM(T1.URTEMRHARMIKTAR) / NULLIF(UR.UST_RECETE_MIKTAR, 0)
                                END IS NOT NULL"
                                    ' The production order id fills the URTEMRHARFISID filter, and
                                    ' the closed stock code acts as both the parent code and the
                                    ' excluded own code.
                                    Parametre("@URTEMRHARFISID", Satir.ISHAREKET(i).URTISHARURTEMRID)
                                    Parametre("@URTEMRHARSTKKOD", Satir.ISHAREKET(i).URTISHARSTKKOD)

                                    ' The adapter runs the command that already carries the
                                    ' transaction, so the query sees rows written earlier in this
                                    ' call.
                                    Dim da As New SqlDataAdapter(Command)
                                    Dim dt As New DataTable
                                    da.Fill(dt)
                                    Command.Parameters.Clear()

                                    For iden As Integer = 0 To dt.Rows.Count - 1
                                        UrtStkCnt += 1
                                        Dim RecStkKod = dt(iden).Item("URTRECSTKKOD").ToString.Trim
                                        Dim RecStkBrm = dt(iden).Item("URTRECSTKBRM").ToString.Trim
                                        Dim RecStkCins = dt(iden).Item("URTRECSTKCINS").ToString.Trim
                                        ' A worked example: parent quantity 100, child quantity
                                        ' 250, KARSILA 0 gives a ratio of 2.5. Closing 4 units
                                        ' then consumes 2.5 × 4 = 10.
                                        Dim RecStkMik = CDec(dt(iden).Item("URTRECMIKTAR")) * Satir.ISHAREKET(i).URTISHARMIKTAR

                                        'Alt stoklar tüketiliyor
                                        If RecStkKod <> "" Then
                                            ' Component consumption goes from the route depot, and
                                            ' StkHarList is passed as the list posted under the
                                            ' exit voucher type.
                                            TuketimHareketleriniEkle(Command, Satir.ISHAREKET(i).URTISHARURTEMRID, Satir.ISHAREKET(i).URTISHARISEMRNO, Satir.ISHAREKET(i).URTISHAROPRTAKIPNO,
                                                                     RecStkKod, RecStkCins, RecStkBrm, DepoKodu,
                                                                     RecStkMik, StkHarList, Satir.PARTITUKETIMIKAPALI)
                                        End If
                                    Next
                                End If

                                ' The lead operation found no child components, so the product's
                                ' own stock code is consumed with the full closing quantity.
                                If UrtStkCnt = 0 AndAlso OpTakipNo = IsEmriNo2 Then
                                    'eğer adet üzerinden bir işlem varsa adeti göre tüket
                                    TuketimHareketleriniEkle(Command, Satir.ISHAREKET(i).URTISHARURTEMRID, IsEmriNo, Satir.ISHAREKET(i).URTISHAROPRTAKIPNO,
                                                             Satir.ISHAREKET(i).URTISHARSTKKOD, Satir.ISHAREKET(i).URTISHARSTKCINS, Satir.ISHAREKET(i).URTISHARSTKBRM, DepoKodu,
                                                             KapatilacakMiktar, StkHarList, Satir.PARTITUKETIMIKAPALI)
                                    ' Setting the counter to 1 keeps the lot path from also
                                    ' running for this lead operation.
                                    UrtStkCnt = 1
                                End If

                                ' Reached only for non-lead operations. On the lead path the
                                ' counter is always at least 1 by this point.
                                If UrtStkCnt = 0 Then 'eğer yeni stok ürünü seçildiyse
                                    ' Lot balances are looked up for the product in the route
                                    ' depot and restricted to this work order number.
                                    Dim PartiBakiyeleri = PartiTransferBakiyeleriniGetir(Command, Satir.ISHAREKET(i).URTISHARSTKKOD, DepoKodu, IsEmriNo, Satir.PARTITUKETIMIKAPALI)
                                    ' Quantities already queued in this call for the same stock,
                                    ' depot and lot are subtracted. For example, lot L1 with
                                    ' balance 8 and 5 already queued by an earlier movement leaves
                                    ' 3 for this one.
                                    For Each Hareket In StkHarList
                                        If Hareket.STKHARSTKKOD = Satir.ISHAREKET(i).URTISHARSTKKOD AndAlso Hareket.STKHARANADEPO = DepoKodu Then
                                            Dim HarPartiNo = (If(Hareket.STKHARPARTINO, "")).Trim()
                                            If PartiBakiyeleri.ContainsKey(HarPartiNo) Then
                                                PartiBakiyeleri(HarPartiNo) -= Hareket.STKHARMIKTAR
                                            End If
                                        End If
                                    Next

                                    ' The adjusted balances and the closing quantity are handed
                                    ' over to pick the lots and amounts to consume.
                                    stkList = IsEmriPartisiniSec(PartiBakiyeleri, IsEmriNo, KapatilacakMiktar, Satir.PARTITUKETIMIKAPALI)

                                    For Each stkItem In stkList
                                        ' Each chosen lot becomes a consumption line. STKHARSIRANO
                                        ' is computed before Add, so sequence numbers run 1, 2, 3
                                        ' within the list.
                                        StkHarList.Add(New ModelStokGrup.STKHAR With {
                                            .STKHARSTKKOD = Satir.ISHAREKET(i).URTISHARSTKKOD,
                                            .STKHARACIKLAMA = Satir.ISHAREKET(i).URTISHAROPRTAKIPNO & " Takip Numarali Operasyon Icin Olusturulmustur.",
                                            .STKHARACIKLAMA1 = Satir.ISHAREKET(i).URTISHARISEMRNO & " Takip Numarali Is Emri Icin Olusturulmustur.",
                                            .STKHARACIKLAMA2 = Satir.ISHAREKET(i).URTISHAROPRTAKIPNO,
                                            .STKHARACIKLAMA3 = "",
                                            .STKHARPARTINO = stkItem.Key,
                                            .STKHARANADEPO = DepoKodu,
                                            .STKHARMIKTAR = stkItem.Value,
                                            .STKHARSTKBRM = Satir.ISHAREKET(i).URTISHARSTKBRM,
                                            .STKHARSTKCINS = Satir.ISHAREKET(i).URTISHARSTKCINS,
                                            .STKHARSIRANO = StkHarList.Count + 1
                                        })
                                    Next
                                End If
                                ' This movement's own depot code is reported as SonrakiDepoKodu in
                                ' the result.
                                ExDepoKodu = Satir.ISHAREKET(i).URTISHARDEPOKOD
                                'MAMÜLÜN GİRİLMESİ
                                Dim Har = IsEmriGirisHareketiOlustur(Satir.ISHAREKET(i))
                                Har.STKHARSIRANO = StkHarCikisList.Count + 1
                                StkHarCikisList.Add(Har)
                            End If
                        End If

                        ' Machine activity for the operation is written in this order: a start row
                        ' at the movement's start time, then stops, then faults, then a finish row
                        ' at its end time. These rows are written whether stock consumption is on
                        ' or off.
                        Dim IslemZamani = Satir.ISHAREKET(i).URTISHARBASTAR
                        Command.Parameters.Clear()
                        ' The start row is written with status '1' and a fixed activity code. The
                        ' station acts as the machine code.
                        Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TMAKINEAKT(MAKAKTTAR,MAKAKTKOD,MAKAKTDURUM,
                        MAKAKTISLKOD,MAKAKTISLACIK,MAKAKTNEDEN,MAKAKTOPRID,
                        MAKAKTOPRKOD,MAKAKTPCNAME)
                        VALUES(@MAKAKTTAR,@MAKAKTKOD,'1',
                        '136200','Operasyon Başladı','',@MAKAKTOPRID,
                        @MAKAKTOPRKOD,@MAKAKTPCNAME)"
                        Parametre("@MAKAKTTAR", Con.DateToSting(IslemZamani, True))
                        Parametre("@MAKAKTKOD", Satir.ISHAREKET(i).URTISHARISTASYON)
                        Parametre("@MAKAKTOPRID", Satir.ISHAREKET(i).URTISHAROPRID)
                        Parametre("@MAKAKTOPRKOD", Satir.ISHAREKET(i).URTISHAROPERATORKOD)
                        ' Start and finish rows record the name of the computer running this code.
                        ' Stop and fault rows carry the name supplied with them.
                        Parametre("@MAKAKTPCNAME", My.Computer.Name.ToString.Trim)
                        Command.ExecuteNonQuery()
                        Command.Parameters.Clear()

                        ' Stop rows are copied field by field. Status and activity code come from
                        ' the input rather than being fixed.
                        If Satir.ISHAREKET(i).ISHARDURUSLAR IsNot Nothing Then
                            For m = 0 To Satir.ISHAREKET(i).ISHARDURUSLAR.Count - 1
                                Command.Parameters.Clear()
                                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TMAKINEAKT(MAKAKTTAR,MAKAKTKOD,MAKAKTDURUM,
                                MAKAKTISLKOD,MAKAKTISLACIK,MAKAKTNEDEN,MAKAKTOPRID,
                                MAKAKTOPRKOD,MAKAKTPCNAME)
                                VALUES(@MAKAKTTAR,@MAKAKTKOD,@MAKAKTDURUM,
                                @MAKAKTISLKOD,@MAKAKTISLACIK,@MAKAKTNEDEN,
                                @MAKAKTOPRID,@MAKAKTOPRKOD,@MAKAKTPCNAME)"
                                Parametre("@MAKAKTTAR", Con.DateToSting(Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTTAR, True))
                                Parametre("@MAKAKTKOD", Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTKOD)
                                Parametre("@MAKAKTDURUM", Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTDURUM)
                                Parametre("@MAKAKTISLKOD", Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTISLKOD)
                                Parametre("@MAKAKTISLACIK", Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTISLACIK)
                                Parametre("@MAKAKTNEDEN", Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTNEDEN)
                                Parametre("@MAKAKTOPRID", Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTOPRID)
                                Parametre("@MAKAKTOPRKOD", Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTOPRKOD)
                                Parametre("@MAKAKTPCNAME", Satir.ISHAREKET(i).ISHARDURUSLAR(m).MAKAKTPCNAME)
                                Command.ExecuteNonQuery()
                                Command.Parameters.Clear()
                            Next
                        End If

                        ' Fault rows use the same insert and field mapping as stop rows.
                        If Satir.ISHAREKET(i).ISHARARIZALAR IsNot Nothing Then
                            For m = 0 To Satir.ISHAREKET(i).ISHARARIZALAR.Count - 1
                                Command.Parameters.Clear()
                                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TMAKINEAKT(MAKAKTTAR,MAKAKTKOD,MAKAKTDURUM,
                                MAKAKTISLKOD,MAKAKTISLACIK,MAKAKTNEDEN,MAKAKTOPRID,
                                MAKAKTOPRKOD,MAKAKTPCNAME)
                                VALUES(@MAKAKTTAR,@MAKAKTKOD,@MAKAKTDURUM,
                                @MAKAKTISLKOD,@MAKAKTISLACIK,@MAKAKTNEDEN,
                                @MAKAKTOPRID,@MAKAKTOPRKOD,@MAKAKTPCNAME)"
                                Parametre("@MAKAKTTAR", Con.DateToSting(Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTTAR, True))
                                Parametre("@MAKAKTKOD", Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTKOD)
                                Parametre("@MAKAKTDURUM", Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTDURUM)
                                Parametre("@MAKAKTISLKOD", Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTISLKOD)
                                Parametre("@MAKAKTISLACIK", Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTISLACIK)
                                Parametre("@MAKAKTNEDEN", Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTNEDEN)
                                Parametre("@MAKAKTOPRID", Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTOPRID)
                                Parametre("@MAKAKTOPRKOD", Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTOPRKOD)
                                Parametre("@MAKAKTPCNAME", Satir.ISHAREKET(i).ISHARARIZALAR(m).MAKAKTPCNAME)
                                Command.ExecuteNonQuery()
                                Command.Parameters.Clear()
                            Next
                        End If

                        ' The finish row uses status '0' with the same activity code as the start
                        ' row, at the movement's end time.
                        Dim IslemZamani2 = Satir.ISHAREKET(i).URTISHARBITTAR
                        Command.Parameters.Clear()
                        Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TMAKINEAKT(MAKAKTTAR,MAKAKTKOD,MAKAKTDURUM,
                        MAKAKTISLKOD,MAKAKTISLACIK,MAKAKTNEDEN,MAKAKTOPRID,
                        MAKAKTOPRKOD,MAKAKTPCNAME)
                        VALUES(@MAKAKTTAR,@MAKAKTKOD,'0',
                        '136200','Operasyon Tamamlandı','',@MAKAKTOPRID,
                        @MAKAKTOPRKOD,@MAKAKTPCNAME)"
                        Parametre("@MAKAKTTAR", Con.DateToSting(IslemZamani2, True))
                        Parametre("@MAKAKTKOD", Satir.ISHAREKET(i).URTISHARISTASYON)
                        Parametre("@MAKAKTOPRID", Satir.ISHAREKET(i).URTISHAROPRID)
                        Parametre("@MAKAKTOPRKOD", Satir.ISHAREKET(i).URTISHAROPERATORKOD)
                        Parametre("@MAKAKTPCNAME", My.Computer.Name.ToString.Trim)
                        Command.ExecuteNonQuery()
                        Command.Parameters.Clear()

                        'Sonuç Depoları Kaydediyor
                        depolist.Add(New IResultUretimHar With {
                            .DepoKodu = DepoKodu,
                            .SonrakiDepoKodu = ExDepoKodu,
                            .Operasyon = Operasyon,
                            .SonrakiOperasyon = SonrakiOperasyon
                        })
                    Next

                    ' Vouchers are built once per order, after all of its movements, so each
                    ' voucher holds every line queued by those movements.
                    If Satir.STOKTUKETIMIKAPALI = False Then
                        ' Both a consumption line and a product line must exist before posting.
                        ' For example, an order whose lot choice returned nothing throws here.
                        If StkHarList.Count = 0 OrElse StkHarCikisList.Count = 0 Then
                            Throw New InvalidOperationException("Stok giriş ve çıkış hareketleri oluşmadan iş emri kapatılamaz.")
                        End If

                        'STKFISLIST VE STKHARLIST HAZIRLANILIYOR
                        StkFisList.Add(New ModelStokGrup.STKFIS With {
                            .STKFISTAR = Satir.URTISTAR,
                            .STKFISACIKLAMA1 = Satir.URTISNO & " Nolu İş Emri Fişi İçin Oluşturulmuştur.",
                            .STKFISACIKLAMA2 = "",
                            .STKFISACIKLAMA3 = "",
                            .STKFISKAYNAK = 7, 'TURETIM
                            .STKFISTIPI = ParamStkCikisFis.STKGENFTNO,
                            .STKFISISYKOD = Islemler.Ozellikler.IsyeriKodu,
                            .STKFISSEVNO = Islemler.KulSevNo,
                            .STKHARLIST = StkHarList,
                            .STKFISDEPO = ParamStkCikisFis.STKGENFTDEPO,
                            .STKFISEVRAKNO2 = Satir.URTISNO,
                            .STKFISEVRAKNO3 = Satir.URTISNO2,
                            .STKFISMASMER = Islemler.Ozellikler.MasrafMerkezi,
                            .STKFISGCFLAG = ParamStkCikisFis.STKGENFTTIP,
                            .STKFISKAYONC = ParamStkCikisFis.STKGENFTKAYONC,
                            .STKFISIADE = ParamStkCikisFis.STKGENFTIADE,
                            .STKFISOZELFIS = ParamStkCikisFis.STKGENFTOZELFIS,
                            .STKFISOTVFLAG = ParamStkCikisFisDetay.STKFTOTVFLAG,
                            .STKFISREFNO2 = Satir.URTISID
                        })

                        ' This voucher uses the entry type and carries the finished-product lines.
                        ' Both vouchers reference the header through STKFISREFNO2.
                        StkFisCikisList.Add(New ModelStokGrup.STKFIS With {
                            .STKFISTAR = Satir.URTISTAR,
                            .STKFISACIKLAMA1 = Satir.URTISNO & " Nolu İş Emri Fişi İçin Oluşturulmuştur.",
                            .STKFISACIKLAMA2 = "",
                            .STKFISACIKLAMA3 = "",
                            .STKFISKAYNAK = 7, 'TURETIM
                            .STKFISTIPI = ParamStkGirisFis.STKGENFTNO,
                            .STKFISISYKOD = Islemler.Ozellikler.IsyeriKodu,
                            .STKFISSEVNO = Islemler.KulSevNo,
                            .STKHARLIST = StkHarCikisList,
                            .STKFISDEPO = ParamStkGirisFis.STKGENFTDEPO,
                            .STKFISEVRAKNO2 = Satir.URTISNO,
                            .STKFISEVRAKNO3 = Satir.URTISNO2,
                            .STKFISMASMER = Islemler.Ozellikler.MasrafMerkezi,
                            .STKFISGCFLAG = ParamStkGirisFis.STKGENFTTIP,
                            .STKFISKAYONC = ParamStkGirisFis.STKGENFTKAYONC,
                            .STKFISIADE = ParamStkGirisFis.STKGENFTIADE,
                            .STKFISOZELFIS = ParamStkGirisFis.STKGENFTOZELFIS,
                            .STKFISOTVFLAG = ParamStkGirisFisDetay.STKFTOTVFLAG,
                            .STKFISREFNO2 = Satir.URTISID
                        })

                        ' Each list is posted separately through ManageStok, which was built on
                        ' the same Command.
                        Dim StkResultList As New List(Of ManageStok.IResultStk)
                        'Stok Fişi Alanlar Dolduruluyor
                        StkResultList = StkManage.InsertStokFis(Islemler.SirketName, StkFisList)
                        Dim StkResultCikisList As New List(Of ManageStok.IResultStk)
                        'Stok Fişi Alanlar Dolduruluyor
                        StkResultCikisList = StkManage.InsertStokFis(Islemler.SirketName, StkFisCikisList)

                        ' Each posting result is checked against its own lines, with the type code
                        ' matching the voucher's STKFISGCFLAG: 2 for consumption and 1 for product
                        ' entry.
                        StokFisSonucunuDogrula(Command, StkResultList, StkHarList, 2)
                        StokFisSonucunuDogrula(Command, StkResultCikisList, StkHarCikisList, 1)
                    End If

                    ' The result carries the final document number and header id, including a
                    ' number drawn or an id generated earlier in this call.
                    ResultUretim.Add(New IResultUretim With {
                        .IsEmriEvrNo = Satir.URTISNO,
                        .IsEmriId = Satir.URTISID,
                        .Hareketler = depolist
                    })
                Next


                ' Reached only when every order was processed without an exception.
                Return ResultUretim
            Catch ex As Exception
                ' Rethrowing without an argument keeps the original exception and its stack trace
                ' for the caller.
                Throw
            End Try

        End Function

#End Region

    End Class

End Namespace
