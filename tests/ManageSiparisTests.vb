Imports System.Globalization
Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Enums.Eta

''' <summary>
''' Tests the order manager against a fresh database per test. The constructor seeds order voucher
''' types into the company and master tables, plus document-number series and the tracking-series
''' constants. Each test builds headers and lines with Fis and Satir, saves them through the
''' ManageSiparis that Yeni returns, and compares rows that Satirlar flattens into colon-joined
''' strings. Dispose also clears the shared Islemler.Config list, so that a licence config added by
''' one test does not carry into the next.
''' </summary>
Public Class ManageSiparisTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so every test starts from exactly the rows the
    ''' constructor seeds.
    ''' </summary>
    Private ReadOnly db As New Veritabani

    Public Sub New()
        ' Types 201 (purchase, open), 203 (sale, open), 204 (sale, closing), 205 (not approved).
        For Each t In {({201, 1, 1, 1}), ({203, 1, 2, 1}), ({204, 1, 2, 2}), ({205, 0, 2, 2})}
            ' Parameters map @0=17 (module), @1=type, @2=code and description, @3=approval,
            ' @4=document series 4, @5=empty string, @6=0 for all remaining flags; type 205 has
            ' approval 0, which is why GetFisTipList never returns it.
            db.Yaz("INSERT INTO SIPFISTIP(SIPFTMODUL, SIPFTNO, SIPFTKOD, SIPFTACIKLAMA, SIPFTONAY, SIPFTEVRAKNO, SIPFTDIZDOS, SIPFTIRSFTNO, SIPFTFATFTNO, SIPFTKDVDAHIL, SIPFTMAXSATIR," &
                   " SIPFTOTVFLAG, SIPFTKDVOTVBLOKAJ, SIPFTREZERVAYIR, SIPFTTESLIMKARSILA, SIPFTKESINSIP, SIPFTKAPALISIP, SIPFTEEVRAKNO) VALUES (@0, @1, @2, @2, @3, @4, @5, @6, @6, @6, @6, @6, @6, @6, @6, @6, @6, @6)", 17, t(0), "T" & t(0), t(1), 4, "", 0)
            ' The master row's KAYONC of 2 is what the saved header and lines later carry as
            ' SIPFISKAYONC.
            db.Yaz("INSERT INTO " & db.Master & "..SIPGENFISTIP(SIPGENFTNO, SIPGENFTTIP, SIPGENFTACKAPA, SIPGENFTKAYONC) VALUES (@0, @1, @2, @3)", t(0), t(2), t(3), 2)
        Next
        ' Document numbers from series 4; tracking numbers: purchases series 5 (SABITLER), sales series 6 (TSABITLER).
        For Each e In {({4, "S", 7, 4}), ({5, "T", 100, 5}), ({6, "K", 1, 3})}
            ' Each array is series, prefix, next number and digit width: series 4 gives S0007,
            ' series 5 gives T00100 and series 6 gives K001.
            db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (@0, @1, @2, @3, @4)", 17, e(0), e(1), e(2), e(3))
        Next
        ' Topic 8 in SABITLER names series 5; topic 9 in TSABITLER names series 6; Takip reads
        ' these to pick a tracking series.
        Sabit("SABITLER", 8, 5)
        Sabit("TSABITLER", 9, 6)
    End Sub

    ''' <summary>
    ''' Writes one module-17 integer constant into the named company table.
    ''' </summary>
    Private Sub Sabit(tablo As String, konu As Integer, deger As Integer)
        db.Yaz("INSERT INTO " & tablo & "(SABITMODUL, SABITKONU, SABITINT) VALUES (@0, @1, @2)", 17, konu, deger)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The shared config list must be emptied before the database goes away, otherwise the
        ' licence added in the delete test leaks into later tests.
        Islemler.Config.Clear()
        db.Dispose()
    End Sub

    Private Function Yeni() As ManageSiparis
        ' Binds the manager to this test's command and master database under a fixed user code.
        Return New ManageSiparis(db.Command, db.Master, "AYSE")
    End Function

    ''' <summary>Rows as "a:b:c" with numbers in invariant form (decimals without trailing zeros).</summary>
    Private Function Satirlar(sql As String, ParamArray p As Object()) As String()
        ' Parameters bind positionally as @0, @1 and so on. Decimals drop trailing zeros in
        ' invariant form (12.10 becomes 12.1), dates become yyyy-MM-dd and DBNull becomes empty,
        ' so expected strings do not depend on culture.
        Return db.Oku(sql, p).AsEnumerable().Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", CultureInfo.InvariantCulture), If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), CStr(If(IsDBNull(v), "", v))))))).ToArray()
    End Function

    Private Shared Function Satir(kod As String, miktar As Decimal, Optional takip As String = "") As ModelSiparisGrup.SIPHAR
        ' Code type 1 marks a stock line. An empty tracking number leaves it to the manager to
        ' assign one.
        Return New ModelSiparisGrup.SIPHAR With {.SIPHARSTKKOD = kod, .SIPHARKODTIP = 1, .SIPHARMIKTAR = miktar, .SIPHARTAKIPNO = takip}
    End Function

    Private Shared Function Fis(tip As Integer, ParamArray satirlar As ModelSiparisGrup.SIPHAR()) As ModelSiparisGrup.SIPFIS
        ' The header carries a fixed date, account C1 and depot D1; lines without a depot inherit
        ' D1.
        Return New ModelSiparisGrup.SIPFIS With {.SIPFISTIPI = tip, .SIPFISTAR = #5/20/2024#, .SIPFISCARKOD = "C1", .SIPFISANADEPO = "D1", .SIPHAREKET = satirlar.ToList()}
    End Function

    <Fact>
    Public Sub CreateSiparis_SatirlarToplamlarMetinlerVeYenidenKayit()
        Dim a = Satir("A", 10)
        With a
            ' Line A: 125 less 10 % (12.5) gives a VAT base of 112.5, and 20 % of that is 22.5;
            ' its currency amount is 50.
            .SIPHARTUTAR = 125 : .SIPHARISKYUZ1 = 10 : .SIPHARISKYTUT1 = 12.5D : .SIPHARKDVYUZ = 20 : .SIPHARKDVMATRAH = 112.5D : .SIPHARKDVTUTAR = 22.5D
            .SIPHARDOVKOD = "USD" : .SIPHARDOVTUTAR = 50 : .SIPHARAMBALAJ = "Koli" : .SIPHARAMBALAJMIK = 3
        End With
        Dim b = Satir("B", 4, "ELLE-1")
        With b
            ' Line B compounds two discounts: 5 % of 100 is 5, then 10 % of 95 is 9.5, leaving a
            ' base of 85.5 with 10 % VAT of 8.55.
            .SIPHARTUTAR = 100 : .SIPHARISKYUZ1 = 5 : .SIPHARISKYTUT1 = 5 : .SIPHARISKYUZ2 = 10 : .SIPHARISKYTUT2 = 9.5D : .SIPHARKDVYUZ = 10 : .SIPHARKDVMATRAH = 85.5D
            .SIPHARKDVTUTAR = 8.55D : .SIPHARDOVKOD = "USD" : .SIPHARDOVTUTAR = 40 : .SIPHARDEPOKOD = "D2" : .SIPHARTERMINTAR = #7/1/2024#
        End With
        ' Code type 3 is a non-stock line, so it gets no tracking number and a VAT row at 20 % of
        ' 50 = 10.
        Dim h As New ModelSiparisGrup.SIPHAR With {.SIPHARSTKKOD = "H1", .SIPHARKODTIP = 3, .SIPHARMIKTAR = 1, .SIPHARTUTAR = 50, .SIPHARKDVYUZ = 20, .SIPHARKDVMATRAH = 50, .SIPHARKDVTUTAR = 10}
        Dim sip = Fis(201, a, b, h)
        With sip
            ' Goods total 275 = 125 + 100 + 50; line discounts 27 = 12.5 + 5 + 9.5; general
            ' discount 30.
            .SIPFISTERMINTAR = #6/1/2024# : .SIPFISMALTOP = 275 : .SIPFISKALINDYTOP = 27 : .SIPFISGENINDTOP = 30 : .SIPFISYETKILI = "Ali Veli"
            .SIPFISFATADR1 = "Cad. 1" : .SIPFISKAPORA = 500 : .SIPFISKAPORADOVKOD = "EUR"
            .SIPHAROZELLIK = New List(Of ModelSiparisGrup.TSTKHAROZELLIK) From {
                New ModelSiparisGrup.TSTKHAROZELLIK With {.STKHAROZSTKKOD = "A", .STKHAROZELLIK = "Renk", .STKHARDEGER = "Kırmızı"},
                New ModelSiparisGrup.TSTKHAROZELLIK With {.STKHAROZSTKKOD = "Z", .STKHAROZELLIK = "Boy"}}
        End With
        Dim m = Yeni()
        Dim sonuc = m.CreateSiparis(New List(Of ModelSiparisGrup.SIPFIS) From {sip}).Single()
        ' Reference 1 is the first one issued; S0007 comes from series 4 (prefix S, number 7,
        ' width 4).
        Assert.Equal("1:S0007", $"{sonuc.RefNo}:{sonuc.EvrakNo}")
        ' Type 201 gives GC flag 1 and open flag 1, KAYONC 2 comes from the master type, source is
        ' module 17, and nothing is delivered yet.
        Assert.Equal({"1:S0007:1:1:2:17:0"}, Satirlar("SELECT SIPFISREFNO, SIPFISEVRAKNO1, SIPFISGCFLAG, SIPFISAKFLAG, SIPFISKAYONC, SIPFISKAYNAK, SIPFISTESLIMFLAG FROM SIPFIS"))
        ' Line depot falls back to the header's; tracking numbers: series 5, given, none for code type 3; balances per tracking number.
        Assert.Equal({"1:A:D1:T00100:201:S0007:2024-06-01:10", "2:B:D2:ELLE-1:201:S0007:2024-07-01:4", "3:H1:D1::201:S0007:2024-06-01:1"},
                     Satirlar("SELECT SIPHARSIRANO, SIPHARSTKKOD, SIPHARDEPOKOD, SIPHARTAKIPNO, SIPHARTIPI, SIPHAREVRAKNO, SIPHARTERMINTAR, SIPHARKALMIKTAR FROM SIPHAR ORDER BY 1"))
        ' Discount slots, general discount (30 / (275 - 27) = 12.10 %), VAT per rate, currency after compounding discounts (45 + 34.2).
        Assert.Equal({"1:17.5:17.5:0:0:", "2:9.5:9.5:0:0:", "31:30:248:12.1:0:", "101:32.5:162.5:0:20:", "102:8.55:85.5:0:10:", "201:79.2:0:0:0:USD"},
                     Satirlar("SELECT SPTKONU, SPTTUTAR, SPTMATRAH, SPTORAN, SPTKDVORAN, SPTDOVKOD FROM SIPFISTOPLAM WHERE SPTKONU<32 OR SPTKONU BETWEEN 100 AND 300 ORDER BY 1"))
        ' Topic 85 holds the invoice address text; topic 6759 holds the deposit amount with its
        ' currency.
        Assert.Equal({"85:FATURA ADRES(6):Cad. 1:0", "6759:Sipariş(359):EUR:500"}, Satirlar("SELECT SPTKONU, SPTBASLIK, SPTACIKLAMA1, SPTTUTAR FROM SIPFISTOPLAM WHERE SPTKONU IN (85, 6759) ORDER BY 1"))
        ' Thirty summary rows hang off reference 1, all with AK flag 1.
        Assert.Equal(30, CInt(db.Deger("SELECT COUNT(*) FROM SIPFISTOPLAM WHERE SPTREFNO=@0 AND SPTAKFLAG=@0", 1)))
        ' All three line-total rows belong to line A, keyed by its tracking number and currency
        ' amount: topic 1 carries the packaging name and topic 2 its count.
        Assert.Equal({"1:Sipariş(1):0:Koli", "2:Sipariş(2):3:", "5:Siparis(5):0:"}, Satirlar("SELECT SHTKONU, SHTBASLIK, SHTSAYI1, SHTACIKLAMA1 FROM TSIPHARTOPLAM WHERE SHTREFNO=@0 AND SHTTIPI=@0 AND SHTEVRAKNO2=@1 AND SHTKARTKOD=@2 AND SHTDOVTUTAR=@3 ORDER BY 1", 1, "T00100", "A", 50))
        Assert.Equal(3, CInt(db.Deger("SELECT COUNT(*) FROM TSIPHARTOPLAM")))
        ' The authorised person is stored as a note under module 17 and reference 1.
        Assert.Equal({"17:1:Ali Veli"}, Satirlar("SELECT ACIKMODUL, ACIKREFNO, ACIKDETAY FROM ACIKLAMALAR"))
        ' Only the feature for stock code A is written; the Z row, with no line for its code and
        ' no value, is not.
        Assert.Equal({"1:17:A:Renk:Kırmızı"}, Satirlar("SELECT STKFISID, STKMODUL, STKHAROZSTKKOD, STKHAROZELLIK, STKHARDEGER FROM TSTKHAROZELLIK"))
        ' Series 4 moved 7 to 8 and series 5 moved 100 to 101 (only line A drew a number); series
        ' 6 is untouched.
        Assert.Equal({"4:8", "5:101", "6:1"}, Satirlar("SELECT EVRSIRANO, EVRNO FROM EVRAKNO ORDER BY 1"))
        ' The next reference, 2, is reserved in HARREFNO.
        Assert.Equal({"2"}, Satirlar("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=17"))
        Assert.Equal({"1"}, Satirlar("SELECT SIRLOGKYTREFNO FROM SIRKETLOG WHERE SIRLOGMODUL=17"))

        ' Saving again under the same number rewrites the order; tracking and document numbers stay.
        sip.SIPHAREKET.RemoveAt(2)
        ' Line H1 is dropped and A's quantity changes, so the rewrite must replace the rows rather
        ' than append to them.
        a.SIPHARMIKTAR = 12
        sip.SIPFISYETKILI = "Ayşe"
        Assert.Equal("1:S0007", String.Join(":", m.CreateSiparis(New List(Of ModelSiparisGrup.SIPFIS) From {sip}).Select(Function(r) $"{r.RefNo}:{r.EvrakNo}")))
        Assert.Equal({"A:T00100:12", "B:ELLE-1:4"}, Satirlar("SELECT SIPHARSTKKOD, SIPHARTAKIPNO, SIPHARKALMIKTAR FROM SIPHAR ORDER BY 1"))
        ' VAT at 20 % is now only A's 22.5; the earlier 32.5 included H1's 10.
        Assert.Equal({"101:22.5:112.5"}, Satirlar("SELECT SPTKONU, SPTTUTAR, SPTMATRAH FROM SIPFISTOPLAM WHERE SPTKONU=101"))
        ' The counts are the same as after the first save (1 header, 30 summaries, 3 line totals,
        ' 1 feature, 1 note, 1 log), so old rows were replaced, not duplicated.
        Assert.Equal({"1:30:3:1:1:1"}, Satirlar("SELECT (SELECT COUNT(*) FROM SIPFIS), (SELECT COUNT(*) FROM SIPFISTOPLAM), (SELECT COUNT(*) FROM TSIPHARTOPLAM), (SELECT COUNT(*) FROM TSTKHAROZELLIK), (SELECT COUNT(*) FROM ACIKLAMALAR), (SELECT COUNT(*) FROM SIRKETLOG)"))
        Assert.Equal({"Ayşe"}, Satirlar("SELECT ACIKDETAY FROM ACIKLAMALAR"))
        Assert.Equal({"4:8", "5:101", "6:1"}, Satirlar("SELECT EVRSIRANO, EVRNO FROM EVRAKNO ORDER BY 1"))
        Assert.Equal({"2"}, Satirlar("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=17"))

        ' An order without a date is written with today's, header and lines alike.
        Dim tarihsiz = Fis(201, Satir("C", 1))
        ' A missing header date must not fail the save.
        tarihsiz.SIPFISTAR = Nothing
        Dim tarihsizNo = m.CreateSiparis(New List(Of ModelSiparisGrup.SIPFIS) From {tarihsiz}).Single().RefNo
        Dim bugun = Today.ToString("yyyy-MM-dd")
        Assert.Equal({bugun & ":" & bugun}, Satirlar("SELECT SIPFISTAR, SIPHARTAR FROM SIPFIS, SIPHAR WHERE SIPFISREFNO=@0 AND SIPHARREFNO=@0", tarihsizNo))
    End Sub

    <Fact>
    Public Sub TeslimSiparisi_AcikSatirBakiyesiVeSilmedeYeniden()
        Dim m = Yeni()
        Dim kayit = Function(f As ModelSiparisGrup.SIPFIS) m.CreateSiparis(New List(Of ModelSiparisGrup.SIPFIS) From {f}).Single().RefNo
        kayit(Fis(203, Satir("A", 10)))
        Dim kalan = Function() Satirlar("SELECT SIPHARTAKIPNO, SIPHARTESMIKTAR, SIPHARKALMIKTAR, SIPHARTESFLAG FROM SIPHAR WHERE SIPHARREFNO=1").Single()
        ' A sale takes its tracking number from series 6, found in TSABITLER.
        Assert.Equal("K001:0:10:0", kalan())
        Assert.Equal(2, kayit(Fis(204, Satir("A", 4, "K001"))))
        Assert.Equal("K001:4:6:0", kalan())
        ' With the second argument True, deleting the closing order hands its 4 back to the open
        ' line.
        m.DeleteSipFis(2, True, False)
        Assert.Equal("K001:0:10:0", kalan())
        ' Without the balance check the open line keeps the delivered amount of the deleted closing order.
        Assert.Equal(3, kayit(Fis(204, Satir("A", 10, "K001"))))
        Assert.Equal("K001:10:0:1", kalan())
        Assert.Equal(1, CInt(db.Deger("SELECT SIPFISTESLIMFLAG FROM SIPFIS WHERE SIPFISREFNO=1")))
        ' With the second argument False, the open line keeps its delivered state; the only line
        ' left in SIPHAR is the open order's.
        m.DeleteSipFis(3, False, False)
        Assert.Equal("K001:10:0:1", kalan())
        Assert.Equal(1, CInt(db.Deger("SELECT COUNT(*) FROM SIPHAR")))
    End Sub

    <Fact>
    Public Sub DeleteSipFis_SiparisiSilerBagliTeklifiGeriAlir()
        Dim f = Fis(201, Satir("A", 2))
        f.SIPHAREKET(0).SIPHARMARKA = "Marka"
        f.SIPHAROZELLIK = New List(Of ModelSiparisGrup.TSTKHAROZELLIK) From {New ModelSiparisGrup.TSTKHAROZELLIK With {.STKHAROZSTKKOD = "A", .STKHAROZELLIK = "Renk"}}
        Dim m = Yeni()
        m.CreateSiparis(New List(Of ModelSiparisGrup.SIPFIS) From {f})
        ' Quote 1 is linked to the order, quote 2 to another one.
        For Each s In {1, 9}
            db.Yaz("INSERT INTO TTEKFIS(TEKFISSIPREFNO) VALUES (@0)", s)
            db.Yaz("INSERT INTO TTEKFISONAY(TEKFISONAYREFNO) VALUES (@0)", If(s = 1, 1, 2))
        Next
        ' Quote 1 has activity sequences 1 and 2, each with an info row; quote 2 has sequence 3
        ' and no info row.
        For Each r In {({1, 1}), ({1, 2}), ({2, 3})}
            db.Yaz("INSERT INTO TEKAKT(TEKAKTREFNO, TEKAKTSIRANO) VALUES (@0, @1)", r(0), r(1))
            If r(0) = 1 Then db.Yaz("INSERT INTO TEKAKTILG(TEKAKTILGREFNO, TEKAKTILGSIRANO) VALUES (@0, @1)", r(0), r(1))
        Next
        ' Reports quote 1's order link, then the counts of approvals, activities and activity info
        ' rows.
        Dim teklif = Function() Satirlar("SELECT (SELECT TEKFISSIPREFNO FROM TTEKFIS WHERE TEKFISID=1), (SELECT COUNT(*) FROM TTEKFISONAY), (SELECT COUNT(*) FROM TEKAKT), (SELECT COUNT(*) FROM TEKAKTILG)").Single()
        ' Without a quote module in the licence the quote is left as it is.
        Islemler.Config.Add(New Lisans.Config)
        m.DeleteSipFis(1, True, True)
        Assert.Equal("0:0:0:0:0:0", Satirlar("SELECT (SELECT COUNT(*) FROM SIPFIS), (SELECT COUNT(*) FROM SIPHAR), (SELECT COUNT(*) FROM SIPFISTOPLAM), (SELECT COUNT(*) FROM TSIPHARTOPLAM), (SELECT COUNT(*) FROM TSTKHAROZELLIK), (SELECT COUNT(*) FROM SIRKETLOG)").Single())
        Assert.Equal("1:2:3:2", teklif())
        ' With one, the linked quote loses its order link, its approval and its latest activity rows.
        Islemler.Config(0).MdlSatisSonrasiDestekTeklif = True
        m.DeleteSipFis(1, False, True)
        ' Quote 1 loses sequence 2, its highest, together with that sequence's info row, while
        ' sequence 1 stays.
        Assert.Equal("0:1:2:1", teklif())
        Assert.Equal({"1:1", "2:3"}, Satirlar("SELECT TEKAKTREFNO, TEKAKTSIRANO FROM TEKAKT ORDER BY 1"))
        Assert.Equal({"2"}, Satirlar("SELECT TEKFISONAYREFNO FROM TTEKFISONAY"))
        ' No quote points at the order any more: nothing else changes.
        m.DeleteSipFis(1, False, True)
        Assert.Equal("0:1:2:1", teklif())
    End Sub

    <Fact>
    Public Sub GetFisTipList_TakipVeTipsizFis()
        Dim m = Yeni()
        ' A zero flag does not filter, so (0, 0) lists all approved types.
        Dim tipler = Function(gc As Gcflag, ak As AkFlag) m.GetFisTipList(gc, ak).Select(Function(t) $"{t.Siparis.SIPFTNO}:{t.Siparis.SIPFTKOD}:{t.SiparisGenel.SIPGENFTTIP}:{t.SiparisGenel.SIPGENFTACKAPA}").ToArray()
        Assert.Equal({"201:T201:1:1", "203:T203:2:1", "204:T204:2:2"}, tipler(0, 0))
        Assert.Equal({"203:T203:2:1", "204:T204:2:2"}, tipler(Gcflag.Satis, 0))
        Assert.Equal({"204:T204:2:2"}, tipler(0, AkFlag.Kapali))
        Assert.Empty(tipler(Gcflag.Alis, AkFlag.Kapali))
        ' Tracking series: SABITLER first, then TSABITLER; other flags give 0.
        Assert.Equal({5, 6, 0}, {m.Takip(db.Command, 1), m.Takip(db.Command, 2), m.Takip(db.Command, 3)})
        ' A SABITLER topic-9 row is found first and overrides TSABITLER's 6.
        Sabit("SABITLER", 9, 8)
        Assert.Equal(8, m.Takip(db.Command, 2))
        ' An order without a type stops before anything is written.
        Dim hata = Assert.Throws(Of Exception)(Function() m.CreateSiparis(New List(Of ModelSiparisGrup.SIPFIS) From {Fis(0, Satir("A", 1))}))
        Assert.StartsWith("Sipariş Fiş Tipi Belirtiniz ...", hata.Message)
        ' The type check runs before any line is inserted.
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM SIPHAR")))
    End Sub

End Class
