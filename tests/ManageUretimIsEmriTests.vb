Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Params

''' <summary>
''' Work order closing, depot transfer and undoing a closing, each on a transaction the test owns.
''' Work order TF01 (production order 100): cutting EA1 (route depot D1) then turning EA2 (D2),
''' 10 pieces of M1 each; the recipe needs 20 + 5 kg H1 for 10 pieces, 2.5 a piece.
''' </summary>
Public Class ManageUretimIsEmriTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani
    ''' <summary>
    ''' Assigned in the constructor only after all fixture rows exist.
    ''' </summary>
    Private ReadOnly m As ManageUretim

    ''' <summary>
    ''' Fixture shared by all tests: one work-order header with its two operation lines, the recipe,
    ''' the stock and production voucher types and a document counter.
    ''' </summary>
    Public Sub New()
        ' A process-wide setting, left as set after the test.
        Islemler.Ozellikler.IsyeriKodu = "IS1"
        ' Types 50 and 52 are exits (flag 2) and 51 is an entry (flag 1); only 52 carries depot
        ' flag 1, and production type 3, which uses it, is refused for both closings and transfers
        ' in the tests below.
        StokTip(50, 2) : StokTip(51, 1) : StokTip(52, 2, depo:=1)
        ' Production types: 1 opens work orders, 2 closes them (exit 50, entry 51, numbers from row 4), 3 has a transfer exit type.
        db.Yaz("INSERT INTO TURTFISTIP(URTFTNO, URTFTEVRAKNO, URTFTSTKCIKFTNO, URTFTSTKGIRFTNO) VALUES (1, 0, 0, 0), (2, 4, 50, 51), (3, 0, 52, 51)")
        Veritabani.Calistir(db.Master, "INSERT INTO TURTGENFISTIP(URTGENFTNO, URTGENFTTIP) VALUES (1, 1), (2, 2), (3, 2)")
        ' Counter for module 7 with prefix IE, next number 7 and width 5: the first closing's
        ' document is IE00007 and the counter moves on to 8.
        db.Yaz("INSERT INTO EVRAKNO(EVRONTAKI, EVRNO, EVRHANEBOY, EVRSIRANO, EVRNOMODUL) VALUES ('IE', 7, 5, 4, 7)")
        db.Yaz("INSERT INTO STKKART(STKKOD, STKCINSI, STKBIRIM) VALUES ('M1', 'Mil', 'AD'), ('H1', 'Çubuk', 'KG')")
        db.Yaz("INSERT INTO TURTROTA(URTROTAKOD, URTROTADEPO) VALUES ('KESIM', 'D1'), ('TORNA', 'D2')")
        ' Header 1, of type 1, owns both operation lines; closings write headers from 2 on.
        db.Yaz("INSERT INTO TURTISFIS(URTISTAR, URTISNO, URTISTIPNO) VALUES ('20240301', 'IE-A', 1)")
        ' EA1 is cutting followed by turning, and EA2 is turning with no next step; each line is
        ' 10 pieces of M1.
        For Each o In {({"EA1", "KESIM", "TORNA"}), ({"EA2", "TORNA", ""})}
            db.Yaz("INSERT INTO TURTISHAR(URTISHARFISID, URTISHARURTEMRID, URTISHAROPRTAKIPNO, URTISHARISEMRNO, URTISHARSTKKOD, URTISHARMIKTAR, URTISHAROPERASYON, URTISHARSONRAKIOPR) " &
                   "VALUES (1, 100, @0, 'TF01', 'M1', 10, @1, @2)", o(0), o(1), o(2))
        Next
        ' For 10 pieces the recipe holds 20 ordered plus 5 met of H1: 25 / 10 = 2.5 kg per piece.
        db.Yaz("INSERT INTO TURTEMRHAR(URTEMRHARFISID, URTEMRHARUSTKOD, URTEMRHARSTKKOD, URTEMRHARSTKCINS, URTEMRHARSTKBRM, URTEMRHARMIKTAR, URTEMRHARKARSILA) " &
               "VALUES (100, '', 'M1', 'Mil', 'AD', 10, 0), (100, 'M1', 'H1', 'Çubuk', 'KG', 20, 5)")
        m = New ManageUretim(db.Command, db.Master, "TEST", db.Sirket)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the type to STKFISTIP and, on the master, to STKGENFISTIP with direction gc and the
    ''' depot flag; the numbers are interpolated straight into the master SQL.
    ''' </summary>
    Private Sub StokTip(no As Integer, gc As Integer, Optional depo As Integer = 0)
        db.Yaz("INSERT INTO STKFISTIP(STKFTMODUL, STKFTNO, STKFTKOD, STKFTONAY, STKFTEVRAKNO) VALUES (1, @0, @1, 1, 0)", no, "T" & no)
        Veritabani.Calistir(db.Master, $"INSERT INTO STKGENFISTIP(STKGENFTNO, STKGENFTKOD, STKGENFTKAYONC, STKGENFTDEPO, STKGENFTTIP) VALUES ({no}, 'G{no}', 2, {depo}, {gc})")
    End Sub

    ''' <summary>
    ''' Opening stock is an entry with reference 90 and source 1, so StokHareketleri (source 7) and
    ''' the transfer test's reference range below 90 never pick it up.
    ''' </summary>
    Private Sub Stok(stk As String, depo As String, parti As String, miktar As Decimal)
        db.Yaz("INSERT INTO STKHAR(STKHARTAR, STKHARREFNO, STKHARKAYNAK, STKHARSTKKOD, STKHARANADEPO, STKHARPARTINO, STKHARGCFLAG, STKHARMIKTAR) VALUES ('20240301', 90, 1, @0, @1, @2, 1, @3)", stk, depo, parti, miktar)
    End Sub

    ''' <summary>
    ''' One closing form of production type 2 with a single line for order 100, operator id 7 by
    ''' default and a fixed 10:00-12:00 run at station TZG1.
    ''' </summary>
    Private Shared Function Kapama(takip As String, opr As String, depo As String, miktar As Decimal, Optional partiKapali As Boolean = False, Optional oprId As Integer = 7) As ModelUretimGrup.TURTISFIS
        Dim h As New ModelUretimGrup.TURTISHAR With {.URTISHAROPRID = oprId, .URTISHARURTEMRID = 100, .URTISHAROPRTAKIPNO = takip, .URTISHARISEMRNO = "TF01", .URTISHARTAR = #3/15/2024#,
            .URTISHARDEPOKOD = depo, .URTISHARSTKKOD = "M1", .URTISHARSTKCINS = "Mil", .URTISHARSTKBRM = "AD", .URTISHARMIKTAR = miktar, .URTISHARISTASYON = "TZG1",
            .URTISHAROPERATORKOD = "OP1", .URTISHAROPERASYON = opr, .URTISHARBASTAR = #3/15/2024 10:00#, .URTISHARBITTAR = #3/15/2024 12:00#, .URTISHARSURE = "02:00"}
        Return New ModelUretimGrup.TURTISFIS With {.URTISTIPNO = 2, .URTISTAR = #3/15/2024#, .URTISACIKLAMA = "Kapama", .PARTITUKETIMIKAPALI = partiKapali,
            .ISHAREKET = New List(Of ModelUretimGrup.TURTISHAR) From {h}}
    End Function

    ''' <summary>Runs a job as a caller does: begin on the connection, set Command.Transaction, commit, or roll back on an error.</summary>
    Private Function Islem(Of T)(f As Func(Of T)) As T
        db.Command.Transaction = db.Command.Connection.BeginTransaction()
        Try
            Dim r = f()
            db.Command.Transaction.Commit()
            Return r
        Catch
            db.Command.Transaction.Rollback()
            ' Rethrows the original exception after the rollback, so Hata reads the message the
            ' method raised.
            Throw
        End Try
    End Function

    Private Function Kapat(ParamArray f As ModelUretimGrup.TURTISFIS()) As List(Of ManageUretim.IResultUretim)
        ' Closings that are meant to commit go through here, inside Islem.
        Return Islem(Function() m.IsEmriKapama(f.ToList()))
    End Function

    Private Shared Function Hata(f As Action) As String
        ' ThrowsAny also accepts subclasses, so both InvalidOperationException and plain Exception
        ' pass.
        Return Assert.ThrowsAny(Of Exception)(f).Message
    End Function

    Private Function Liste(sql As String, ParamArray d As Object()) As String()
        ' Decimals print with the invariant culture and "0.####" (4.0000 becomes "4"), dates as
        ' "yyyyMMdd HH:mm" and anything else with ToString; columns are joined with "/".
        Return db.Oku(sql, d).AsEnumerable().Select(Function(r) String.Join("/", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", Globalization.CultureInfo.InvariantCulture), If(TypeOf v Is Date, CDate(v).ToString("yyyyMMdd HH:mm"), v.ToString()))))).ToArray()
    End Function

    Private Function StokHareketleri() As String()
        ' Only source-7 rows, which the closings write, in reference and line order.
        Return Liste("SELECT STKHARREFNO, STKHARGCFLAG, STKHARREFNO2, STKHARSTKKOD, STKHARANADEPO, STKHARPARTINO, STKHARMIKTAR FROM STKHAR WHERE STKHARKAYNAK=7 ORDER BY STKHARREFNO, STKHARSIRANO")
    End Function

    <Fact>
    Public Sub IsEmriKapama_TalepPartilerindenTuketirMamuluAlirMakineyiYazar()
        ' H1 lots issued to production order 100 through request DT1 (L1 6, L2 5 + 3 by barcode); L3 went to another order.
        db.Yaz("INSERT INTO TDEPTALHAR(TALHARTAKIPNO, TALHARSTKKOD, TALHARKAYNAK, TALHARKAYNAKREF) VALUES ('DT1', 'H1', 7, 100), ('DT9', 'H1', 7, 999)")
        ' Lot L1 is named by its serial field and L2 by its barcode field, with 5 + 3 = 8 kg in
        ' two issues; L3 belongs to DT9, which points at order 999.
        db.Yaz("INSERT INTO TDEPTALCIKIS(TALCIKISTAKIPNO, TALCIKISSTKKOD, TALCIKISSERINO, TALCIKISBARKOD, TALCIKISMIKTAR) VALUES ('DT1', 'H1', 'L1', '', 6), ('DT1', 'H1', '', 'L2', 5), ('DT1', 'H1', '', 'L2', 3), ('DT9', 'H1', 'L3', '', 20)")
        ' D1 holds more of L3 than of anything else, yet none of it may be consumed.
        Stok("H1", "D1", "L3", 20) : Stok("H1", "D1", "L1", 6) : Stok("H1", "D1", "L2", 8)
        Dim f = Kapama("EA1", "KESIM", "D2", 4)
        f.ISHAREKET(0).URTISHARSONRAKIOPR = "TORNA"
        f.ISHAREKET(0).ISHARDURUSLAR = New List(Of ModelUretimGrup.TMAKINEAKT) From {New ModelUretimGrup.TMAKINEAKT With {.MAKAKTTAR = #3/15/2024 10:30#, .MAKAKTKOD = "TZG1", .MAKAKTDURUM = 2, .MAKAKTISLKOD = "136201", .MAKAKTISLACIK = "Duruş", .MAKAKTNEDEN = "Ayar", .MAKAKTOPRID = 7, .MAKAKTOPRKOD = "OP1", .MAKAKTPCNAME = "PC9"}}
        f.ISHAREKET(0).ISHARARIZALAR = New List(Of ModelUretimGrup.TMAKINEAKT) From {New ModelUretimGrup.TMAKINEAKT With {.MAKAKTTAR = #3/15/2024 11:00#, .MAKAKTKOD = "TZG1", .MAKAKTDURUM = 3, .MAKAKTISLKOD = "136202", .MAKAKTISLACIK = "Arıza", .MAKAKTNEDEN = "Motor", .MAKAKTOPRID = 7, .MAKAKTOPRKOD = "OP1", .MAKAKTPCNAME = "PC9"}}

        Dim r = Kapat(f).Single()
        Assert.Equal({"IE00007", "2"}, {r.IsEmriEvrNo, r.IsEmriId.ToString()})
        ' The movement's depot is KESIM's route depot D1 and its next depot is TORNA's D2.
        Assert.Equal("D1/D2/KESIM/TORNA", String.Join("/", r.Hareketler.Select(Function(h) h.DepoKodu & "/" & h.SonrakiDepoKodu & "/" & h.Operasyon & "/" & h.SonrakiOperasyon)))
        Assert.Equal({"2/IE00007/Kapama/2/20240315 00:00"}, Liste("SELECT URTISID, URTISNO, URTISACIKLAMA, URTISTIPNO, URTISTAR FROM TURTISFIS WHERE URTISID>1"))
        Assert.Equal(8, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO WHERE EVRNOMODUL=7")))
        Assert.Equal({"2/7/100/EA1/TF01/D2/M1/4/TZG1/KESIM/TORNA/20240315 10:00/20240315 12:00/02:00/0"},
                     Liste("SELECT URTISHARFISID, URTISHAROPRID, URTISHARURTEMRID, URTISHAROPRTAKIPNO, URTISHARISEMRNO, URTISHARDEPOKOD, URTISHARSTKKOD, URTISHARMIKTAR, URTISHARISTASYON, " &
                           "URTISHAROPERASYON, URTISHARSONRAKIOPR, URTISHARBASTAR, URTISHARBITTAR, URTISHARSURE, URTISHARIPTALFLAG FROM TURTISHAR WHERE URTISHARFISID=2"))
        ' Start, downtime, fault and stop on the station, each with its time, state and code.
        Dim pc = Environment.MachineName
        ' The start and stop rows come from the line's start and end times, with states 1 and 0,
        ' code 136200 and this machine's name; the downtime and fault rows keep their own states
        ' and PC9.
        Assert.Equal({$"20240315 10:00/TZG1/1/136200/Operasyon Başladı//7/OP1/{pc}", "20240315 10:30/TZG1/2/136201/Duruş/Ayar/7/OP1/PC9",
                      "20240315 11:00/TZG1/3/136202/Arıza/Motor/7/OP1/PC9", $"20240315 12:00/TZG1/0/136200/Operasyon Tamamlandı//7/OP1/{pc}"},
                     Liste("SELECT MAKAKTTAR, MAKAKTKOD, MAKAKTDURUM, MAKAKTISLKOD, MAKAKTISLACIK, MAKAKTNEDEN, MAKAKTOPRID, MAKAKTOPRKOD, MAKAKTPCNAME FROM TMAKINEAKT ORDER BY MAKKATID"))
        ' Consumption 4 x 2.5 = 10 from the issued lots in lot order (L1 6, L2 4), never L3; the product goes into D2 under the work order's lot.
        Assert.Equal({"1/50/2/7/2/IE00007", "2/51/1/7/2/IE00007"}, Liste("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISKAYNAK, STKFISREFNO2, STKFISEVRAKNO2 FROM STKFIS ORDER BY 1"))
        ' 4 x 2.5 = 10 kg: all 6 of L1, then 4 of L2's 8.
        Assert.Equal({"1/2/2/H1/D1/L1/6", "1/2/2/H1/D1/L2/4", "2/1/2/M1/D2/TF01/4"}, StokHareketleri())
        ' 10 pieces on EA1 less the 4 closed.
        Assert.Equal(6D, m.AcikIsEmriMiktari("EA1"))
    End Sub

    ''' <summary>
    ''' Each failure leaves the fixture's counts and the counter at 7, whether it throws before the
    ''' transaction or inside it.
    ''' </summary>
    <Fact>
    Public Sub IsEmriKapama_HatalarIslemiBosBirakir()
        Stok("H1", "D1", "L1", 8)
        ' Without a transaction on Command, the call is refused up front with
        ' InvalidOperationException.
        Assert.Equal("İş emri ve stok hareketleri aynı veritabanı işlemi içinde kaydedilmelidir.",
                     Assert.Throws(Of InvalidOperationException)(Sub() m.IsEmriKapama(New List(Of ModelUretimGrup.TURTISFIS) From {Kapama("EA1", "KESIM", "D2", 4)})).Message)
        Assert.Equal("TF01 iş emrinin H1 stoğu için karşılanmış depo talebi bulunamadı.", Hata(Sub() Kapat(Kapama("EA1", "KESIM", "D2", 4))))
        ' 4 pieces need 10 kg; lot L1 holds 8 of its 10 issued. The header, the line and the counter written before the shortfall go with the rollback.
        db.Yaz("INSERT INTO TDEPTALHAR(TALHARTAKIPNO, TALHARSTKKOD, TALHARKAYNAK, TALHARKAYNAKREF) VALUES ('DT1', 'H1', 7, 100)")
        db.Yaz("INSERT INTO TDEPTALCIKIS(TALCIKISTAKIPNO, TALCIKISSTKKOD, TALCIKISSERINO, TALCIKISMIKTAR) VALUES ('DT1', 'H1', 'L1', 10)")
        Assert.Equal("D1 kodlu depoda H1 stok kodu için iş emrine çıkılmış partilerin bakiyesi yetersiz. Eksik miktar: 2,0000", Hata(Sub() Kapat(Kapama("EA1", "KESIM", "D2", 4))))
        ' 12 is more than EA1's 10 open pieces.
        Assert.Equal("EA1 Takip Numaralı Operasyon İçin Kapatılabilecek Miktar : 10,00000000 ...", Hata(Sub() Kapat(Kapama("EA1", "KESIM", "D2", 12))))
        Dim transferTipli = Kapama("EA1", "KESIM", "D2", 1)
        transferTipli.URTISTIPNO = 3
        ' Type 3's exit voucher type is 52, the one with the depot flag.
        Assert.Equal("Üretim kapatma için bakiyeyi etkileyen ayrı stok çıkış ve giriş fiş tipleri seçilmelidir.", Hata(Sub() Kapat(transferTipli)))
        ' One header and two lines from the fixture, no machine rows, no stock documents or
        ' source-7 movements, and the counter still at 7.
        Assert.Equal({"1", "2", "0", "0", "0", "7"}, {db.Deger("SELECT COUNT(*) FROM TURTISFIS"), db.Deger("SELECT COUNT(*) FROM TURTISHAR"), db.Deger("SELECT COUNT(*) FROM TMAKINEAKT"),
                                                      db.Deger("SELECT COUNT(*) FROM STKFIS"), db.Deger("SELECT COUNT(*) FROM STKHAR WHERE STKHARKAYNAK=7"), db.Deger("SELECT EVRNO FROM EVRAKNO")}.Select(Function(v) v.ToString()))
    End Sub

    <Fact>
    Public Sub IsEmriKapama_SerbestTuketimSonrakiOperasyonVeStoksuzKapama()
        Stok("H1", "D1", "X9", 5) : Stok("H1", "D1", "", 10) : Stok("H1", "D1", "TF01", 3)
        ' Lot consumption off: the work order's lot first, then the others in key order.
        ' Turning (a later operation) takes the product's lot transferred into its route depot D2, and receives into D3.
        ' Closed in one call, each work order's result holds its own movements.
        Dim sonuc = Kapat(Kapama("EA1", "KESIM", "D2", 4, partiKapali:=True), Kapama("EA2", "TORNA", "D3", 3))
        Assert.Equal({"KESIM", "TORNA"}, sonuc.Select(Function(x) String.Join(",", x.Hareketler.Select(Function(h) h.Operasyon))))
        ' Cutting needs 10 kg: TF01's 3, then 7 of the unlotted 10, which sorts before X9. Turning
        ' moves 3 M1 of lot TF01 out of D2 and into D3 under header 3.
        Assert.Equal({"1/2/2/H1/D1/TF01/3", "1/2/2/H1/D1//7", "2/1/2/M1/D2/TF01/4", "3/2/3/M1/D2/TF01/3", "4/1/3/M1/D3/TF01/3"}, StokHareketleri())
        ' D2 holds 4 - 3 = 1 of TF01 M1, one short of the 2 asked for.
        Assert.Equal("Kaynak depodaki kullanılabilir stok yetersiz. Eksik miktar: 1,0000", Hata(Sub() Kapat(Kapama("EA2", "TORNA", "D3", 2))))
        ' With stock consumption off only the operation and machine rows are written; a closed operation takes no more.
        Dim stoksuz = Kapama("EA1", "KESIM", "D2", 6)
        ' EA1 has 10 - 4 = 6 left, and all of it is closed here.
        stoksuz.STOKTUKETIMIKAPALI = True
        Dim id = Kapat(stoksuz).Single().IsEmriId
        Assert.Equal({"6"}, Liste("SELECT URTISHARMIKTAR FROM TURTISHAR WHERE URTISHARFISID=@0", id))
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM STKFIS WHERE STKFISREFNO2=@0", id)))
        ' Two rows per closing, for EA1 and EA2 from the joint call plus this one; the failed
        ' turning closing left none.
        Assert.Equal(6, CInt(db.Deger("SELECT COUNT(*) FROM TMAKINEAKT")))
        ' 4 + 6 = 10, so nothing is left on EA1.
        Assert.Equal("EA1 Takip Numaralı Operasyon Zaten Kapatılmış ...", Hata(Sub() Kapat(Kapama("EA1", "KESIM", "D2", 1))))
    End Sub

    <Fact>
    Public Sub IsEmriDepoAktariminiKaydet_CikisVeGirisFisi()
        ' Process-wide setting that selects production type 2, whose exit 50 and entry 51 the
        ' transfer uses.
        ParamList.Uretim.KIsEmriKapamaFisTipi = 2
        ' Lot "tf01 " differs in case and has a trailing space, yet it counts as the work order's
        ' lot and is written back as TF01.
        Stok("H1", "D0", "X9", 4) : Stok("H1", "D0", "", 5) : Stok("H1", "D0", "tf01 ", 2)
        Dim r = Islem(Function() m.IsEmriDepoAktariminiKaydet(db.Command, "TF01", "DT5", "H1", "Çubuk", "KG", "D0", "D1", 6)).Single()
        ' RefNo is the exit document and KarRefNo the entry document.
        Assert.Equal({1, 2}, {r.RefNo, r.KarRefNo})
        ' The exit spans the work order's lot and unlotted stock (never X9); the entry is one line under the work order's lot.
        Assert.Equal({"1/50/2/1/D0/D1/DT5/TF01 iş emrinin DT5 takip numaralı depo aktarımı.", "2/51/1/1/D1/D0/DT5/TF01 iş emrinin DT5 takip numaralı depo aktarımı."},
                     Liste("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISKAYNAK, STKFISANADEPO, STKFISKARDEPO, STKFISEVRAKNO2, STKFISACIKLAMA1 FROM STKFIS ORDER BY 1"))
        ' On the exit side, lot TF01's 2 plus 4 of the unlotted 5 make 6; the entry is one line of
        ' 6 in D1.
        Assert.Equal({"1/2/1/H1/D0/TF01/2/TF01/DT5", "1/2/2/H1/D0//4/TF01/DT5", "2/1/1/H1/D1/TF01/6/TF01 Takip Numarali Is Emri Icin Olusturulmustur../"},
                     Liste("SELECT STKHARREFNO, STKHARGCFLAG, STKHARSIRANO, STKHARSTKKOD, STKHARANADEPO, STKHARPARTINO, STKHARMIKTAR, STKHARACIKLAMA1, STKHARACIKLAMA2 FROM STKHAR WHERE STKHARREFNO>0 AND STKHARREFNO<90 ORDER BY 1, 3"))
        ' With lot consumption off any lot may fill the rest; a shortfall leaves nothing.
        Islem(Function() m.IsEmriDepoAktariminiKaydet(db.Command, "TF01", "DT6", "H1", "Çubuk", "KG", "D0", "D1", 5, True))
        ' D0 now holds 1 unlotted and X9's 4: the unlotted row is taken first, then X9, for 5 in
        ' all.
        Assert.Equal({"H1/D0//1", "H1/D0/X9/4"}, Liste("SELECT STKHARSTKKOD, STKHARANADEPO, STKHARPARTINO, STKHARMIKTAR FROM STKHAR WHERE STKHARREFNO=3 ORDER BY STKHARSIRANO"))
        ' D0 is now empty, so even 1 is short.
        Assert.Equal("Kaynak depodaki kullanılabilir stok yetersiz. Eksik miktar: 1,0000", Hata(Sub() Islem(Function() m.IsEmriDepoAktariminiKaydet(db.Command, "TF01", "DT7", "H1", "Çubuk", "KG", "D0", "D1", 1, True))))
        Assert.Equal("Stok aktarımı aynı veritabanı işlemi içinde kaydedilmelidir.", Assert.Throws(Of InvalidOperationException)(Sub() m.IsEmriDepoAktariminiKaydet(db.Command, "TF01", "DT7", "H1", "Çubuk", "KG", "D1", "D0", 1)).Message)
        ParamList.Uretim.KIsEmriKapamaFisTipi = 3
        Assert.Equal("TF partili aktarım için ayrı stok çıkış ve giriş fiş tipleri seçilmelidir.", Hata(Sub() Islem(Function() m.IsEmriDepoAktariminiKaydet(db.Command, "TF01", "DT7", "H1", "Çubuk", "KG", "D1", "D0", 1))))
        ParamList.Uretim.KIsEmriKapamaFisTipi = 0
        ' Two documents for each successful transfer; the three refused calls added none.
        Assert.Equal(4, CInt(db.Deger("SELECT COUNT(*) FROM STKFIS")))
    End Sub

    <Fact>
    Public Sub OperasyonGeriAl_KapamayiSilerSeriyiBirakir()
        Stok("H1", "D1", "", 10)
        ' Serial TF01 of order 100 is marked used; the undos decide whether to free it.
        db.Yaz("INSERT INTO TURTEMRSERINO(URTEMRID, SERINO, KULLANILDI) VALUES (100, 'TF01', 1)")
        ' A machine row on 14 March, outside the 10:00-12:00 window, which must survive the
        ' correction.
        db.Yaz("INSERT INTO TMAKINEAKT(MAKAKTTAR, MAKAKTKOD, MAKAKTDURUM, MAKAKTOPRID) VALUES ('20240314 09:00', 'TZG1', 1, 7)")
        Dim a = Kapat(Kapama("EA1", "KESIM", "D2", 2, partiKapali:=True)).Single().IsEmriId
        ' The turning closing's line carries operator id 8, while the cutting closing keeps 7.
        Dim b = Kapat(Kapama("EA2", "TORNA", "D3", 2, oprId:=8)).Single().IsEmriId
        ' The cutting closing has no line with operator id 8, so nothing is found to undo.
        Assert.Equal("Geri alinacak operasyon kapama kaydi bulunamadi.", Assert.Throws(Of InvalidOperationException)(Sub() m.OperasyonGeriAl(a, 8, "15.03.2024 10:00", "15.03.2024 12:00", False)).Message)

        ' The turning closing goes; its lot TF01 is still on the cutting closing's receipt, so the serial stays used.
        m.OperasyonGeriAl(b, 8, "15.03.2024 10:00", "15.03.2024 12:00", False)
        ' The turning header is gone and the cutting header remains.
        Assert.Equal({a.ToString()}, Liste("SELECT URTISID FROM TURTISFIS WHERE URTISID>1"))
        Assert.Equal({"1"}, Liste("SELECT KULLANILDI FROM TURTEMRSERINO"))
        ' A correction keeps the cutting header; its lines, stock rows and the machine rows inside the times go, the serial is free.
        Islem(Function()
                  m.OperasyonGeriAl(a, 7, "15.03.2024 10:00", "15.03.2024 12:00", True)
                  Return 0
              End Function)
        Assert.Equal({a.ToString()}, Liste("SELECT URTISID FROM TURTISFIS WHERE URTISID>1"))
        ' Only the fixture's two lines remain, all stock documents and source-7 movements are
        ' gone, and the serial is back to 0.
        Assert.Equal({"2", "0", "0", "0"}, {db.Deger("SELECT COUNT(*) FROM TURTISHAR"), db.Deger("SELECT COUNT(*) FROM STKFIS"), db.Deger("SELECT COUNT(*) FROM STKHAR WHERE STKHARKAYNAK=7"),
                                            db.Deger("SELECT KULLANILDI FROM TURTEMRSERINO")}.Select(Function(v) v.ToString()))
        ' Only the 14 March row is left; every machine row from the two closings is gone.
        Assert.Equal({"20240314 09:00"}, Liste("SELECT MAKAKTTAR FROM TMAKINEAKT"))
        ' One log row per undo, with topic 206, stock M1, order 100, the undone header id and the
        ' constructor's TEST.
        Assert.Equal({$"206/M1/100/{b}/TEST/EA2/EA2 Takip Numarali Operasyonun Kapamasi Geri Alindi.", $"206/M1/100/{a}/TEST/EA1/EA1 Takip Numarali Operasyonun Kapamasi Geri Alindi."},
                     Liste("SELECT LOGKONU, LOGKYTKOD, LOGREFNO, LOGREFNO2, LOGKULKOD, LOGTAKIPNO, LOGACIK1 FROM TURTLOG ORDER BY LOGID"))
        ' The stock balances are rebuilt from what is left.
        Assert.Equal({"H1/D1/10"}, Liste("SELECT DEPSTKSTKKOD, DEPSTKDEPOKOD, DEPSTKBAKIYE FROM DEPSTKKART WHERE DEPSTKBAKIYE<>0"))
    End Sub

End Class
