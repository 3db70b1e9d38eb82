Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models

''' <summary>
''' Tests the stock voucher manager. The constructor binds ManageStok to the test database, company
''' and a fixed user, sets the shared workplace code and adds stock cards S1 and S2. Tip seeds a
''' voucher type in both the company and master tables, Fis and Satir build vouchers, Kayit saves a
''' single voucher through InsertStokFis, and Liste flattens rows with "/". The tests cover line
''' arithmetic, lots, balances, counters, logs, rewrite, delete, mirrored transfers, copy, type
''' validation, and conversion from invoices and delivery notes.
''' </summary>
Public Class ManageStokFisTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani
    Private ReadOnly m As ManageStok

    Public Sub New()
        m = New ManageStok(db.Command, db.Master, "AYSE", db.Sirket)
        ' The workplace code is shared state; saved headers carry it as STKFISISYKOD.
        Islemler.Ozellikler.IsyeriKodu = "IS1"
        db.Yaz("INSERT INTO STKKART(STKKOD, STKCINSI) VALUES ('S1', 'Sac')")
        db.Yaz("INSERT INTO STKKART(STKKOD, STKCINSI) VALUES ('S2', 'Tel')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>Stock voucher type no: company row (document counter evrSira) and master row.</summary>
    Private Sub Tip(no As Integer, gc As Integer, depo As Integer, Optional onay As Integer = 1, Optional evrSira As Integer = 3)
        ' Company row for stock module 1: approval decides whether GetFisTipList returns the type,
        ' and evrSira names the document-number series.
        db.Yaz("INSERT INTO STKFISTIP(STKFTMODUL, STKFTNO, STKFTKOD, STKFTACIKLAMA, STKFTONAY, STKFTEVRAKNO, STKFTDIZDOS, STKFTFIYTIP, STKFTMAXSATIR, STKFTOTVFLAG, STKFTMUHFTNO, STKFTMUHGRUP) " &
               "VALUES (1, @0, @1, @2, @3, @4, '', '', 0, 0, 0, '')", no, "T" & no, "Tip " & no, onay, evrSira)
        ' Master row: KAYONC 2, the depot flag (1 makes a transfer that writes a mirrored voucher)
        ' and the direction gc.
        Veritabani.Calistir(db.Master, "INSERT INTO STKGENFISTIP(STKGENFTNO, STKGENFTKOD, STKGENFTACIKLAMA, STKGENFTKAYONC, STKGENFTOZELFIS, STKGENFTDEPO, STKGENFTIADE, STKGENFTTIP, STKGENFTMUH) " &
                           $"VALUES ({no}, 'G{no}', 'Genel {no}', 2, 0, {depo}, 0, {gc}, 0)")
    End Sub

    Private Shared Function Satir(stk As String, miktar As Decimal, fiyat As Decimal, Optional depo As String = "", Optional parti As String = "") As ModelStokGrup.STKHAR
        ' An empty depot lets the line take the header's depot D1; an empty lot means none.
        Return New ModelStokGrup.STKHAR With {.STKHARSTKKOD = stk, .STKHARSTKBRM = "KG", .STKHARMIKTAR = miktar, .STKHARFIYAT = fiyat, .STKHARANADEPO = depo, .STKHARPARTINO = parti}
    End Function

    Private Shared Function Fis(tip As Integer, ParamArray satirlar As ModelStokGrup.STKHAR()) As ModelStokGrup.STKFIS
        ' Source 1 is the module; a source of 0 fails validation.
        Dim f As New ModelStokGrup.STKFIS With {.STKFISTIPI = tip, .STKFISKAYNAK = 1, .STKFISTAR = #3/15/2024#, .STKFISANADEPO = "D1", .STKFISCARKOD = "C1"}
        f.STKHARLIST.AddRange(satirlar)
        Return f
    End Function

    Private Function Kayit(f As ModelStokGrup.STKFIS) As ManageStok.IResultStk
        ' Saves one voucher in the test company and returns its single result.
        Return m.InsertStokFis(db.Sirket, New List(Of ModelStokGrup.STKFIS) From {f}).Single()
    End Function

    Private Function Liste(sql As String, ParamArray d As Object()) As String()
        ' Decimals are invariant without trailing zeros; everything else uses ToString, so date
        ' columns are checked through Deger instead.
        Return db.Oku(sql, d).AsEnumerable().Select(Function(r) String.Join("/", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", Globalization.CultureInfo.InvariantCulture), v.ToString())))).ToArray()
    End Function

    <Fact>
    Public Sub InsertStokFis_IskontoluSatirPartiMizanVeLog()
        Tip(10, 1, 0)
        ' Series 3 with prefix GR, next number 41 and width 5 produces GR00041.
        db.Yaz("INSERT INTO EVRAKNO(EVRONTAKI, EVRNO, EVRHANEBOY, EVRSIRANO, EVRNOMODUL) VALUES ('GR', 41, 5, 3, 1)")
        ' Lot L0 already exists for S2; L1 does not.
        db.Yaz("INSERT INTO PARTI(PARTIKOD, PARTIKAYKOD, PARTIKAYPROG) VALUES ('L0', 'S2', 1)")
        Dim s1 = Satir("S1", 10, 12.5D, parti:="L1")
        s1.STKHARISKYUZ1 = 10 : s1.STKHARISKYUZ2 = 5 : s1.STKHARKDVYUZ = 20
        Dim s2 = Satir("S2", 4, 3, "D2", "L0")
        s2.STKHARKDVYUZ = 10
        Dim f = Fis(10, s1, s2)
        ' The gross total 137 equals 125 + 12.
        f.STKFISTOPBTUT = 137

        Dim r = Kayit(f)
        ' Type 10 has depot flag 0, so there is no mirrored voucher and no partner reference.
        Assert.Equal({1, 0, 0}, {r.RefNo, r.KarRefNo, r.DepoFlag})
        Assert.Equal("GR00041", r.EvrakNo)
        ' By hand: 10 x 12.5 = 125; 10% takes 12.5, then 5% of 112.5 takes 5.625 -> discount 18.125,
        ' base 106.875, VAT 20% 21.375, total 128.25, net price 10.6875. S2: 12, VAT 1.2, total 13.2.
        Assert.Equal({"1/10/1/2/1/C1/D1/S1/1/L1/125/18.125/18.125/106.875/21.375/128.25/106.875/10.6875/106.875",
                      "1/10/1/2/1/C1/D2/S2/2/L0/12/0/0/12/1.2/13.2/12/3/12"},
                     Liste("SELECT STKHARREFNO, STKHARTIPI, STKHARGCFLAG, STKHARKAYONC, STKHARKAYNAK, STKHARCARKOD, STKHARANADEPO, STKHARSTKKOD, STKHARSIRANO, STKHARPARTINO, STKHARTUTAR, STKHARDIGERIND, STKHARTOPLAMIND, " &
                           "STKHARKDVMATRAH, STKHARKDVTUTAR, STKHARTOPLAMTUT, STKHARNETTUTAR, STKHARNETFIYAT, STKHAROTVMATRAH FROM STKHAR ORDER BY STKHARSIRANO"))
        ' The line takes its date from the header.
        Assert.Equal(#3/15/2024#, CDate(db.Deger("SELECT STKHARTAR FROM STKHAR WHERE STKHARSIRANO=1")))
        ' Header discount 18.125 comes from S1 alone; VAT 22.575 = 21.375 + 1.2.
        Assert.Equal({"1/10/1/0/GR00041/IS1/D1/137/18.125/22.575"},
                     Liste("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISDEPO, STKFISEVRAKNO1, STKFISISYKOD, STKFISANADEPO, STKFISTOPBTUT, STKFISTOPISK, STKFISTOPKDV FROM STKFIS"))
        ' The unknown lot got its card; the known one was left alone.
        Assert.Equal({"L0/S2/1/0", "L1/S1/1/1"}, Liste("SELECT PARTIKOD, PARTIKAYKOD, PARTIKAYPROG, PARTICALFLAG FROM PARTI ORDER BY PARTIKOD"))
        Assert.Equal({"S1/10", "S2/4"}, Liste("SELECT STKKOD, STKBAKIYE FROM STKKART ORDER BY STKKOD"))
        ' S1 is booked in the header depot D1 and S2 in its own depot D2.
        Assert.Equal({"S1/D1/10", "S2/D2/4"}, Liste("SELECT DEPSTKSTKKOD, DEPSTKDEPOKOD, DEPSTKBAKIYE FROM DEPSTKKART ORDER BY 1"))
        ' Counters: document 41 used, reference 2 reserved; voucher log; the lock is set again.
        Assert.Equal(42, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))
        Assert.Equal({"1/2"}, Liste("SELECT HARREFMODUL, HARREFDEGER FROM HARREFNO"))
        Assert.Equal({"1/3/2/1/AYSE"}, Liste("SELECT SIRLOGMODUL, SIRLOGKYTTIPI, SIRLOGKONU, SIRLOGKYTREFNO, SIRLOGILKKULKOD FROM SIRKETLOG"))
        ' After the save a stock-module lock row is present again.
        Assert.Equal(1, CInt(db.Deger("SELECT COUNT(*) FROM LOCKTABLE WHERE LOCKMODUL=1")))
    End Sub

    <Fact>
    Public Sub InsertStokFis_TirnakliSatirMetinleriOlduguGibiYazilir()
        Tip(10, 1, 0)
        ' The fourth argument here is the line depot.
        Dim s = Satir("S1", 2, 5, "Ali'nin deposu")
        s.STKHARSTKCINS = "O'Ring" : s.STKHARACIKLAMA = "O'Brien'e teslim" : s.STKHAREKCHAR1 = "Kırmızı, büyük"
        Kayit(Fis(10, s))
        Assert.Equal({"Ali'nin deposu/O'Ring/O'Brien'e teslim/Kırmızı, büyük"}, Liste("SELECT STKHARANADEPO, STKHARSTKCINS, STKHARACIKLAMA, STKHAREKCHAR1 FROM STKHAR"))
    End Sub

    <Fact>
    Public Sub InsertStokFis_RefNoIleYenidenYazar_DeleteStokFisSiler()
        Tip(10, 1, 0)
        Dim r = Kayit(Fis(10, Satir("S1", 10, 1), Satir("S2", 4, 1)))
        ' Notes under module 1 belong to the voucher; the module-2 note belongs to none.
        db.Yaz("INSERT INTO ACIKLAMALAR(ACIKMODUL, ACIKREFNO, ACIKDETAY) VALUES (1, @0, 'not')", r.RefNo)
        db.Yaz("INSERT INTO ACIKLAMALAR(ACIKMODUL, ACIKREFNO, ACIKDETAY) VALUES (2, @0, 'başka modül')", r.RefNo)

        ' Saved again under its number with its document number: the old lines go, S2's balance too.
        Dim f = Fis(10, Satir("S1", 6, 1))
        ' A preset reference turns the save into a rewrite, and the given document number replaces
        ' GR's.
        f.STKFISREFNO = r.RefNo : f.STKFISEVRAKNO1 = "E-7"
        Assert.Equal(r.RefNo, Kayit(f).RefNo)
        Assert.Equal({"1/E-7"}, Liste("SELECT STKFISREFNO, STKFISEVRAKNO1 FROM STKFIS"))
        Assert.Equal({"S1/6"}, Liste("SELECT STKHARSTKKOD, STKHARMIKTAR FROM STKHAR"))
        Assert.Equal({"S1/6", "S2/0"}, Liste("SELECT STKKOD, STKBAKIYE FROM STKKART ORDER BY STKKOD"))
        ' No new reference is reserved by the rewrite.
        Assert.Equal({"1/2"}, Liste("SELECT HARREFMODUL, HARREFDEGER FROM HARREFNO"))

        ' Deletes header and lines, returns S1's balance to 0 and removes the module-1 note only.
        m.DeleteStokFis(r.RefNo, db.Sirket)
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM STKFIS")) + CInt(db.Deger("SELECT COUNT(*) FROM STKHAR")))
        Assert.Equal({"S1/0", "S2/0"}, Liste("SELECT STKKOD, STKBAKIYE FROM STKKART ORDER BY STKKOD"))
        Assert.Equal({"2"}, Liste("SELECT ACIKMODUL FROM ACIKLAMALAR"))
    End Sub

    <Fact>
    Public Sub InsertStokFis_DepoTransferiAynaFisYazar_StkFisCopy()
        ' Type 20 has direction 2 and depot flag 1, so it is a transfer.
        Tip(20, 2, 1)
        Dim f = Fis(20, Satir("S1", 5, 2))
        f.STKFISKARDEPO = "D2"
        Dim r = Kayit(f)
        ' The mirror takes reference 2 and is reported as KarRefNo.
        Assert.Equal({1, 2, 1}, {r.RefNo, r.KarRefNo, r.DepoFlag})
        ' The mirrored voucher: entry instead of exit, depots swapped, each pointing at the other.
        Assert.Equal({"1/20/2/1/2/D1/D2", "2/20/1/1/1/D2/D1"}, Liste("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISDEPO, STKFISREFNO2, STKFISANADEPO, STKFISKARDEPO FROM STKFIS ORDER BY 1"))
        Assert.Equal({"1/2/2/D1/D2/5/10", "2/1/1/D2/D1/5/10"}, Liste("SELECT STKHARREFNO, STKHARGCFLAG, STKHARREFNO2, STKHARANADEPO, STKHARKARDEPO, STKHARMIKTAR, STKHARTUTAR FROM STKHAR ORDER BY 1"))
        ' D1 loses 5 and D2 gains 5, so S1's card total nets to 0.
        Assert.Equal({"D1/-5", "D2/5"}, Liste("SELECT DEPSTKDEPOKOD, DEPSTKBAKIYE FROM DEPSTKKART WHERE DEPSTKSTKKOD='S1' ORDER BY 1"))
        Assert.Equal({"0"}, Liste("SELECT STKBAKIYE FROM STKKART WHERE STKKOD='S1'"))
        ' Two references were used, so 3 is the next one reserved.
        Assert.Equal({"1/3"}, Liste("SELECT HARREFMODUL, HARREFDEGER FROM HARREFNO"))
        ' Each of the two vouchers gets its own log row.
        Assert.Equal({"1", "2"}, Liste("SELECT SIRLOGKYTREFNO FROM SIRKETLOG WHERE SIRLOGKYTTIPI=3 ORDER BY 1"))

        ' A copy of a voucher that is not a transfer keeps its direction and depots.
        Tip(10, 1, 0)
        Dim g = Kayit(Fis(10, Satir("S2", 3, 4, "D3")))
        ' The copy gets reference 9 and type 11.
        m.StkFisCopy(g.RefNo, 9, 11)
        Assert.Equal({"9/11/1/0/D1/"}, Liste("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISREFNO2, STKFISANADEPO, STKFISKARDEPO FROM STKFIS WHERE STKFISREFNO=9"))
        ' The line keeps its own depot D3 and amount 12 = 3 × 4.
        Assert.Equal({"9/11/1/0/D3/S2/12"}, Liste("SELECT STKHARREFNO, STKHARTIPI, STKHARGCFLAG, STKHARREFNO2, STKHARANADEPO, STKHARSTKKOD, STKHARTUTAR FROM STKHAR WHERE STKHARREFNO=9"))

        ' Deleting the transfer deletes its mirror.
        m.DeleteStokFis(r.RefNo, db.Sirket)
        ' The voucher that remains is g, reference 3, alongside the copy 9.
        Assert.Equal({g.RefNo.ToString(), "9"}, Liste("SELECT STKFISREFNO FROM STKFIS ORDER BY 1"))
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM STKHAR WHERE STKHARSTKKOD='S1'")))
    End Sub

    <Fact>
    Public Sub InsertStokFis_TipVeModulIster_GetFisTipList()
        ' Type 30 has approval 0.
        Tip(10, 1, 0) : Tip(20, 2, 1) : Tip(30, 1, 0, onay:=0)
        Dim tipsiz = Fis(0)
        Assert.Equal("Fiş Tipi Belirtilmemiş ...", Assert.Throws(Of Exception)(Sub() Kayit(tipsiz)).Message)
        Dim modulsuz = Fis(10)
        modulsuz.STKFISKAYNAK = 0
        Assert.Equal("Lütfen Modül Belirtiniz ...", Assert.Throws(Of Exception)(Sub() Kayit(modulsuz)).Message)
        ' Both checks fail before any header is written.
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM STKFIS")))
        ' The stock-module lock row is still there after the failed saves.
        Assert.Equal(1, CInt(db.Deger("SELECT COUNT(*) FROM LOCKTABLE WHERE LOCKMODUL=1")))

        ' Approved types only, each with its general type.
        Dim l = m.GetFisTipList().OrderBy(Function(t) t.Stok.STKFTNO).ToList()
        Assert.Equal({"10/T10/Tip 10/3/G10/0/1", "20/T20/Tip 20/3/G20/1/2"},
                     l.Select(Function(t) String.Join("/", t.Stok.STKFTNO, t.Stok.STKFTKOD, t.Stok.STKFTACIKLAMA, t.Stok.STKFTEVRAKNO, t.StokGenel.STKGENFTKOD, t.StokGenel.STKGENFTDEPO, t.StokGenel.STKGENFTTIP)))
    End Sub

    <Fact>
    Public Sub FaturaVeIrsaliyedenStokFisi()
        ' Invoice type 5 maps to stock type 30 and delivery note type 7 to stock type 31.
        db.Yaz("INSERT INTO FATFISTIP(FATFTNO, FATFTSTKFTNO) VALUES (5, 30)")
        db.Yaz("INSERT INTO IRSFISTIP(IRSFTNO, IRSFTSTKFTNO) VALUES (7, 31)")
        ' The master KAYONC of 4 for note type 7 is what a line with zero KAYONC takes.
        Veritabani.Calistir(db.Master, "INSERT INTO IRSGENFISTIP(IRSGENFTNO, IRSGENFTKAYONC) VALUES (7, 4)")
        Dim fat As New ModelFaturaGrup.FATFIS With {.FATFISTIPI = 5, .FATFISREFNO = 70, .FATFISTAR = #5/2/2024#, .FATFISGCFLAG = 2, .FATFISCARKOD = "C1", .FATFISANADEPO = "D1",
            .FATFISEVRAKNO1 = "F-1", .FATFISBRUTTOPLAM = 150, .FATFISGENINDTOP = 15, .FATFISKDVTUTARI = 27, .FATFISMALTOP = 162,
            .FATHAREKET = New List(Of ModelFaturaGrup.FATHAR) From {
                New ModelFaturaGrup.FATHAR With {.FATHARSIRANO = 2, .FATHARTAR = #5/2/2024#, .FATHARGCFLAG = 2, .FATHARSTKKOD = "S2", .FATHARDEPOKOD = "D2", .FATHARMIKTAR = 5, .FATHARTUTAR = 50},
                New ModelFaturaGrup.FATHAR With {.FATHARSIRANO = 1, .FATHARTAR = #5/2/2024#, .FATHARGCFLAG = 2, .FATHARSTKKOD = "S1", .FATHARDEPOKOD = "D1", .FATHARMIKTAR = 2, .FATHARTUTAR = 100}}}
        ' The stock voucher gets its own reference, 1, not the invoice's 70.
        Dim rf = m.FaturaToStok(fat)
        Assert.Equal(1, rf.RefNo)
        Assert.Equal("F-1", rf.EvrakNo)
        ' Invoice vouchers use source 3; the header copies the invoice's gross, discount, VAT and
        ' goods totals.
        Assert.Equal({"1/30/2/3/C1/D1/F-1/150/15/27/162"}, Liste("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISKAYNAK, STKFISCARKOD, STKFISANADEPO, STKFISEVRAKNO1, STKFISTOPBTUT, STKFISTOPISK, STKFISTOPKDV, STKFISTOPKTUT FROM STKFIS"))
        ' Lines come back ordered by sequence number, whatever order the invoice listed them in.
        Assert.Equal({"1/30/2/3/1/S1/D1/2/100", "1/30/2/3/2/S2/D2/5/50"}, Liste("SELECT STKHARREFNO, STKHARTIPI, STKHARGCFLAG, STKHARKAYNAK, STKHARSIRANO, STKHARSTKKOD, STKHARANADEPO, STKHARMIKTAR, STKHARTUTAR FROM STKHAR ORDER BY STKHARSIRANO"))
        ' SetEtaRefNo(Stok, RefNo + 1) stores one more again: 3 is reserved, 2 is skipped.
        Assert.Equal({"3"}, Liste("SELECT HARREFDEGER FROM HARREFNO"))

        Dim irs As New ModelIrsaliyeGrup.IRSFIS With {.IRSFISTIPI = 7, .IRSFISREFNO = 80, .IRSFISTAR = #5/3/2024#, .IRSFISGCFLAG = 1, .IRSFISCARKOD = "C2", .IRSFISANADEPO = "D3", .IRSFISEVRAKNO1 = "I-1",
            .IRSHAREKET = New List(Of ModelIrsaliyeGrup.IRSHAR) From {New ModelIrsaliyeGrup.IRSHAR With {.IRSHARSIRANO = 1, .IRSHARGCFLAG = 1, .IRSHARSTKKOD = "S1", .IRSHARDEPOKOD = "D3", .IRSHARMIKTAR = 8, .IRSHARTUTAR = 40}}}
        Dim ri = m.IrsaliyeToStok(irs)
        ' Reference 3 comes from the value HARREFNO holds after the invoice conversion.
        Assert.Equal(3, ri.RefNo)
        Assert.Equal("I-1", ri.EvrakNo)
        ' Delivery-note vouchers use source 6.
        Assert.Equal({"3/31/1/6/C2/D3/I-1"}, Liste("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISKAYNAK, STKFISCARKOD, STKFISANADEPO, STKFISEVRAKNO1 FROM STKFIS WHERE STKFISREFNO=3"))
        ' An undated line takes the voucher's date and a zero KAYONC the general type's.
        Assert.Equal({"3/31/1/4/6/S1/D3/8/40"}, Liste("SELECT STKHARREFNO, STKHARTIPI, STKHARGCFLAG, STKHARKAYONC, STKHARKAYNAK, STKHARSTKKOD, STKHARANADEPO, STKHARMIKTAR, STKHARTUTAR FROM STKHAR WHERE STKHARREFNO=3"))
        Assert.Equal(#5/3/2024#, CDate(db.Deger("SELECT STKHARTAR FROM STKHAR WHERE STKHARREFNO=3")))
    End Sub

    <Fact>
    Public Sub FaturaVeIrsaliyedenStokFisi_TirnakliMetinler()
        db.Yaz("INSERT INTO FATFISTIP(FATFTNO, FATFTSTKFTNO) VALUES (5, 30)")
        db.Yaz("INSERT INTO IRSFISTIP(IRSFTNO, IRSFTSTKFTNO) VALUES (7, 31)")
        ' Apostrophes in the header and line texts must be stored exactly as given.
        Dim fat As New ModelFaturaGrup.FATFIS With {.FATFISTIPI = 5, .FATFISTAR = #5/2/2024#, .FATFISACIKLAMA1 = "O'Brien faturası",
            .FATHAREKET = New List(Of ModelFaturaGrup.FATHAR) From {New ModelFaturaGrup.FATHAR With {.FATHARSIRANO = 1, .FATHARSTKKOD = "S1", .FATHARACIKLAMA = "Ali'nin siparişi"}}}
        Assert.NotNull(m.FaturaToStok(fat))
        Dim irs As New ModelIrsaliyeGrup.IRSFIS With {.IRSFISTIPI = 7, .IRSFISTAR = #5/3/2024#, .IRSFISACIKLAMA1 = "Ali'nin irsaliyesi",
            .IRSHAREKET = New List(Of ModelIrsaliyeGrup.IRSHAR) From {New ModelIrsaliyeGrup.IRSHAR With {.IRSHARSIRANO = 1, .IRSHARSTKKOD = "S2", .IRSHARSTKCINS = "O'Ring"}}}
        Assert.NotNull(m.IrsaliyeToStok(irs))
        Assert.Equal({"O'Brien faturası", "Ali'nin irsaliyesi"}, Liste("SELECT STKFISACIKLAMA1 FROM STKFIS ORDER BY STKFISREFNO"))
        Assert.Equal({"S1/Ali'nin siparişi/", "S2//O'Ring"}, Liste("SELECT STKHARSTKKOD, STKHARACIKLAMA, STKHARSTKCINS FROM STKHAR ORDER BY STKHARREFNO"))
        ' A failure after the header (here an invoice or note with no line list) is passed on, not returned as Nothing.
        Assert.ThrowsAny(Of Exception)(Function() m.FaturaToStok(New ModelFaturaGrup.FATFIS With {.FATFISTIPI = 5, .FATFISTAR = #5/2/2024#}))
        Assert.ThrowsAny(Of Exception)(Function() m.IrsaliyeToStok(New ModelIrsaliyeGrup.IRSFIS With {.IRSFISTIPI = 7, .IRSFISTAR = #5/3/2024#}))
    End Sub

End Class
