Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Enums

Public Class ManageCariTests
    Implements IDisposable

    ''' <summary>
    ''' Owned per test and released in Dispose; the managers under test share its Command and
    ''' Master.
    ''' </summary>
    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs whether or not the test's asserts passed, and before the database is released.
        AcikFormlariKapat()
        db.Dispose()
    End Sub

    ''' <summary>Account voucher type 5 (document series 2, record order 3, not special) and accounts C1, C2.</summary>
    Private Sub Hazirla()
        ' Type 5 numbers its documents from series 2, so the EVRAKNO row below supplies the
        ' document number.
        db.Yaz("INSERT INTO CARFISTIP(CARFTNO, CARFTKOD, CARFTEVRAKNO) VALUES (@0, @1, @2)", 5, "VIR", 2)
        ' Record order 3 and special flag 0 are read from the master database and copied onto the
        ' header and lines.
        db.Yaz("INSERT INTO " & db.Master & "..CARGENFISTIP(CARGENFTNO, CARGENFTKAYONC, CARGENFTOZELFIS) VALUES (@0, @1, @2)", 5, 3, 0)
        ' Prefix C, counter 7 and width 4 give the first document number C0007, after which the
        ' counter reads 8.
        db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (@0, @1, @2, @3, @4)", 2, 2, "C", 7, 4)
        For Each kod In {"C1", "C2"}
            ' Title equals code, so rows can be checked by code alone.
            db.Yaz("INSERT INTO CARKART(CARKOD, CARUNVAN) VALUES (@0, @0)", kod)
        Next
    End Sub

    ''' <summary>
    ''' An empty code leaves the line to take the header's account, C1; GC flag 1 lands in debit and
    ''' 2 in credit, as the header totals show.
    ''' </summary>
    Private Shared Function Satir(kod As String, gc As Integer, tutar As Decimal, Optional dov As Decimal = 0) As ModelCariGrup.CARHAR
        Return New ModelCariGrup.CARHAR With {.CARHARCARKOD = kod, .CARHARCARUNVAN = kod, .CARHARGCFLAG = gc, .CARHARTUTAR = tutar, .CARHARDOVTUTAR = dov}
    End Function

    ''' <summary>
    ''' Each voucher falls on 15 March with type 5, account C1, currency USD and cost centre MM;
    ''' lines without their own date take the 15th.
    ''' </summary>
    Private Shared Function Fis(ParamArray satirlar As ModelCariGrup.CARHAR()) As ModelCariGrup.CARFIS
        Return New ModelCariGrup.CARFIS With {.CARFISTAR = #3/15/2024#, .CARFISTIPI = 5, .CARFISCARKOD = "C1", .CARFISCARUNVAN = "Bir",
            .CARFISDOVKOD = "USD", .CARFISMASMER = "MM", .CARHARLIST = satirlar.ToList()}
    End Function

    Private Function Bakiye(kod As String) As Decimal()
        ' Returns debit total, credit total and balance; the balance is debit minus credit, e.g.
        ' 100 - 25.5 = 74.5 for C1.
        Dim r = db.Oku("SELECT CARBORCTOP, CARALACAKTOP, CARBAKIYE FROM CARKART WHERE CARKOD=@0", kod).Rows(0)
        Return {CDec(r(0)), CDec(r(1)), CDec(r(2))}
    End Function

    Private Function Kodlar(sql As String) As String()
        Return db.Oku(sql).AsEnumerable().Select(Function(r) CStr(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub InsertCariFis_NumaraEvrakSatirlarLogVeBakiye()
        Hazirla()
        Dim m As New ManageCari(db.Command, db.Master, "AYSE")
        ' A credit line with its own date of 20 March, which it keeps instead of the header's.
        Dim ucuncu = Satir("", 2, 25.5D)
        ucuncu.CARHARTAR = #3/20/2024#
        ' Header totals: debit 100, credit 40 + 25.5 = 65.5, and currency debit 10 from the first
        ' line.
        Dim f = Fis(Satir("", 1, 100, 10), Satir("C2", 2, 40), ucuncu)
        Dim r = m.InsertCariFis(New List(Of ModelCariGrup.CARFIS) From {f}).Single()
        Assert.Equal({"1", "C0007"}, {CStr(r.RefNo), r.EvrakNo})
        Dim h = db.Oku("SELECT * FROM CARFIS").Rows
        Assert.Equal(1, h.Count)
        ' Type, record order and special flag come from the type; the source defaults to the account module.
        Assert.Equal({"1", "5", "3", "0", "2", "C0007", "C1", "MM"}, {"CARFISREFNO", "CARFISTIPI", "CARFISKAYONC", "CARFISOZELFIS", "CARFISKAYNAK", "CARFISEVRAKNO1", "CARFISCARKOD", "CARFISMASMER"}.Select(Function(c) CStr(h(0)(c))))
        Assert.Equal({100D, 65.5D, 10D, 0D}, {"CARFISBORCTOP", "CARFISALACAKTOP", "CARFISDOVBORCTOP", "CARFISDOVALACAKTOP"}.Select(Function(c) CDec(h(0)(c))))
        ' Lines are numbered in order; blank code, document number, cost centre, currency and date come from the header.
        Dim s = db.Oku("SELECT * FROM CARHAR ORDER BY CARHARSIRANO").Rows.Cast(Of DataRow)
        ' Decimals are formatted with the current culture, so 25.5 is expected as 25,5; a culture
        ' with a dot separator changes the text.
        Assert.Equal({"1 C1 1 100 15", "2 C2 2 40 15", "3 C1 2 25,5 20"}, s.Select(Function(x) $"{x("CARHARSIRANO")} {x("CARHARCARKOD")} {x("CARHARGCFLAG")} {CDbl(x("CARHARTUTAR"))} {CDate(x("CARHARTAR")).Day}"))
        Assert.All(s, Sub(x) Assert.Equal({"1", "5", "3", "2", "C0007", "MM", "USD"}, {"CARHARREFNO", "CARHARTIPI", "CARHARKAYONC", "CARHARKAYNAK", "CARHAREVRAKNO", "CARHARMASMER", "CARHARDOVKOD"}.Select(Function(c) CStr(x(c)))))
        ' The counter moved from 7 to 8 after issuing C0007.
        Assert.Equal(8, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))
        ' One past RefNo 1, the number just issued.
        Assert.Equal(2, CInt(db.Deger("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=2")))
        ' Exactly one log row of type 3, for RefNo 1 and user AYSE.
        Assert.Equal({"1 AYSE"}, Kodlar("SELECT CAST(SIRLOGKYTREFNO AS varchar) + ' ' + SIRLOGILKKULKOD FROM SIRKETLOG WHERE SIRLOGMODUL=2 AND SIRLOGKYTTIPI=3"))
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=2").Rows.Count)
        ' C1 holds the first and third lines, C2 only the credit of 40.
        Assert.Equal({100D, 25.5D, 74.5D}, Bakiye("C1"))
        Assert.Equal({0D, 40D, -40D}, Bakiye("C2"))

        ' The stored number rewrites the voucher in full; the account that lost its lines is refreshed as well.
        f.CARHARLIST = New List(Of ModelCariGrup.CARHAR) From {Satir("C2", 1, 30)}
        ' The same voucher object is passed again and comes back with RefNo 1 rather than a new
        ' number.
        Assert.Equal(1, m.InsertCariFis(New List(Of ModelCariGrup.CARFIS) From {f}).Single().RefNo)
        ' Only the new line remains; the three earlier lines are gone.
        Assert.Equal({"1 C2 30"}, db.Oku("SELECT CARHARREFNO, CARHARCARKOD, CARHARTUTAR FROM CARHAR").AsEnumerable().Select(Function(x) $"{x(0)} {x(1)} {CDbl(x(2))}"))
        ' The header debit total follows the new line, and the document number stays C0007.
        Assert.Equal({"30 C0007"}, db.Oku("SELECT CARFISBORCTOP, CARFISEVRAKNO1 FROM CARFIS").AsEnumerable().Select(Function(x) $"{CDbl(x(0))} {x(1)}"))
        ' C1 no longer has any lines and is recomputed to zero.
        Assert.Equal({0D, 0D, 0D}, Bakiye("C1"))
        Assert.Equal({30D, 0D, 30D}, Bakiye("C2"))
        ' No new document number was drawn and no second log row was written.
        Assert.Equal(8, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))
        Assert.Equal(1, db.Oku("SELECT * FROM SIRKETLOG").Rows.Count)

        ' A failure (here an unreachable master database) is shown, not thrown, and gives Nothing.
        Islemler.ApplicationServerPath = GeciciKlasor()
        Dim metinler As New List(Of String)
        ' Each message shown is collected into metinler and answered with OK, so the failure path
        ' runs without waiting.
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        ' YOKMASTER names a master database that does not exist; the call returns Nothing instead
        ' of throwing.
        Assert.Null(New ManageCari(db.Command, "YOKMASTER", "AYSE").InsertCariFis(New List(Of ModelCariGrup.CARFIS) From {Fis(Satir("", 1, 5))}))
        Assert.Single(metinler)
        ' The failed call added no voucher.
        Assert.Equal(1, db.Oku("SELECT * FROM CARFIS").Rows.Count)
    End Sub

    <Fact>
    Public Sub DeleteCariFis_FisSatirLogVeBakiye()
        Hazirla()
        Dim m As New ManageCari(db.Command, db.Master, "AYSE")
        ' One call saves two vouchers: RefNo 1 with a C1 debit of 100, and RefNo 2 with a C1
        ' credit of 30 and a C2 debit of 5.
        m.InsertCariFis(New List(Of ModelCariGrup.CARFIS) From {Fis(Satir("", 1, 100)), Fis(Satir("", 2, 30), Satir("C2", 1, 5))})
        Assert.Equal({100D, 30D, 70D}, Bakiye("C1"))
        ' Deleting RefNo 2 removes its header, both lines and its log row; C1 becomes 100/0/100
        ' and C2 loses its debit of 5.
        m.DeleteCariFis(2)
        For Each sorgu In {"SELECT CARFISREFNO FROM CARFIS", "SELECT CARHARREFNO FROM CARHAR", "SELECT SIRLOGKYTREFNO FROM SIRKETLOG"}
            Assert.Equal({"1"}, Kodlar(sorgu))
        Next
        Assert.Equal({100D, 0D, 100D}, Bakiye("C1"))
        Assert.Equal({0D, 0D, 0D}, Bakiye("C2"))
    End Sub

    <Fact>
    Public Sub DeleteCariTopRefFis_BagliFisleriSiler()
        Hazirla()
        Dim m As New ManageCari(db.Command, db.Master, "AYSE")
        ' a and b share link number 50; c has none.
        Dim a = Fis(Satir("", 1, 100)), b = Fis(Satir("C2", 2, 40)), c = Fis(Satir("", 2, 10))
        a.CARFISTOPREFNO = 50
        b.CARFISTOPREFNO = 50
        m.InsertCariFis(New List(Of ModelCariGrup.CARFIS) From {a, b, c})
        ' Lines take the header's link number.
        Assert.Equal({"1 50", "2 50", "3 0"}, db.Oku("SELECT CARHARREFNO, CARHARTOPREFNO FROM CARHAR ORDER BY 1").AsEnumerable().Select(Function(x) $"{x(0)} {x(1)}"))
        ' No voucher carries 77, so nothing is removed.
        m.DeleteCariTopRefFis(77)
        Assert.Equal(3, db.Oku("SELECT * FROM CARFIS").Rows.Count)
        ' Removes a and b with their lines and log rows; C1 keeps only c's credit of 10, and C2
        ' loses b's credit of 40.
        m.DeleteCariTopRefFis(50)
        For Each sorgu In {"SELECT CARFISREFNO FROM CARFIS", "SELECT CARHARREFNO FROM CARHAR", "SELECT SIRLOGKYTREFNO FROM SIRKETLOG"}
            Assert.Equal({"3"}, Kodlar(sorgu))
        Next
        Assert.Equal({0D, 10D, -10D}, Bakiye("C1"))
        Assert.Equal({0D, 0D, 0D}, Bakiye("C2"))
    End Sub

    <Fact>
    Public Sub BankaToCari_BankaFisindenCariFisi()
        ' Bank type 3 posts to account type 5, with record order 4 and no paired voucher.
        db.Yaz("INSERT INTO BANFISTIP(BANFTNO, BANFTCARFTNO) VALUES (@0, @1)", 3, 5)
        db.Yaz("INSERT INTO " & db.Master & "..BANGENFISTIP(BANGENFTNO, BANGENFTKAYONC, BANGENFTOZELFIS, BANGENFTKARSI, BANGENFTCAR) VALUES (@0, @1, @2, @3, @4)", 3, 4, 0, 0, 1)
        db.Yaz("INSERT INTO CARKART(CARKOD, CARUNVAN) VALUES (@0, @0)", "C1")
        ' Three lines have BANHARKARTIP 1, yet only the C1 line ends up in CARHAR; the YOK line
        ' with ISTIPNO 0 and the later C2 line produce no account rows.
        Dim banka As New ModelBankaGrup.BANKAFIS With {.BANFISTAR = #4/2/2024#, .BANFISTIPI = 3, .BANFISGCFLAG = 2, .BANFISHESKOD = "H1", .BANFISEVRAKNO1 = "B-1",
            .BANFISEVRAKNO3 = "E3", .BANFISACIKLAMA1 = "Ödeme", .BANFISDOVKOD = "USD", .BANFISMASMER = "MM", .BANFISKAYNAK = Moduller.Banka,
            .BANKAHAREKET = New List(Of ModelBankaGrup.BANKAHAR) From {
                New ModelBankaGrup.BANKAHAR With {.BANHARISTIPNO = 0, .BANHARKARTIP = 1, .BANHARKARKOD = "YOK", .BANHARGCFLAG = 2, .BANHARALACAK = 999},
                New ModelBankaGrup.BANKAHAR With {.BANHARISTIPNO = 2, .BANHARKARTIP = 2, .BANHARKARKOD = "K1", .BANHARGCFLAG = 1, .BANHARBORC = 15},
                New ModelBankaGrup.BANKAHAR With {.BANHARISTIPNO = 4, .BANHARISTIPKOD = "HAVALE", .BANHARKARTIP = 1, .BANHARKARKOD = "C1", .BANHARKARUNVAN = "Bir",
                    .BANHARGCFLAG = 2, .BANHARALACAK = 200, .BANHARDOVALACAK = 20, .BANHARTAR = #4/5/2024#, .BANHAREVRAKNO = "D-9", .BANHARACIKLAMA = "Hav"},
                New ModelBankaGrup.BANKAHAR With {.BANHARISTIPNO = 4, .BANHARKARTIP = 1, .BANHARKARKOD = "C2", .BANHARGCFLAG = 2, .BANHARALACAK = 60}}}
        ' The bank manager hands the voucher over and keeps the returned number as the link.
        Dim sonuc = New ManageBanka(db.Command, db.Master, "AYSE").InsertBankaFis(New List(Of ModelBankaGrup.BANKAFIS) From {banka}).Single()
        Assert.Equal("1", sonuc.TopCarRefNo)
        ' UNION drops duplicates, so the single value 1 means the header and every bank line hold
        ' the same link.
        Assert.Equal({"1"}, Kodlar("SELECT BANFISTOPCARREFNO FROM BANKAFIS UNION SELECT BANHARTOPCARREFNO FROM BANKAHAR"))
        ' One account voucher for the first account line: direction reversed, paid in full, source 39, linked to itself.
        Dim f = db.Oku("SELECT * FROM CARFIS").Rows
        Assert.Equal(1, f.Count)
        ' The bank document number B-1 fills both CARFISEVRAKNO1 and CARFISEVRAKNO2, and
        ' CARFISTOPREFNO equals the voucher's own RefNo 1.
        Assert.Equal({"1", "5", "4", "39", "C1", "B-1", "B-1", "E3", "Ödeme", "1"}, {"CARFISREFNO", "CARFISTIPI", "CARFISKAYONC", "CARFISKAYNAK", "CARFISCARKOD", "CARFISEVRAKNO1", "CARFISEVRAKNO2", "CARFISEVRAKNO3", "CARFISACIKLAMA1", "CARFISTOPREFNO"}.Select(Function(c) CStr(f(0)(c))))
        ' The header totals are the line's: the bank credit of 200 (20 in currency) is the account's debit.
        Assert.Equal({200D, 0D, 20D, 0D}, {"CARFISBORCTOP", "CARFISALACAKTOP", "CARFISDOVBORCTOP", "CARFISDOVALACAKTOP"}.Select(Function(c) CDec(f(0)(c))))
        Dim h = db.Oku("SELECT * FROM CARHAR").Rows
        Assert.Equal(1, h.Count)
        ' The line date of 5 April comes from the bank line, not the header's 2 April; the GC flag
        ' is 1 although the bank line had 2.
        Assert.Equal({"1", "5", "39", "C1", "Bir", "1", "4", "HAVALE", "D-9", "Hav", "1", "1", "1", "2024-04-05"}, {"CARHARREFNO", "CARHARTIPI", "CARHARKAYNAK", "CARHARCARKOD", "CARHARCARUNVAN", "CARHARSIRANO",
            "CARHARISTIPNO", "CARHARISTIPKOD", "CARHAREVRAKNO", "CARHARACIKLAMA", "CARHARGCFLAG", "CARHARODENDI", "CARHARTOPREFNO"}.Select(Function(c) CStr(h(0)(c))).Concat({CDate(h(0)("CARHARTAR")).ToString("yyyy-MM-dd")}))
        ' Paid equals the amount, so nothing remains.
        Assert.Equal({200D, 20D, 200D, 0D}, {"CARHARTUTAR", "CARHARDOVTUTAR", "CARHARODENEN", "CARHARKALAN"}.Select(Function(c) CDec(h(0)(c))))
        Assert.Equal({200D, 0D, 200D}, Bakiye("C1"))
        Assert.Equal(2, CInt(db.Deger("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=2")))
        Assert.Equal({"1"}, Kodlar("SELECT SIRLOGKYTREFNO FROM SIRKETLOG WHERE SIRLOGMODUL=2"))
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=2").Rows.Count)

        ' Convert.Banka.Cari writes the same rows from the stored bank voucher.
        Call New Data.Eta.Convert.Banka(db.Command, db.Sirket, 1, db.Sirket, 9, False, False).Cari()
        For Each ad In {"CARFIS", "CARHAR"}
            Dim t = db.Oku("SELECT * FROM " & ad & " ORDER BY " & ad & "REFNO").Rows
            For Each k As DataColumn In t(0).Table.Columns
                ' Substring(6) strips the six-character CARFIS or CARHAR prefix, so only the REFNO
                ' and TOPREFNO columns may differ between the manager's row and the converter's.
                If Not {"REFNO", "TOPREFNO"}.Contains(k.ColumnName.Substring(6)) Then Assert.True(Equals(t(0)(k), t(1)(k)), k.ColumnName & ": " & t(0)(k).ToString & " <> " & t(1)(k).ToString)
            Next
        Next

        ' Without an account line nothing is written and the number is 0.
        banka.BANKAHAREKET.RemoveAll(Function(x) x.BANHARKARTIP = 1)
        Assert.Equal(0, New ManageCari(db.Command, db.Master, "AYSE").BankaToCari(banka).RefNo)
        ' The count stays at two: the manager's voucher and the converter's copy.
        Assert.Equal(2, db.Oku("SELECT * FROM CARFIS").Rows.Count)

        ' Deleting the bank voucher removes its account voucher through the link.
        Call New ManageBanka(db.Command, db.Master, "AYSE").DeleteBankaFis(1)
        ' Only the converter's copy, RefNo 9, remains.
        Assert.Equal({"9"}, Kodlar("SELECT CARFISREFNO FROM CARFIS"))
    End Sub

End Class
