Imports ElleVel.Obredex.Data.Eta

Public Class MizanTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani
    ''' <summary>
    ''' db is declared first so that its command exists when m is built.
    ''' </summary>
    Private ReadOnly m As New Mizan(db.Command)

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>Inserts one row per value array into the given columns, values as parameters.</summary>
    Private Sub Ekle(tablo As String, kolonlar As String, ParamArray satirlar As Object()())
        For Each s In satirlar
            ' Placeholders @0, @1 and so on follow the value positions. Table and column names are
            ' concatenated, so tablo may be a three-part name in another database.
            db.Yaz("INSERT INTO " & tablo & "(" & kolonlar & ") VALUES (" & String.Join(",", s.Select(Function(x, i) "@" & i)) & ")", s)
        Next
    End Sub

    ''' <summary>The rows as "a|b|c;..." with numbers in plain invariant form and dates as yyyy-MM-dd.</summary>
    Private Function Satirlar(sql As String, ParamArray p As Object()) As String
        ' An empty result gives "", which the tests use to assert that nothing was written. Double
        ' values go through CDec so they format like decimals.
        Return String.Join(";", db.Oku(sql, p).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(
            Function(v) If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"),
                        If(TypeOf v Is Decimal OrElse TypeOf v Is Double, CDec(v).ToString("0.##", Globalization.CultureInfo.InvariantCulture), v.ToString()))))))
    End Function

    <Fact>
    Public Sub Stok_AyDepoVeDovizeGoreMizanKartVeDepoBakiyesi()
        ' The seeded balances of 99 show which cards a rebuild rewrites. S1's D9 depot row is gone
        ' after the rebuild.
        Ekle("STKKART", "STKKOD,STKOZKOD1,STKBAKIYE,STKBAKIYE2", {"S1", "OZ", 99, 99}, {"S2", "", 99, 99})
        Ekle("DEPSTKKART", "DEPSTKSTKKOD,DEPSTKDEPOKOD,DEPSTKBAKIYE", {"S1", "D9", 99})
        Const K = "STKHARSTKKOD,STKHARTAR,STKHARGCFLAG,STKHARANADEPO,STKHARMIKTAR,STKHARTUTAR,STKHARDOVKOD,STKHARDOVTUTAR,STKHAROZELFIS,STKHARMIKTAR2"
        ' For S1, flag 1 adds and flag 2 subtracts. The 100-unit row has STKHAROZELFIS 1 and
        ' counts nowhere.
        Ekle("STKHAR", K, {"S1", #12/10/2023#, 1, "D1", 10, 100, "USD", 5, 0, 3}, {"S1", #12/20/2023#, 2, "D1", 4, 40, "USD", 2, 0, 0},
             {"S1", #1/5/2024#, 1, "D2", 7, 70, "EUR", 3, 0, 0}, {"S1", #1/6/2024#, 2, "D1", 1, 10, "USD", 1, 0, 0},
             {"S1", #1/7/2024#, 1, "D1", 100, 1000, "USD", 50, 1, 0}, {"S2", #1/8/2024#, 1, "D1", 5, 50, "", 0, 0, 0})
        m.Stok("S1")
        ' Per type (1 quantity, 2 second quantity, 6 amount, 8 count, 9 currency amount), year, month and depot; the special voucher is left out.
        Const Sorgu = "SELECT STKRAKTIP,STKYIL,STKAY,STKDEPO,STKDOVKOD,STKBORC,STKALACAK FROM STKMIZDEGER WHERE STKKOD=@0 ORDER BY STKRAKTIP,STKYIL,STKAY,STKDEPO"
        ' In type 1, D1 gets 10 in and 4 out in December and 1 out in January, while D2 gets 7 in.
        ' Type 2 holds only the 3 from the first row, since zero groups are dropped. Type 8 counts
        ' one movement per side, and type 9 carries currency amounts with their code.
        Assert.Equal("1|2023|12|D1||10|4;1|2024|1|D1||0|1;1|2024|1|D2||7|0;2|2023|12|D1||3|0;" &
                     "6|2023|12|D1||100|40;6|2024|1|D1||0|10;6|2024|1|D2||70|0;" &
                     "8|2023|12|D1||1|1;8|2024|1|D1||0|1;8|2024|1|D2||1|0;" &
                     "9|2023|12|D1|USD|5|2;9|2024|1|D1|USD|0|1;9|2024|1|D2|EUR|3|0", Satirlar(Sorgu, "S1"))
        ' The card holds each unit's balance.
        Assert.Equal("S1|12|3;S2|99|99", Satirlar("SELECT STKKOD,STKBAKIYE,STKBAKIYE2 FROM STKKART ORDER BY STKKOD"))
        Const Depo = "SELECT DEPSTKSTKKOD,DEPSTKDEPOKOD,DEPSTKOZKOD1,DEPSTKBAKIYE FROM DEPSTKKART ORDER BY DEPSTKSTKKOD,DEPSTKDEPOKOD"
        ' Depot D1 is 10−4−1 = 5 and D2 is 7, each copying "OZ" from the card. The card balance is
        ' 10−4+7−1 = 12, with 3 in the second unit.
        Assert.Equal("S1|D1|OZ|5;S1|D2|OZ|7", Satirlar(Depo))
        ' Rebuilding S1 leaves S2 untouched: it has no mizan rows and its card still reads 99.
        Assert.Equal("", Satirlar(Sorgu, "S2"))

        ' An empty code rebuilds every item.
        m.Stok("")
        ' S2 gets 5 in D1, with no type 2 row (its second quantity is 0) and no type 9 row (it has
        ' no currency).
        Assert.Equal("1|2024|1|D1||5|0;6|2024|1|D1||50|0;8|2024|1|D1||1|0", Satirlar(Sorgu, "S2"))
        ' The total of 16 is S1's 13 rows plus S2's 3.
        Assert.Equal(16, db.Deger("SELECT COUNT(*) FROM STKMIZDEGER"))
        Assert.Equal("S1|12|3;S2|5|0", Satirlar("SELECT STKKOD,STKBAKIYE,STKBAKIYE2 FROM STKKART ORDER BY STKKOD"))
        Assert.Equal("S1|D1|OZ|5;S1|D2|OZ|7;S2|D1||5", Satirlar(Depo))

        ' With False as the third argument, a blank code raises an error instead of rebuilding
        ' every item.
        Dim hata = Assert.Throws(Of Exception)(Sub() m.Stok(" ", db.Sirket, False))
        Assert.Equal("Ürün Kodu Boş Olamaz ...", hata.Message)
    End Sub

    <Fact>
    Public Sub Cari_MizanBakiyeIrsaliyeVeSiparisToplamlari()
        Ekle("CARKART", "CARKOD,CARBAKIYE", {"C1", 9}, {"C2", 99})
        Const K = "CARHARCARKOD,CARHARTAR,CARHARGCFLAG,CARHARTUTAR,CARHARDOVKOD,CARHARDOVTUTAR,CARHARISTIPNO,CARHAROZELFIS"
        ' Flag 1 is debit, while flags 2 and 3 are credit. The 4 January row is a special voucher.
        Ekle("CARHAR", K, {"C1", #12/10/2023#, 1, 500, "USD", 20, 1, 0}, {"C1", #12/15/2023#, 2, 200, "USD", 8, 1, 0},
             {"C1", #1/3/2024#, 2, 50, "EUR", 2, 2, 0}, {"C1", #1/4/2024#, 1, 1000, "", 0, 2, 1}, {"C1", #1/5/2024#, 3, 30, "", 0, 2, 0})
        ' Open deliveries only (not invoiced, not cancelled); reserved orders, ordered minus cancelled.
        Ekle("IRSFIS", "IRSFISCARKOD,IRSFISGCFLAG,IRSFISFATFLAG,IRSFISIPTALFLAG,IRSFISGENTOPLAM",
             {"C1", 1, 0, 0, 300}, {"C1", 1, 1, 0, 400}, {"C1", 2, 0, 0, 150}, {"C1", 2, 0, 1, 99}, {"C2", 2, 0, 0, 40})
        ' Flag 1 orders minus flag 2 cancellations, reserved only: 1000−400 = 600, and the
        ' unreserved 77 is ignored.
        Ekle("SIPFIS", "SIPFISCARKOD,SIPFISGCFLAG,SIPFISAKFLAG,SIPFISREZERVFLAG,SIPFISGENTOPLAM",
             {"C1", 1, 1, 1, 1000}, {"C1", 1, 2, 1, 400}, {"C1", 1, 1, 0, 77}, {"C1", 2, 1, 1, 250})
        m.Cari("C1")
        ' Type 1 amounts, 2 currency amounts (a group summing to zero is left out), 3 counts, per month and operation type.
        Const Sorgu = "SELECT CARRAKTIP,CARYIL,CARAY,CARISLTIP,CARDOVKOD,CARBORC,CARALACAK FROM CARMIZDEGER WHERE CARKOD=@0 ORDER BY CARRAKTIP,CARYIL,CARAY,CARISLTIP,CARDOVKOD"
        ' January operation 2 shows debit 1000, which is the special voucher kept in the mizan,
        ' and credit 80 = 50+30. Its no-currency group sums to 0 and is dropped from type 2.
        Assert.Equal("1|2023|12|1||500|200;1|2024|1|2||1000|80;2|2023|12|1|USD|20|8;2|2024|1|2|EUR|0|2;3|2023|12|1||1|1;3|2024|1|2||1|2",
                     Satirlar(Sorgu, "C1"))
        ' The balance skips the special voucher and subtracts flag 3; the credit total counts flag 2 only.
        Const Kart = "SELECT CARKOD,CARBAKIYE,CARBORCTOP,CARALACAKTOP,CARGIRIRSTOP,CARCIKIRSTOP,CARGIRSIPTOPTUT,CARCIKSIPTOPTUT FROM CARKART ORDER BY CARKOD"
        ' The balance is 500−200−50−30 = 220, without the 1000, and the credit total is 200+50.
        ' Incoming deliveries are 300 (the invoiced 400 is excluded) and outgoing are 150 (the
        ' cancelled 99 is excluded). C2 is untouched in single mode.
        Assert.Equal("C1|220|500|250|300|150|600|250;C2|99|0|0|0|0|0|0", Satirlar(Kart))

        ' Bulk mode keeps the zero-sum currency group, zeroes an account without movements and gives each account its own deliveries and orders.
        m.Cari(" ")
        ' The zero-sum January group now appears as 0|0.
        Assert.Equal("2|2023|12|1|USD|20|8;2|2024|1|2||0|0;2|2024|1|2|EUR|0|2",
                     Satirlar(Sorgu.Replace("WHERE", "WHERE CARRAKTIP=2 AND"), "C1"))
        ' C2 has no movements, so its balance becomes 0, yet it still gets its own open outgoing
        ' delivery of 40.
        Assert.Equal("C1|220|500|250|300|150|600|250;C2|0|0|0|0|40|0|0", Satirlar(Kart))

        ' The same blank-code rule applies as for Stok.
        Dim hata = Assert.Throws(Of Exception)(Sub() m.Cari("", db.Sirket, False))
        Assert.Equal("Cari Kod Boş Olamaz ...", hata.Message)
    End Sub

    <Fact>
    Public Sub Muhasebe_HerKirilimKendiAltHesaplariniToplar()
        Ekle("MUHMIZDEGER", "MUHKOD,MUHYIL,MUHAY,MUHRAKTIP,MUHDOVKOD,MUHBORC,MUHALACAK", {"100", 2020, 1, 1, "", 1, 1}, {"101", 2020, 1, 1, "", 1, 1})
        ' Type 1 is debit and type 2 is credit, and codes nest by space-separated levels.
        Ekle("MUHHAR", "MUHHARMUHKOD,MUHHARTAR,MUHHARBATIPI,MUHHARTUTAR,MUHHARDOVKOD,MUHHARDOVTUTAR",
             {"100 01 001", #12/10/2023#, 1, 500, "USD", 20}, {"100 01 002", #12/12/2023#, 2, 200, "", 0},
             {"100 02 001", #1/5/2024#, 2, 300, "EUR", 10}, {"101 01 001", #12/5/2023#, 1, 999, "", 0})
        ' Only the levels on this code's path are rebuilt: 100, 100 01 and 100 01 001. 100 02 001
        ' counts under 100 (January credit 300, EUR 10), yet no 100 02 row appears. The 2020 row
        ' of 100 is removed while 101's stays.
        m.Muhasebe("100 01 001")
        ' Type 1 in local amounts, type 2 in currency amounts per currency; the other main account keeps its rows.
        Assert.Equal("100|1|2023|12||500|200;100|1|2024|1||0|300;100|2|2023|12|USD|20|0;100|2|2024|1|EUR|0|10;" &
                     "100 01|1|2023|12||500|200;100 01|2|2023|12|USD|20|0;" &
                     "100 01 001|1|2023|12||500|0;100 01 001|2|2023|12|USD|20|0;101|1|2020|1||1|1",
                     Satirlar("SELECT MUHKOD,MUHRAKTIP,MUHYIL,MUHAY,MUHDOVKOD,MUHBORC,MUHALACAK FROM MUHMIZDEGER ORDER BY MUHKOD,MUHRAKTIP,MUHYIL,MUHAY"))
    End Sub

    <Fact>
    Public Sub SiparisTakipNo_TeslimVeKalanMiktarlarFisTeslimBayragi()
        ' The order's delivered flag starts at 0.
        Ekle("SIPFIS", "SIPFISREFNO,SIPFISTESLIMFLAG", {1, 0})
        Const K = "SIPHARREFNO,SIPHARSIRANO,SIPHARAKFLAG,SIPHARTAKIPNO,SIPHARTAR,SIPHARMIKTAR,SIPHARMIKTAR2,SIPHARMIKTAR3"
        ' Order lines have AKFLAG 1 (ref 1) and deliveries have AKFLAG 2 (refs 5 and 6); they are
        ' matched by tracking number.
        Ekle("SIPHAR", K, {1, 1, 1, "T1", #1/1/2024#, 10, 0, 5}, {1, 2, 1, "T2", #1/1/2024#, 10, 2, Nothing},
             {5, 1, 2, "T1", #2/1/2024#, 4, Nothing, 6}, {5, 2, 2, "T1", #2/10/2024#, 3, Nothing, Nothing},
             {6, 1, 2, "T2", #3/1/2024#, 9, 2, Nothing})
        Const Satir = "SELECT SIPHARTAKIPNO,SIPHARTESMIKTAR,SIPHARTESMIKTAR2,SIPHARTESMIKTAR3,SIPHARKALMIKTAR,SIPHARKALMIKTAR2,SIPHARKALMIKTAR3,SIPHARKALMIKTAR4,SIPHARTESFLAG,SIPHARTESSONTAR FROM SIPHAR WHERE SIPHARAKFLAG=1 ORDER BY SIPHARSIRANO"
        Const Fis = "SELECT SIPFISTESLIMFLAG FROM SIPFIS"
        ' Ordered 10 and 5, delivered 7 and 6: 3 left, the third quantity goes below zero. T2 is not touched.
        m.Siparis("T1")
        ' T1 was delivered 4+3 = 7 with third quantity 6, leaving 10−7 = 3 and 5−6 = −1. The last
        ' date is 10 February. T2 stays zero with a NULL date.
        Assert.Equal("T1|7|0|6|3|0|-1|0|0|2024-02-10;T2|0|0|0|0|0|0|0|0|", Satirlar(Satir))
        Assert.Equal(0, db.Deger(Fis))
        ' With a second quantity it decides: 9 of 10 delivered but 2 of 2 closes the line.
        m.Siparis("T2")
        ' 10−9 would leave 1, but delivering 2 of 2 in the second quantity closes the line and
        ' every remaining quantity reads 0.
        Assert.Equal("T2|9|2|0|0|0|0|0|1|2024-03-01", Satirlar(Satir).Split(";"c)(1))
        Assert.Equal(0, db.Deger(Fis))
        ' Over-delivery closes T1 (12 of 10); now every line of the order is closed and so is the order.
        Ekle("SIPHAR", K, {7, 1, 2, "T1", #3/5/2024#, 5, Nothing, Nothing})
        m.Siparis("T1")
        ' 4+3+5 = 12, so the remainder is −2 and is not clamped.
        Assert.Equal("T1|12|0|6|-2|0|-1|0|1|2024-03-05", Satirlar(Satir).Split(";"c)(0))
        Assert.Equal(1, db.Deger(Fis))
        ' The four delivery rows keep TESFLAG 0; only order lines are flagged.
        Assert.Equal(4, db.Deger("SELECT COUNT(*) FROM SIPHAR WHERE SIPHARAKFLAG=2 AND SIPHARTESFLAG=0"))
    End Sub

    <Fact>
    Public Sub SiparisRefNo_FisinButunSatirlariFisBayragiDegismez()
        Ekle("SIPFIS", "SIPFISREFNO,SIPFISTESLIMFLAG", {1, 1})
        Ekle("SIPHAR", "SIPHARREFNO,SIPHARSIRANO,SIPHARAKFLAG,SIPHARTAKIPNO,SIPHARTAR,SIPHARMIKTAR",
             {1, 1, 1, "T1", #1/1/2024#, 10}, {1, 2, 1, "T2", #1/1/2024#, 8}, {2, 3, 1, "T3", #1/1/2024#, 5},
             {5, 1, 2, "T1", #2/1/2024#, 10}, {5, 2, 2, "T3", #2/3/2024#, 1})
        ' The integer overload rebuilds every line of order ref 1, whatever its tracking number.
        m.Siparis(1)
        ' T1 delivered in full; T2 has no delivery (its date falls back to day 0); T3 belongs to another order.
        Assert.Equal("T1|10|0|1|2024-02-01;T2|0|8|0|1900-01-01;T3|0|0|0|",
                     Satirlar("SELECT SIPHARTAKIPNO,SIPHARTESMIKTAR,SIPHARKALMIKTAR,SIPHARTESFLAG,SIPHARTESSONTAR FROM SIPHAR WHERE SIPHARAKFLAG=1 ORDER BY SIPHARSIRANO"))
        ' This overload leaves the order flag at 1 even though T2 is still open. The 1900-01-01
        ' date is SQL Server's datetime zero.
        Assert.Equal(1, db.Deger("SELECT SIPFISTESLIMFLAG FROM SIPFIS"))
        ' Errors come back as a plain Exception carrying the server's message.
        Dim hata = Assert.Throws(Of Exception)(Sub() m.Siparis(1, "YOKSIRKET"))
        Assert.Contains("SIPHAR", hata.Message)
    End Sub

    <Fact>
    Public Sub Kasa_IslemTipineGoreMizanVeKasaToplamlari()
        ' The 9 and 99 values show what gets rewritten. K1's 2020 mizan row is removed.
        Ekle("KASAKART", "KASKOD,KASBORCTOP,KASALACAKTOP,KASBAKIYE", {"K1", 9, 9, 9}, {"K2", 99, 99, 99}, {"K3", 99, 99, 99})
        Ekle("KASMIZDEGER", "KASKOD,KASYIL,KASAY,KASRAKTIP,KASBORC,KASALACAK", {"K1", 2020, 1, 1, 1, 1})
        Ekle("KASAHAR", "KASHARKASKOD,KASHARTAR,KASHARGCFLAG,KASHARTUTAR,KASHARDOVKOD,KASHARDOVTUTAR,KASHARISTIPNO",
             {"K1", #12/10/2023#, 1, 800, "USD", 30, 1}, {"K1", #12/20/2023#, 2, 300, "USD", 10, 1},
             {"K1", #1/5/2024#, 2, 100, "", 0, 2}, {"K1", #1/7/2024#, 1, 0, "", 0, 3}, {"K2", #12/1/2023#, 1, 500, "", 0, 1})
        ' Type 1 gives 800/300 for December operation 1 and 0/100 for January operation 2. Type 2
        ' gives USD 30/10. Type 3 counts 1/1 and 0/1.
        m.Kasa("K1")
        ' Groups whose amount sums to zero (type 3 of operation 3, the currency group of operation 2) are left out.
        Assert.Equal("1|2023|12|1||800|300;1|2024|1|2||0|100;2|2023|12|1|USD|30|10;3|2023|12|1||1|1;3|2024|1|2||0|1",
                     Satirlar("SELECT KASRAKTIP,KASYIL,KASAY,KASILTIP,KASDOVKOD,KASBORC,KASALACAK FROM KASMIZDEGER WHERE KASKOD=@0 ORDER BY KASRAKTIP,KASYIL,KASAY,KASILTIP", "K1"))
        ' A box without movements ends at zero.
        m.Kasa("K3", db.Sirket)
        ' K1 has credit 300+100 = 400 and balance 800−400 = 400. K2 is untouched and K3 is zeroed.
        Assert.Equal("K1|800|400|400;K2|99|99|99;K3|0|0|0", Satirlar("SELECT KASKOD,KASBORCTOP,KASALACAKTOP,KASBAKIYE FROM KASAKART ORDER BY KASKOD"))
    End Sub

    <Fact>
    Public Sub KasaVeBanka_BaskaSirketinKartlari()
        ' A fresh random name keeps each run's database separate.
        Dim diger = "DIGER" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Veritabani.Calistir("master", "CREATE DATABASE " & diger)
        Veritabani.Betik(diger, "stubs/SqlServer/eta/sirket.sql")
        Ekle(diger & "..KASAKART", "KASKOD", {"K1"})
        Ekle(diger & "..KASAHAR", "KASHARKASKOD,KASHARTAR,KASHARGCFLAG,KASHARTUTAR,KASHARISTIPNO", {"K1", #1/5/2024#, 1, 70, 1})
        Ekle(diger & "..BANKHESAP", "BANHESKOD", {"B1"})
        Ekle(diger & "..BANKAHAR", "BANHARHESKOD,BANHARTAR,BANHARGCFLAG,BANHARTUTAR,BANHARISTIPNO", {"B1", #1/5/2024#, 2, 40, 1})
        ' The balances of another company's cards are written there, not in the connection's company.
        m.Kasa("K1", diger)
        ' Banka is called without a company and follows Islemler.SirketName.
        Islemler.SirketName = diger
        m.Banka("B1")
        ' Each card gets two mizan rows, an amount row and a count row, and no currency row
        ' because no currency was given.
        Assert.Equal("K1|70|0|70;2", Satirlar("SELECT KASKOD,KASBORCTOP,KASALACAKTOP,KASBAKIYE FROM " & diger & "..KASAKART") & ";" & Satirlar("SELECT COUNT(*) FROM " & diger & "..KASMIZDEGER"))
        Assert.Equal("B1|0|40|-40;2", Satirlar("SELECT BANHESKOD,BANHESBORCTOP,BANHESALACAKTOP,BANHESBAKIYE FROM " & diger & "..BANKHESAP") & ";" & Satirlar("SELECT COUNT(*) FROM " & diger & "..BANKHESMIZDEGER"))
        ' The connection's own company gets no rows.
        Assert.Equal("0|0", Satirlar("SELECT (SELECT COUNT(*) FROM " & db.Sirket & "..KASMIZDEGER),(SELECT COUNT(*) FROM " & db.Sirket & "..BANKHESMIZDEGER)"))
    End Sub

    <Fact>
    Public Sub Banka_IslemTipineGoreMizanVeHesapToplamlari()
        Ekle("BANKHESAP", "BANHESKOD,BANHESBORCTOP,BANHESALACAKTOP,BANHESBAKIYE", {"B1", 9, 9, 9}, {"B2", 99, 99, 99}, {"B3", 99, 99, 99})
        Ekle("BANKHESMIZDEGER", "BANHESKOD,BANHESYIL,BANHESAY,BANHESRAKTIP,BANHESBORC,BANHESALACAK", {"B1", 2020, 1, 1, 1, 1})
        Ekle("BANKAHAR", "BANHARHESKOD,BANHARTAR,BANHARGCFLAG,BANHARTUTAR,BANHARDOVKOD,BANHARDOVTUTAR,BANHARISTIPNO",
             {"B1", #12/10/2023#, 1, 1000, "EUR", 40, 1}, {"B1", #1/20/2024#, 2, 250, "EUR", 10, 1},
             {"B1", #1/21/2024#, 2, 50, "USD", 2, 1}, {"B1", #1/22/2024#, 1, 0, "", 0, 2}, {"B2", #12/1/2023#, 1, 500, "", 0, 1})
        ' Type 1 January credit is 250+50 = 300. Type 2 splits EUR 10 and USD 2. Operation 2 has a
        ' zero amount and is dropped from every type.
        m.Banka("B1")
        Assert.Equal("1|2023|12|1||1000|0;1|2024|1|1||0|300;2|2023|12|1|EUR|40|0;2|2024|1|1|EUR|0|10;2|2024|1|1|USD|0|2;3|2023|12|1||1|0;3|2024|1|1||0|2",
                     Satirlar("SELECT BANHESRAKTIP,BANHESYIL,BANHESAY,BANHESILTIP,BANHESDOVKOD,BANHESBORC,BANHESALACAK FROM BANKHESMIZDEGER WHERE BANHESKOD=@0 ORDER BY BANHESRAKTIP,BANHESYIL,BANHESAY,BANHESILTIP,BANHESDOVKOD", "B1"))
        m.Banka("B3")
        ' B1 is 1000−300 = 700, B3 is zeroed and B2 is untouched.
        Assert.Equal("B1|1000|300|700;B2|99|99|99;B3|0|0|0", Satirlar("SELECT BANHESKOD,BANHESBORCTOP,BANHESALACAKTOP,BANHESBAKIYE FROM BANKHESAP ORDER BY BANHESKOD"))
    End Sub

End Class
