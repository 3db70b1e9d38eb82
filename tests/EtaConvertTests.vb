Imports ElleVel.Obredex.Enums
Imports EtaConvert = ElleVel.Obredex.Data.Eta.Convert

''' <summary>
''' Each test seeds rows in a source company, runs one Eta converter and reads back what was
''' written, either to the same company or to a newly created target company.
''' </summary>
Public Class EtaConvertTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own db and
    ''' Dispose is called once that test ends.
    ''' </summary>
    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>A second company database with the accounting schema, as the target of a copy.</summary>
    Private Function HedefSirket() As String
        ' The name is "HEDEF" plus the first 10 hex digits of a new GUID ("N" format has no
        ' dashes), so each call gives a database no other test uses.
        Dim ad = "HEDEF" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' The database is created from master first, because the schema script below can only run
        ' inside a database that already exists.
        Veritabani.Calistir("master", "CREATE DATABASE " & ad)
        Veritabani.Betik(ad, "stubs/SqlServer/eta/sirket.sql")
        Return ad
    End Function

    Private Function Satirlar(sql As String, ParamArray degerler As Object()) As String()
        Return db.Oku(sql, degerler).AsEnumerable().Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDbl(v).ToString(), If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), v.ToString()))))).ToArray()
    End Function

    ''' <summary>
    ''' Returns "debit credit balance" for one account card in the given company. Single fails the
    ''' test if the code is missing or appears twice. For example, 236 debit and 80 credit give "236
    ''' 80 156".
    ''' </summary>
    Private Function Bakiye(sirket As String, kod As String) As String
        Return Satirlar("SELECT CARBORCTOP, CARALACAKTOP, CARBAKIYE FROM " & sirket & "..CARKART WHERE CARKOD=@0", kod).Single()
    End Function

    ''' <summary>
    ''' Invoice 7 has two stock lines and one H1 line of code type 2, plus two payment rows. The H1
    ''' line must not reach the stock tables.
    ''' </summary>
    <Fact>
    Public Sub Fatura_StokVeCariFisleriniHedefSirketeYazar()
        Dim hedef = HedefSirket()
        ' Header values that come back below: gross 200, VAT 36, goods 200, grand total 236, and
        ' the due date that every account line carries as CARHARVADETAR.
        db.Ekle("FATFIS", "FATFISREFNO, FATFISTAR, FATFISGCFLAG, FATFISKAYONC, FATFISOZELFIS, FATFISKAYNAK, FATFISCARKOD, FATFISCARUNVAN, FATFISEVRAKNO1, FATFISANADEPO, " &
             "FATFISBRUTTOPLAM, FATFISKDVMATRAHI, FATFISKDVTUTARI, FATFISMALTOP, FATFISGENTOPLAM, FATFISGENDOVTOP, FATFISVADETAR, FATFISMUHREFNO",
             7, #5/10/2024#, 2, 1, 0, 3, "C1", "Bir", "F-7", "D1", 200, 200, 36, 200, 236, 0, #6/10/2024#, 0)
        Dim har = "FATHARREFNO, FATHARTAR, FATHARGCFLAG, FATHARDEPOKOD, FATHARCARKOD, FATHARKODTIP, FATHARSIRANO, FATHARSTKKOD, FATHARMIKTAR, FATHARTUTAR"
        db.Ekle("FATHAR", har, 7, #5/10/2024#, 2, "D1", "C1", 1, 2, "S2", 3, 60)
        db.Ekle("FATHAR", har, 7, #5/10/2024#, 2, "D1", "C1", 2, 3, "H1", 1, 25)
        db.Ekle("FATHAR", har, 7, #5/10/2024#, 2, "D1", "C1", 1, 1, "S1", 5, 140)
        ' Card payment (type 6 is stored as 8) and cash payment rows of the invoice.
        db.Ekle("FATFISTOPLAM", "FFTREFNO, FFTKONU, FFTTAMSAYI2, FFTTUTAR", 7, 2001, 6, 50)
        db.Ekle("FATFISTOPLAM", "FFTREFNO, FFTKONU, FFTTAMSAYI2, FFTTUTAR", 7, 2002, 2, 30)
        ' C1 needs a card in the target's CARKART, since the rebuilt balance is read from that
        ' card.
        db.Ekle(hedef & "..CARKART", "CARKOD, CARUNVAN", "C1", "Bir")

        ' The constructor takes the command, the source company, invoice 7, the target company, 0
        ' and 12. The 12 reappears as STKHARTIPI, STKFISTIPI and CARHARTIPI in the target. Each
        ' Fis call returns 1, which matches the REFNO that the rows get in the empty target.
        Dim c As New EtaConvert.Fatura(db.Command, db.Sirket, 7, hedef, 0, 12, Moduller.Fatura)
        c.StokHareket()
        Assert.Equal(1, c.StokFis())
        c.CariHareket()
        Assert.Equal(1, c.CariFis())

        ' Only stock lines are copied, in line order, under the new number and type; the depot goes to ANADEPO.
        Assert.Equal({"1 1 12 2 3 S1 5 140 D1 0", "1 2 12 2 3 S2 3 60 D1 0"},
                     Satirlar("SELECT STKHARREFNO, STKHARSIRANO, STKHARTIPI, STKHARGCFLAG, STKHARKAYNAK, STKHARSTKKOD, STKHARMIKTAR, STKHARTUTAR, STKHARANADEPO, STKHARDEPO FROM " & hedef & "..STKHAR ORDER BY STKHARSIRANO"))
        ' The invoice's flag 2 puts the quantities in STKALACAK: 5 for S1 and 3 for S2, both under
        ' depot D1.
        Assert.Equal({"S1 5 D1", "S2 3 D1"}, Satirlar("SELECT STKKOD, STKALACAK, STKDEPO FROM " & hedef & "..STKMIZDEGER WHERE STKRAKTIP=1 ORDER BY STKKOD"))
        ' The stock voucher carries 200 gross, 200 net and 36 VAT, and its last total is 200, not
        ' the 236 grand total.
        Assert.Equal({"1 12 2 3 C1 F-7 200 200 36 200"},
                     Satirlar("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISKAYNAK, STKFISCARKOD, STKFISEVRAKNO1, STKFISTOPBTUT, STKFISTOPNTUT, STKFISTOPKDV, STKFISTOPKTUT FROM " & hedef & "..STKFIS"))
        ' The invoice line is open for the grand total; the payment lines close 50 and 30 in the other direction.
        Assert.Equal({"1 1 12 3 C1 1 FATURA F-7 1 236 0 236 2024-06-10", "1 2 12 3 C1 8 KREDİ KARTI F-7 2 50 50 0 2024-06-10", "1 3 12 3 C1 2 NAKİT F-7 2 30 30 0 2024-06-10"},
                     Satirlar("SELECT CARHARREFNO, CARHARSIRANO, CARHARTIPI, CARHARKAYNAK, CARHARCARKOD, CARHARISTIPNO, CARHARISTIPKOD, CARHAREVRAKNO, CARHARGCFLAG, CARHARTUTAR, CARHARODENEN, CARHARKALAN, CARHARVADETAR FROM " & hedef & "..CARHAR ORDER BY CARHARSIRANO"))
        ' The account voucher's header has a debit total of 236 only; the 80 of payments is not in
        ' CARFISALACAKTOP. The rebuilt balance still counts the payments: 236 - 50 - 30 = 156.
        Assert.Equal({"1 12 3 C1 F-7 236 0 0"}, Satirlar("SELECT CARFISREFNO, CARFISTIPI, CARFISKAYNAK, CARFISCARKOD, CARFISEVRAKNO1, CARFISBORCTOP, CARFISALACAKTOP, CARFISTOPREFNO FROM " & hedef & "..CARFIS"))
        ' The balance is rebuilt in the target company.
        Assert.Equal("236 80 156", Bakiye(hedef, "C1"))
    End Sub

    ''' <summary>
    ''' Delivery note 3 has an entry flag of 1 and a header discount of 10. Its third line, ACK, has
    ''' code type 3 and zero quantity.
    ''' </summary>
    <Fact>
    Public Sub Irsaliye_StokFisiniHedefSirketeYazar()
        Dim hedef = HedefSirket()
        ' Header values: gross 90, discount 10, matrah 80, VAT 16, goods 80.
        db.Ekle("IRSFIS", "IRSFISREFNO, IRSFISTAR, IRSFISGCFLAG, IRSFISKAYONC, IRSFISCARKOD, IRSFISEVRAKNO1, IRSFISANADEPO, IRSFISBRUTTOPLAM, IRSFISGENINDTOP, IRSFISKDVMATRAHI, IRSFISKDVTUTARI, IRSFISMALTOP",
             3, #3/1/2024#, 1, 1, "T1", "I-3", "D2", 90, 10, 80, 16, 80)
        Dim har = "IRSHARREFNO, IRSHARTAR, IRSHARGCFLAG, IRSHARDEPOKOD, IRSHARKODTIP, IRSHARSIRANO, IRSHARSTKKOD, IRSHARMIKTAR, IRSHARTUTAR"
        ' The line numbers are reversed again, and the ACK line of code type 3 is expected to be
        ' skipped.
        db.Ekle("IRSHAR", har, 3, #3/1/2024#, 1, "D2", 1, 2, "S2", 4, 40)
        db.Ekle("IRSHAR", har, 3, #3/1/2024#, 1, "D2", 1, 1, "S1", 2, 50)
        db.Ekle("IRSHAR", har, 3, #3/1/2024#, 1, "D2", 3, 3, "ACK", 0, 0)
        ' The 14 becomes the stock type in the target. KAYNAK comes out as 6 here, against 3 for
        ' the invoice converter.
        Dim c As New EtaConvert.Irsaliye(db.Command, db.Sirket, 3, hedef, 0, 14, Moduller.Irsaliye)
        ' Another converter made before this one is used leaves its companies and numbers alone.
        Dim baska As New EtaConvert.Fatura(db.Command, db.Sirket, 99, db.Sirket, 5, 1, Moduller.Fatura)
        c.StokHareket()
        Assert.Equal(1, c.StokFis())
        Assert.Equal({"1 1 14 1 6 S1 2 50 D2", "1 2 14 1 6 S2 4 40 D2"},
                     Satirlar("SELECT STKHARREFNO, STKHARSIRANO, STKHARTIPI, STKHARGCFLAG, STKHARKAYNAK, STKHARSTKKOD, STKHARMIKTAR, STKHARTUTAR, STKHARANADEPO FROM " & hedef & "..STKHAR ORDER BY STKHARSIRANO"))
        ' An entry flag of 1 puts the quantities in STKBORC, where the invoice's flag 2 used
        ' STKALACAK.
        Assert.Equal({"S1 2 D2", "S2 4 D2"}, Satirlar("SELECT STKKOD, STKBORC, STKDEPO FROM " & hedef & "..STKMIZDEGER WHERE STKRAKTIP=1 ORDER BY STKKOD"))
        ' Expected totals: 90 gross, 10 discount, 80 net, 16 VAT and 80 goods, with MUHREFNO 0.
        Assert.Equal({"1 14 1 6 T1 I-3 90 10 80 16 80 0"},
                     Satirlar("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISKAYNAK, STKFISCARKOD, STKFISEVRAKNO1, STKFISTOPBTUT, STKFISTOPISK, STKFISTOPNTUT, STKFISTOPKDV, STKFISTOPKTUT, STKFISMUHREFNO FROM " & hedef & "..STKFIS"))
    End Sub

    ''' <summary>
    ''' Cash voucher 9 has type 4, and the KASFISTIP row maps that to account voucher type 6.
    ''' </summary>
    <Fact>
    Public Sub Kasa_CariFisiniYazarVeKasaFisineBaglar()
        db.Ekle("KASFISTIP", "KASFTNO, KASFTCARFTNO", 4, 6)
        db.Ekle("CARKART", "CARKOD, CARUNVAN", "C1", "Bir")
        ' The header's own totals, 120 debit and 0 credit, are not what reaches the account
        ' voucher.
        db.Ekle("KASAFIS", "KASFISREFNO, KASFISTAR, KASFISTIPI, KASFISGCFLAG, KASFISKAYNAK, KASFISKAYONC, KASFISOZELFIS, KASFISEVRAKNO1, KASFISBORCTOP, KASFISALACAKTOP", 9, #7/2/2024#, 4, 1, 38, 1, 0, "K-9", 120, 0)
        Dim har = "KASHARREFNO, KASHARTAR, KASHARTIPI, KASHARKAYONC, KASHAROZELFIS, KASHARISTIPNO, KASHAREVRAKNO, KASHARCARKOD, KASHARCARUNVAN, KASHARGCFLAG, KASHARTUTAR"
        ' There are three lines: C1 for 100 with flag 1, one with an empty account for 20, and C2
        ' for 5 with flag 2. The flags flip, so flag 1 becomes account flag 2 (credit) and flag 2
        ' becomes flag 1 (debit). That gives debit 5 and credit 100 on the header.
        db.Ekle("KASAHAR", har, 9, #7/2/2024#, 4, 1, 0, 3, "K-9", "C1", "Bir", 1, 100)
        db.Ekle("KASAHAR", har, 9, #7/2/2024#, 4, 1, 0, 3, "K-9", "", "", 1, 20)
        db.Ekle("KASAHAR", har, 9, #7/2/2024#, 4, 1, 0, 3, "K-9", "C2", "İki", 2, 5)
        ' The target here is the source company itself. Cari returns the source voucher number 9,
        ' not the new account voucher number.
        Assert.Equal(9, New EtaConvert.Kasa(db.Command, db.Sirket, 9, db.Sirket, 0, True, True).Cari())
        ' The header takes the first line's account; each line with an account gives a line in the other direction, and the header totals are theirs.
        Assert.Equal({"1 6 38 C1 Bir K-9 K-9 5 100 1"}, Satirlar("SELECT CARFISREFNO, CARFISTIPI, CARFISKAYNAK, CARFISCARKOD, CARFISCARUNVAN, CARFISEVRAKNO1, CARFISEVRAKNO2, CARFISBORCTOP, CARFISALACAKTOP, CARFISTOPREFNO FROM CARFIS"))
        Assert.Equal({"1 6 38 C1 2 100 100 0 1 1", "1 6 38 C2 1 5 5 0 1 1"},
                     Satirlar("SELECT CARHARREFNO, CARHARTIPI, CARHARKAYNAK, CARHARCARKOD, CARHARGCFLAG, CARHARTUTAR, CARHARODENEN, CARHARKALAN, CARHARODENDI, CARHARTOPREFNO FROM CARHAR ORDER BY CARHARCARKOD"))
        ' The header and all three lines point to account voucher 1, including the empty-account
        ' line that produced no account line. That gives four values.
        Assert.Equal({"1", "1", "1", "1"}, Satirlar("SELECT KASFISTOPCARREFNO FROM KASAFIS UNION ALL SELECT KASHARTOPCARREFNO FROM KASAHAR"))
        ' A company log row for module 2, record type 3, carries the new account voucher number.
        Assert.Equal({"1"}, Satirlar("SELECT SIRLOGKYTREFNO FROM SIRKETLOG WHERE SIRLOGMODUL=2 AND SIRLOGKYTTIPI=3"))
        ' C1 holds only the 100 credit, so its balance is 0 - 100 = -100. C2 has no card, so there
        ' is nothing to check for it.
        Assert.Equal("0 100 -100", Bakiye(db.Sirket, "C1"))
        ' A voucher without lines gives no account voucher.
        Dim hata = Assert.Throws(Of Exception)(Function() New EtaConvert.Kasa(db.Command, db.Sirket, 10, db.Sirket, 0, True, True).Cari())
        Assert.Equal("Kasa Fişi Bulunamadı ...", hata.Message)
    End Sub

    ''' <summary>
    ''' Vouchers 9 and 11 each go to a fresh target. Each has one C1 line of no * 10, that is 90 and
    ''' 110.
    ''' </summary>
    <Fact>
    Public Sub Kasa_BaskaSirketeHerFisYeniNumarayla()
        Dim hedef = HedefSirket()
        db.Ekle("KASFISTIP", "KASFTNO, KASFTCARFTNO", 4, 6)
        db.Ekle(hedef & "..CARKART", "CARKOD, CARUNVAN", "C1", "Bir")
        For Each no In {9, 11}
            db.Ekle("KASAFIS", "KASFISREFNO, KASFISTAR, KASFISTIPI, KASFISGCFLAG, KASFISKAYNAK, KASFISKAYONC, KASFISOZELFIS, KASFISEVRAKNO1", no, #7/2/2024#, 4, 1, 38, 1, 0, "K-" & no)
            db.Ekle("KASAHAR", "KASHARREFNO, KASHARTAR, KASHARTIPI, KASHARKAYONC, KASHAROZELFIS, KASHARCARKOD, KASHARCARUNVAN, KASHARGCFLAG, KASHARTUTAR", no, #7/2/2024#, 4, 1, 0, "C1", "Bir", 1, no * 10)
            ' A new converter is used per voucher. The second still has to take number 2 in the
            ' target instead of reusing 1.
            Assert.Equal(no, New EtaConvert.Kasa(db.Command, db.Sirket, no, hedef, 0, True, True).Cari())
        Next
        ' Each cash voucher gets its own account voucher number in the target company.
        Assert.Equal({"1 K-9 90", "2 K-11 110"}, Satirlar("SELECT CARFISREFNO, CARFISEVRAKNO1, CARFISALACAKTOP FROM " & hedef & "..CARFIS ORDER BY 1"))
        ' Each account line keeps its cash line amount: 90 and 110.
        Assert.Equal({"1 90", "2 110"}, Satirlar("SELECT CARHARREFNO, CARHARTUTAR FROM " & hedef & "..CARHAR ORDER BY 1"))
        ' The source cash vouchers are linked to them, and the balance is rebuilt in the target.
        Assert.Equal({"9 1", "11 2", "9 1", "11 2"}, Satirlar("SELECT KASFISREFNO, KASFISTOPCARREFNO FROM KASAFIS UNION ALL SELECT KASHARREFNO, KASHARTOPCARREFNO FROM KASAHAR"))
        ' Both amounts are credits: 90 + 110 = 200, so the balance is -200.
        Assert.Equal("0 200 -200", Bakiye(hedef, "C1"))
    End Sub

    ''' <summary>
    ''' Bank vouchers 4 and 6 go to a fresh target. Each has one line of no * 10, that is 40 and 60,
    ''' with no currency amount.
    ''' </summary>
    <Fact>
    Public Sub Banka_BaskaSirketeHerFisYeniNumarayla()
        Dim hedef = HedefSirket()
        ' Bank voucher type 3 maps to account voucher type 5.
        db.Ekle("BANFISTIP", "BANFTNO, BANFTCARFTNO", 3, 5)
        db.Ekle(hedef & "..CARKART", "CARKOD, CARUNVAN", "C1", "Bir")
        For Each no In {4, 6}
            db.Ekle("BANKAFIS", "BANFISREFNO, BANFISTAR, BANFISTIPI, BANFISGCFLAG, BANFISKAYONC, BANFISOZELFIS, BANFISEVRAKNO1", no, #8/3/2024#, 3, 1, 2, 0, "B-" & no)
            ' BANHARKARTIP 1 marks the line as one with an account card, here C1 with flag 1.
            db.Ekle("BANKAHAR", "BANHARREFNO, BANHARTAR, BANHARTIPI, BANHARKAYONC, BANHAROZELFIS, BANHARISTIPNO, BANHARKARTIP, BANHARKARKOD, BANHARKARUNVAN, BANHARGCFLAG, BANHARTUTAR, BANHARDOVTUTAR",
                    no, #8/3/2024#, 3, 2, 0, 5, 1, "C1", "Bir", 1, no * 10, 0)
            Assert.Equal(no, New EtaConvert.Banka(db.Command, db.Sirket, no, hedef, 0, True, True).Cari())
        Next
        ' Each bank voucher gets its own account voucher number in the target company.
        Assert.Equal({"1 B-4 40", "2 B-6 60"}, Satirlar("SELECT CARFISREFNO, CARFISEVRAKNO1, CARFISALACAKTOP FROM " & hedef & "..CARFIS ORDER BY 1"))
        Assert.Equal({"1 40", "2 60"}, Satirlar("SELECT CARHARREFNO, CARHARTUTAR FROM " & hedef & "..CARHAR ORDER BY 1"))
        ' The source bank vouchers are linked to them, and the balance is rebuilt in the target.
        Assert.Equal({"4 1", "6 2", "4 1", "6 2"}, Satirlar("SELECT BANFISREFNO, BANFISTOPCARREFNO FROM BANKAFIS UNION ALL SELECT BANHARREFNO, BANHARTOPCARREFNO FROM BANKAHAR"))
        ' Both amounts are credits: 40 + 60 = 100.
        Assert.Equal("0 100 -100", Bakiye(hedef, "C1"))
    End Sub

    ''' <summary>
    ''' Bank voucher 4 has a cash line and an account line. Only the account line becomes an account
    ''' line.
    ''' </summary>
    <Fact>
    Public Sub Banka_CariFisiniYazarVeBankaFisineBaglar()
        db.Ekle("BANFISTIP", "BANFTNO, BANFTCARFTNO", 3, 5)
        db.Ekle("CARKART", "CARKOD, CARUNVAN", "C1", "Bir")
        ' The header's totals of 300 and 50 are not copied: the account header ends up with 0
        ' debit and 300 credit, taken from the line.
        db.Ekle("BANKAFIS", "BANFISREFNO, BANFISTAR, BANFISTIPI, BANFISGCFLAG, BANFISKAYONC, BANFISOZELFIS, BANFISEVRAKNO1, BANFISBORCTOP, BANFISALACAKTOP", 4, #8/3/2024#, 3, 1, 2, 0, "B-4", 300, 50)
        Dim har = "BANHARREFNO, BANHARTAR, BANHARTIPI, BANHARKAYONC, BANHAROZELFIS, BANHARISTIPNO, BANHAREVRAKNO, BANHARKARTIP, BANHARKARKOD, BANHARKARUNVAN, BANHARGCFLAG, BANHARTUTAR, BANHARDOVTUTAR"
        ' The K1 line has KARTIP 2 and gives no account line. The C1 line has KARTIP 1, flag 1,
        ' amount 300 and currency amount 30.
        db.Ekle("BANKAHAR", har, 4, #8/5/2024#, 3, 2, 0, 5, "B-4", 2, "K1", "Kasa", 2, 50, 0)
        db.Ekle("BANKAHAR", har, 4, #8/5/2024#, 3, 2, 0, 5, "B-4", 1, "C1", "Bir", 1, 300, 30)
        ' Cari returns the source voucher number, 4.
        Assert.Equal(4, New EtaConvert.Banka(db.Command, db.Sirket, 4, db.Sirket, 0, True, True).Cari())
        ' The single account line is reversed and paid in full; the header totals are its own, currency too.
        Assert.Equal({"1 5 2 39 C1 Bir B-4 B-4 0 300 0 30 1"}, Satirlar("SELECT CARFISREFNO, CARFISTIPI, CARFISKAYONC, CARFISKAYNAK, CARFISCARKOD, CARFISCARUNVAN, CARFISEVRAKNO1, CARFISEVRAKNO2, CARFISBORCTOP, CARFISALACAKTOP, CARFISDOVBORCTOP, CARFISDOVALACAKTOP, CARFISTOPREFNO FROM CARFIS"))
        ' The single line has number 1 and a flag flipped to 2. It keeps 300 and currency 30, is
        ' marked paid with 300 paid and 0 left, and takes the bank line's date rather than the
        ' header's.
        Assert.Equal({"1 1 5 39 C1 2 300 30 300 0 1 1 2024-08-05"},
                     Satirlar("SELECT CARHARREFNO, CARHARSIRANO, CARHARTIPI, CARHARKAYNAK, CARHARCARKOD, CARHARGCFLAG, CARHARTUTAR, CARHARDOVTUTAR, CARHARODENEN, CARHARKALAN, CARHARODENDI, CARHARTOPREFNO, CARHARTAR FROM CARHAR"))
        ' The header and both lines point to account voucher 1, the KARTIP 2 line included.
        Assert.Equal({"1", "1", "1"}, Satirlar("SELECT BANFISTOPCARREFNO FROM BANKAFIS UNION ALL SELECT BANHARTOPCARREFNO FROM BANKAHAR"))
        ' The single 300 credit gives a balance of -300.
        Assert.Equal("0 300 -300", Bakiye(db.Sirket, "C1"))
        ' Voucher 5 does not exist; only the start of the message is checked.
        Dim hata = Assert.Throws(Of Exception)(Function() New EtaConvert.Banka(db.Command, db.Sirket, 5, db.Sirket, 0, True, True).Cari())
        Assert.StartsWith("Banka Fişi Bulunamadı ...", hata.Message)
    End Sub

End Class
