Imports System.Globalization
Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models

''' <summary>
''' Each test runs ManageIrsaliye against its own Veritabani. The constructor seeds note type 301 in
''' the company and master databases, plus the document counter that the numbered tests draw from.
''' </summary>
Public Class ManageIrsaliyeTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test starts from this freshly seeded database,
    ''' and Dispose releases it afterwards.
    ''' </summary>
    Private ReadOnly db As New Veritabani

    Public Sub New()
        ' Type 301: a sales note (out) with document series 3 and stock voucher type 51.
        db.Yaz("INSERT INTO IRSFISTIP(IRSFTNO, IRSFTKOD, IRSFTEVRAKNO, IRSFTSTKFTNO) VALUES (@0, @1, @2, @3)", 301, "SEV", 3, 51)
        ' The master row gives type 301 flag 2 and KAYONC 1, both of which appear on the saved
        ' note. It also sets IRSGENFTSTK 1, which type 303 below leaves unset, and type 303 gets
        ' no stock voucher.
        db.Yaz("INSERT INTO " & db.Master & "..IRSGENFISTIP(IRSGENFTNO, IRSGENFTTIP, IRSGENFTKAYONC, IRSGENFTIADE, IRSGENFTSTK) VALUES (@0, @1, @2, @3, @4)", 301, 2, 1, 0, 1)
        ' Series 3 matches IRSFTEVRAKNO of the note types. Prefix I, next number 12 and width 3
        ' give the first document number I012, after which EVRNO reads 13.
        db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (@0, @1, @2, @3, @4)", 6, 3, "I", 12, 3)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Each row becomes its values joined by ":". Decimals print invariantly with at most four
    ''' decimals (13.16, or 200 for 200.00), and DBNull prints as empty, so "1:10:10:0:0:" ends in a
    ''' null currency code.
    ''' </summary>
    Private Function Satirlar(sql As String, ParamArray p As Object()) As String()
        Return db.Oku(sql, p).AsEnumerable().Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", CultureInfo.InvariantCulture), CStr(If(IsDBNull(v), "", v)))))).ToArray()
    End Function

    ''' <summary>
    ''' Saves one note and returns "RefNo:StkRefNo:EvrakNo1"; Single throws unless exactly one
    ''' result comes back. The 4 passed here shows up as IRSFISSEVNO on the stored note.
    ''' </summary>
    Private Function Kaydet(f As ModelIrsaliyeGrup.IRSFIS) As String
        Dim r = New ManageIrsaliye(db.Command, db.Master, "AYSE", 4).CreateIrsaliye(db.Sirket, New List(Of ModelIrsaliyeGrup.IRSFIS) From {f}).Single()
        Return $"{r.RefNo}:{r.StkRefNo}:{r.EvrakNo1}"
    End Function

    ''' <summary>
    ''' Builds a type 301 note for customer C1 whose lines without their own depot take main depot
    ''' D1. The totals list starts empty.
    ''' </summary>
    Private Shared Function Fis(ParamArray satirlar As ModelIrsaliyeGrup.IRSHAR()) As ModelIrsaliyeGrup.IRSFIS
        Return New ModelIrsaliyeGrup.IRSFIS With {.IRSFISTIPI = 301, .IRSFISTAR = #5/20/2024#, .IRSFISCARKOD = "C1", .IRSFISANADEPO = "D1",
            .IRSHAREKET = satirlar.ToList(), .IRSTOPLAM = New List(Of ModelIrsaliyeGrup.IRSFISTOPLAM)}
    End Function

    ''' <summary>
    ''' Counts seven tables in one row, in the listed order, so "1:2:33:2:1:1:1" reads IRSFIS 1,
    ''' IRSHAR 2, IRSFISTOPLAM 33, TIRSHARTOPLAM 2, STKFIS 1, STKHAR 1 and ACIKLAMALAR 1.
    ''' </summary>
    Private Function Sayilar() As String
        Return Satirlar("SELECT " & String.Join(", ", {"IRSFIS", "IRSHAR", "IRSFISTOPLAM", "TIRSHARTOPLAM", "STKFIS", "STKHAR", "ACIKLAMALAR"}.Select(Function(t) "(SELECT COUNT(*) FROM " & t & ")"))).Single()
    End Function

    <Fact>
    Public Sub CreateIrsaliye_SatirlarToplamlarStokFisiYenidenKayitVeSilme()
        ' Line a carries a 10 % line discount (100 down to a VAT base of 90, VAT 18 at 20 %), a
        ' EUR amount of 20 and two packaging units, so it feeds the discount, VAT, currency and
        ' packaging rows checked below.
        Dim a As New ModelIrsaliyeGrup.IRSHAR With {.IRSHARSTKKOD = "A", .IRSHARKODTIP = 1, .IRSHARMIKTAR = 5, .IRSHARTUTAR = 100, .IRSHARISKYUZ1 = 10, .IRSHARISKYTUT1 = 10,
            .IRSHARKDVYUZ = 20, .IRSHARKDVMATRAH = 90, .IRSHARKDVTUTAR = 18, .IRSHARDOVKOD = "EUR", .IRSHARDOVTUTAR = 20, .IRSHARAMBALAJ = "Kasa", .IRSHARAMBALAJMIK = 2}
        Dim b As New ModelIrsaliyeGrup.IRSHAR With {.IRSHARSTKKOD = "B", .IRSHARKODTIP = 1, .IRSHARMIKTAR = 3, .IRSHARTUTAR = 60, .IRSHARKDVYUZ = 10, .IRSHARKDVMATRAH = 60, .IRSHARKDVTUTAR = 6, .IRSHARDEPOKOD = "D2"}
        ' With IRSHARKODTIP 2, h reaches the note and its totals but not the stock voucher. Line b
        ' differs from a by its own depot D2 and its 10 % rate.
        Dim h As New ModelIrsaliyeGrup.IRSHAR With {.IRSHARSTKKOD = "H1", .IRSHARKODTIP = 2, .IRSHARMIKTAR = 1, .IRSHARTUTAR = 40, .IRSHARKDVYUZ = 20, .IRSHARKDVMATRAH = 40, .IRSHARKDVTUTAR = 8}
        Dim f = Fis(a, b, h)
        With f
            ' The header sums agree with the lines: 100 + 60 + 40 = 200, base 200 - 10 - 25 = 165,
            ' and VAT 18 + 6 + 8 = 32.
            .IRSFISMALTOP = 200 : .IRSFISKALINDYTOP = 10 : .IRSFISGENINDTOP = 25 : .IRSFISKDVMATRAHI = 165 : .IRSFISKDVTUTARI = 32
            .IRSACIKLAMALAR = New List(Of ModelAciklamalarGrup.ACIKLAMALAR) From {New ModelAciklamalarGrup.ACIKLAMALAR With {.ACIKMODUL = 6, .ACIKKONU = 1, .ACIKITEMNO = 1, .ACIKDETAY = "Kapıda teslim"}}
        End With
        Assert.Equal("1:1:I012", Kaydet(f))
        Assert.Equal({"1:I012:2:1:6:4:1"}, Satirlar("SELECT IRSFISREFNO, IRSFISEVRAKNO1, IRSFISGCFLAG, IRSFISKAYONC, IRSFISKAYNAK, IRSFISSEVNO, IRSFISSTKREFNO FROM IRSFIS"))
        ' Lines are numbered in list order and take the header's type, flag, reference and
        ' customer. Line h, with no depot, gets D1.
        Assert.Equal({"1:A:D1:301:2:1:C1", "2:B:D2:301:2:1:C1", "3:H1:D1:301:2:1:C1"}, Satirlar("SELECT IRSHARSIRANO, IRSHARSTKKOD, IRSHARDEPOKOD, IRSHARTIPI, IRSHARGCFLAG, IRSHARREFNO, IRSHARCARKOD FROM IRSHAR ORDER BY 1"))
        ' Discount slot 1, general discount (25 / (200 - 10) = 13.16 %), VAT per rate, currency after the line discount (20 - 10 %).
        Assert.Equal({"1:10:10:0:0:", "31:25:190:13.16:0:", "101:26:130:0:20:", "102:6:60:0:10:", "201:18:0:0:0:EUR"},
                     Satirlar("SELECT IFTKONU, IFTTUTAR, IFTMATRAH, IFTORAN, IFTKDVORAN, IFTDOVKOD FROM IRSFISTOPLAM WHERE IFTKONU<32 OR IFTKONU BETWEEN 100 AND 300 ORDER BY 1"))
        ' All 34 totals rows, not only the five read above, carry reference 1, flag 2 and document
        ' I012. The 20 % row there sums a and h (18 + 8 = 26 on 90 + 40 = 130).
        Assert.Equal(34, CInt(db.Deger("SELECT COUNT(*) FROM IRSFISTOPLAM WHERE IFTREFNO=@0 AND IFTGCFLAG=@1 AND IFTEVRAKNO1=@2", 1, 2, "I012")))
        ' Packaging rows of line 1, keyed by its line number and stock code.
        Assert.Equal({"1:İrsaliye(1):0:Kasa:0", "2:İrsaliye(2):2::0"}, Satirlar("SELECT IHTKONU, IHTBASLIK, IHTSAYI1, IHTACIKLAMA1, IHTIADEFLAG FROM TIRSHARTOPLAM WHERE IHTREFNO=@0 AND IHTTIPI=@0 AND IHTKARTKOD=@1 AND IHTDOVTUTAR=@2 ORDER BY 1", 1, "A", 20))
        ' Only line a has packaging, so b and h add no rows.
        Assert.Equal(2, CInt(db.Deger("SELECT COUNT(*) FROM TIRSHARTOPLAM")))
        ' The stock voucher takes the stock lines only, under the stock voucher type.
        Assert.Equal({"1:51:2:6:I012:C1:D1:200:165"}, Satirlar("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISKAYNAK, STKFISEVRAKNO1, STKFISCARKOD, STKFISANADEPO, STKFISTOPKTUT, STKFISTOPNTUT FROM STKFIS"))
        ' Lines a and b are copied with their own depots and quantities under type 51; h is
        ' absent.
        Assert.Equal({"1:A:D1:5:51:2", "2:B:D2:3:51:2"}, Satirlar("SELECT STKHARSIRANO, STKHARSTKKOD, STKHARANADEPO, STKHARMIKTAR, STKHARTIPI, STKHARGCFLAG FROM STKHAR WHERE STKHARREFNO=@0 ORDER BY 1", 1))
        Assert.Equal({"6:1:Kapıda teslim"}, Satirlar("SELECT ACIKMODUL, ACIKREFNO, ACIKDETAY FROM ACIKLAMALAR"))
        ' Next numbers: the note's counter one on, the stock counter two on (the converter stores its number + 1 through the adding overload).
        Assert.Equal({"1:3", "6:2"}, Satirlar("SELECT HARREFMODUL, HARREFDEGER FROM HARREFNO ORDER BY 1"))
        ' One document number was taken, so the counter moved from 12 to 13.
        Assert.Equal({"13"}, Satirlar("SELECT EVRNO FROM EVRAKNO"))
        ' There is one log row each for modules 1 and 6, both pointing at reference 1.
        Assert.Equal({"1:1", "6:1"}, Satirlar("SELECT SIRLOGMODUL, SIRLOGKYTREFNO FROM SIRKETLOG ORDER BY 1"))

        ' Saving again, as a caller does: with the stored stock voucher number and a fresh list of totals.
        f.IRSFISSTKREFNO = 1
        f.IRSTOPLAM = New List(Of ModelIrsaliyeGrup.IRSFISTOPLAM)
        ' With IRSACIKLAMALAR set to Nothing, the stored text is kept, as the ACIKLAMALAR count of
        ' 1 further down shows.
        f.IRSACIKLAMALAR = Nothing
        ' Dropping b and changing a's quantity checks that the stored lines, totals and stock
        ' lines follow the new list.
        f.IRSHAREKET.Remove(b)
        a.IRSHARMIKTAR = 7
        ' The reference and document number stay the same, but there is a new stock voucher number
        ' 3, the value HARREFNO held for module 1 after the first save.
        Assert.Equal("1:3:I012", Kaydet(f))
        Assert.Equal({"1:3"}, Satirlar("SELECT IRSFISREFNO, IRSFISSTKREFNO FROM IRSFIS"))
        ' The old voucher's lines are gone; only a remains, under voucher 3 with quantity 7.
        Assert.Equal({"3:A:7"}, Satirlar("SELECT STKHARREFNO, STKHARSTKKOD, STKHARMIKTAR FROM STKHAR"))
        ' Row 102 goes with b, the only 10 % line. Rows 1, 101 and 201 keep their values because
        ' the amounts on a and h did not change.
        Assert.Equal({"1:10:10", "101:26:130", "201:18:0"}, Satirlar("SELECT IFTKONU, IFTTUTAR, IFTMATRAH FROM IRSFISTOPLAM WHERE IFTKONU IN (1, 101, 102, 201) ORDER BY 1"))
        ' There is one totals row fewer (34 down to 33), the same two packaging rows, one stock
        ' voucher with one line, and the text is kept.
        Assert.Equal("1:2:33:2:1:1:1", Sayilar())
        ' Saving a note that already has a number takes no new document number.
        Assert.Equal({"13"}, Satirlar("SELECT EVRNO FROM EVRAKNO"))

        ' Deleting the note leaves its stock voucher and texts.
        Dim m As New ManageIrsaliye(db.Command, db.Master, "AYSE", 4)
        m.DeleteIrsaliye(1)
        ' Only the note's own tables are emptied; the stock voucher, its line and the text remain.
        Assert.Equal("0:0:0:0:1:1:1", Sayilar())
    End Sub

    <Fact>
    Public Sub CreateIrsaliye_IadeFisininAmbalajSatirlari()
        ' Type 302 is a return note.
        db.Yaz("INSERT INTO IRSFISTIP(IRSFTNO, IRSFTEVRAKNO) VALUES (@0, @1)", 302, 3)
        ' Type 302 sets IRSGENFTIADE 1.
        db.Yaz("INSERT INTO " & db.Master & "..IRSGENFISTIP(IRSGENFTNO, IRSGENFTTIP, IRSGENFTIADE) VALUES (@0, @1, @2)", 302, 1, 1)
        Dim f = Fis(New ModelIrsaliyeGrup.IRSHAR With {.IRSHARSTKKOD = "A", .IRSHARMIKTAR = 1, .IRSHARAMBALAJ = "Kasa", .IRSHARAMBALAJMIK = 1})
        f.IRSFISTIPI = 302
        Kaydet(f)
        ' Both packaging rows of the return note carry IHTIADEFLAG 1, against 0 for type 301 in
        ' the first test.
        Assert.Equal({"1:1", "2:1"}, Satirlar("SELECT IHTKONU, IHTIADEFLAG FROM TIRSHARTOPLAM ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub CreateIrsaliye_StokFisiYalnizStokSatiriVeStokluTipte()
        Dim a As New ModelIrsaliyeGrup.IRSHAR With {.IRSHARSTKKOD = "A", .IRSHARKODTIP = 1, .IRSHARMIKTAR = 1}
        Dim f = Fis(a)
        Assert.Equal("1:1:I012", Kaydet(f))
        ' Saved again with the line as a service: the old stock voucher goes, and its number with it.
        f.IRSFISSTKREFNO = 1 : f.IRSTOPLAM = New List(Of ModelIrsaliyeGrup.IRSFISTOPLAM) : a.IRSHARKODTIP = 2
        ' The stock reference is 0 in the result and on the header, while the reference and
        ' document number are unchanged.
        Assert.Equal("1:0:I012", Kaydet(f))
        Assert.Equal({"0"}, Satirlar("SELECT IRSFISSTKREFNO FROM IRSFIS"))
        ' Type 303 makes no stock voucher, not even for a stock line.
        db.Yaz("INSERT INTO IRSFISTIP(IRSFTNO, IRSFTEVRAKNO) VALUES (@0, @1)", 303, 3)
        ' Type 303 has no IRSGENFTSTK value.
        db.Yaz("INSERT INTO " & db.Master & "..IRSGENFISTIP(IRSGENFTNO, IRSGENFTTIP) VALUES (@0, @1)", 303, 2)
        Dim g = Fis(New ModelIrsaliyeGrup.IRSHAR With {.IRSHARSTKKOD = "A", .IRSHARKODTIP = 1, .IRSHARMIKTAR = 1})
        g.IRSFISTIPI = 303
        ' The second note gets reference 2 and, from the shared series 3 counter now standing at
        ' 13, document I013.
        Assert.Equal("2:0:I013", Kaydet(g))
        ' The first note's voucher was already removed by its re-save, and type 303 adds none, so
        ' STKFIS is empty.
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM STKFIS")))
    End Sub

    <Fact>
    Public Sub SelectIrsFisToplam_MetinlerStoksuzVeTipsizFis()
        Dim f = Fis()
        With f
            ' IRSFISKAYNAK 9 is stored as given, whereas the first test's note stored 6. The other
            ' fields are texts read back through SelectIrsFisToplam.
            .IRSFISKAYNAK = 9 : .IRSFISTASUNVAN = "Aras" : .IRSFISVERKIMTIP = 2 : .IRSFISFATADRNO = 3 : .IRSFISARACPLAKA = "34 ABC 12"
            .IRSFISFATADRIL = "Ankara" : .IRSFISADRSEVKYETKILI = "Veli" : .IRSFISEPOSTA = "a@b.c" : .IRSFISGONDERIMSEKLI = "2" : .IRSFISADRTARIH = #6/20/2024#
        End With
        ' No stock line: no stock voucher.
        Assert.Equal("1:0:I012", Kaydet(f))
        Assert.Equal({"9:0"}, Satirlar("SELECT IRSFISKAYNAK, IRSFISSTKREFNO FROM IRSFIS"))
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM STKFIS")))
        Dim m As New ManageIrsaliye(db.Command, db.Master, "AYSE", 4)
        Dim r = m.SelectIrsFisToplam(1)
        Assert.Equal({"Aras", "2", "3", "34 ABC 12", "Ankara", "Veli", "a@b.c", "", "20.06.2024", "2", ""},
                     {r.TasUnvan, r.KimlikTip, CStr(r.AdrTipNo), r.AracPlaka, r.AdrFatIl, r.AdrYetkili, r.Eposta, r.SurucuAdi, r.AdrTarih.ToString("dd.MM.yyyy"), r.EGonderimSekli, r.AdrFatPosta})
        ' The sending method is stored as a number.
        Assert.Equal(2, CInt(db.Deger("SELECT IFTTAMSAYI1 FROM IRSFISTOPLAM WHERE IFTKONU=@0", 6754)))
        ' A reference with no note yields an object holding defaults (0 and empty strings) rather
        ' than Nothing or an exception.
        Dim bos = m.SelectIrsFisToplam(2)
        Assert.Equal({"0", "", ""}, {CStr(bos.AdrTipNo), bos.TasUnvan, bos.KimlikTip})
        ' A note without a type stops before anything is written.
        f.IRSFISTIPI = 0
        ' The message is checked with StartsWith, so text after the prefix may vary.
        Assert.StartsWith("İrsaliye Fiş Tipi Belirtiniz ...", Assert.Throws(Of Exception)(Function() Kaydet(f)).Message)
        ' Only the note saved earlier remains.
        Assert.Equal(1, CInt(db.Deger("SELECT COUNT(*) FROM IRSFIS")))
    End Sub

End Class
