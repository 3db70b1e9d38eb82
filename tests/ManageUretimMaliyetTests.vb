Imports ElleVel.Obredex.Data.PrileZo.Manage

''' <summary>Production costing: STOKMALIYETGETIR, TRECETEIZLE and the ManageUretim jobs that price through them.</summary>
Public Class ManageUretimMaliyetTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani
    Private ReadOnly m As New ManageUretim(db.Command, db.Master, "TEST", db.Sirket)
    Private ReadOnly Bugun As Date = Date.Today

    Public Sub New()
        Islemler.Config.Add(New Lisans.Config With {.MdlUretimRecete = True})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Islemler.Config.Clear()
        db.Dispose()
    End Sub

    Private Sub Har(stk As String, tar As Date, gc As Integer, tip As Integer, kaynak As Integer, fiyat As Decimal, Optional ozkod As String = "", Optional refno As Integer = 0)
        db.Yaz("INSERT INTO STKHAR(STKHARSTKKOD, STKHARTAR, STKHARGCFLAG, STKHARTIPI, STKHARKAYNAK, STKHARFIYAT, STKHAROZKOD, STKHARREFNO, STKHARMIKTAR, STKHARANADEPO) VALUES (@0, @1, @2, @3, @4, @5, @6, @7, 1, 'D1')", stk, tar, gc, tip, kaynak, fiyat, ozkod, refno)
    End Sub

    Private Sub Kur(kod As String, tar As Date, tut As Decimal)
        db.Yaz("INSERT INTO " & db.Master & "..DOVHAR(DOVHARTAR, DOVHARKOD, DOVHARTUR, DOVHARTUT) VALUES (@0, @1, @2, @3)", tar, kod, "MBNKESAT", tut)
    End Sub

    Private Sub Detay(rec As String, stk As String, tip As Integer, miktar As Decimal, Optional opr As String = "", Optional sure As String = "", Optional setup As String = "", Optional ist As String = "")
        db.Yaz("INSERT INTO TURTRECDETAY(URTRECKOD, URTRECSTKKOD, URTRECSTKCINS, URTRECSTKBRM, URTRECSATIRTIP, URTRECMIKTAR, URTRECOPR, URTRECOPRSURE, URTRECSETUPSURE, URTRECISTASYON) VALUES (@0, @1, @2, @3, @4, @5, @6, @7, @8, @9)",
               rec, stk, stk & " cinsi", "AD", tip, miktar, opr, sure, setup, ist)
    End Sub

    ''' <summary>
    ''' MAMUL = its own steps KES (in house on M1: 2 per unit + 3 setup) and ISL (outsourced), 2 HAM1 and 3 YARI;
    ''' YARI = its own step KES (1 per unit + 1 setup) and 4 HAM2. M1 costs 10 labour and 5 overhead per unit
    ''' of time. Purchase prices: HAM1 10 (5 Jan), 12 (1 Feb), HAM2 2 (8 Jan), MAMUL's heat treatment 7 (8 Jan).
    ''' Euro/dollar rates: 30/25 from 10 Jan, 35/28 from 2 Feb, 40/32 today.
    ''' </summary>
    Private Sub Recete()
        db.Yaz("INSERT INTO TURTROTA(URTROTAKOD, URTROTAKISAKOD, URTROTAACIKLAMA, URTROTAISLCINS, URTROTADEPO) VALUES (@0, @1, @2, @3, @4), (@5, @6, @7, @8, @9)",
               "KES", "KSM", "Kesim", "İÇ İMALAT", "D1", "ISL", "ISIL", "Isıl işlem", "FASON İMALAT", "D2")
        db.Yaz("INSERT INTO TMAKINE(MAKKOD, MAKISCILIKMALIYET, MAKGENELURTMALIYET) VALUES (@0, @1, @2)", "M1", 10D, 5D)
        db.Yaz("INSERT INTO TURTRECKART(URTRECKOD, URTRECCALFLAG) VALUES (@0, 1), (@1, 1)", "MAMUL", "YARI")
        Detay("MAMUL", "MAMUL", 2, 1D, "KES;ISL", "2;1", "3;0", "M1;")
        Detay("MAMUL", "HAM1", 1, 2D)
        Detay("MAMUL", "YARI", 2, 3D)
        Detay("YARI", "YARI", 2, 1D, "KES", "1", "1", "M1")
        Detay("YARI", "HAM2", 1, 4D)
        Har("HAM1", #1/5/2024#, 1, 2, 3, 10D)
        Har("HAM1", #2/1/2024#, 1, 2, 6, 12D)
        Har("HAM1", #2/15/2024#, 1, 2, 6, 0D)
        Har("HAM1", #3/1/2024#, 1, 5, 6, 99D)
        Har("HAM1", #3/2/2024#, 2, 2, 6, 50D)
        Har("HAM2", #1/8/2024#, 1, 2, 3, 2D)
        Har("MAMUL", #1/8/2024#, 1, 2, 3, 7D, "ISIL")
        Kur("EURO", #1/10/2024#, 30D) : Kur("USD", #1/10/2024#, 25D)
        Kur("EURO", #2/2/2024#, 35D) : Kur("USD", #2/2/2024#, 28D)
        Kur("EURO", Bugun, 40D) : Kur("USD", Bugun, 32D)
    End Sub

    Private Function Fiyat(stk As String, gc As String, tip As String, kaynak As String, Optional opr As String = Nothing, Optional son As Date? = Nothing) As String
        Dim t = m.MaliyetGetir(db.Command, stk, gc, tip, kaynak, opr, son)
        Return String.Join("|", t.AsEnumerable().Select(Function(r) CDate(r("STKHARTAR")).ToString("yyyyMMdd") & "=" & CDec(r("STKHARFIYAT")).ToString("0.##", Globalization.CultureInfo.InvariantCulture)))
    End Function

    <Fact>
    Public Sub MaliyetGetir_SonFiyatiSuzgeclerleVeTariheKadarVerir()
        Recete()
        ' Newest priced entry of type 2; the zero-priced 15 Feb row, the type-5 and the sale rows are left out.
        Assert.Equal("20240201=12", Fiyat("HAM1", "1", "2", ""))
        Assert.Equal("20240105=10", Fiyat("HAM1", "1", "2", "", Nothing, #1/31/2024#))
        Assert.Equal("20240301=99", Fiyat("HAM1", "1", "2, 5", ""))
        Assert.Equal("20240302=50", Fiyat("HAM1", "", "", ""))
        Assert.Equal("20240105=10", Fiyat("HAM1", "1", "2", "3,4"))
        ' The operation short code picks the outsourced-work movement.
        Assert.Equal("20240108=7", Fiyat("MAMUL", "1", "2", "", "ISIL"))
        Assert.Equal("", Fiyat("HAM1", "1", "2", "", "ISIL"))
        Assert.Equal("", Fiyat("YOK", "1", "2", ""))
        ' Same date: the higher voucher number wins.
        Har("HAM3", #4/1/2024#, 1, 2, 3, 4D, "", 2)
        Har("HAM3", #4/1/2024#, 1, 2, 3, 5D, "", 1)
        Assert.Equal("20240401=4", Fiyat("HAM3", "1", "2", ""))
    End Sub

    <Fact>
    Public Sub MaliyetHesaplaTeorik_ReceteAgaciniAcar_MiktarlariYolBoyuncaCarpar()
        Recete()
        ' HAM1's recipe is not active, so HAM1 is not opened.
        db.Yaz("INSERT INTO TURTRECKART(URTRECKOD, URTRECCALFLAG) VALUES (@0, 0)", "HAM1")
        Detay("HAM1", "HAM5", 1, 9D)
        Dim a = db.Oku("SELECT ID, PARENTID, SEVIYE, URTRECSTKKOD, URTRECMIKTAR FROM TRECETEIZLE(@0) ORDER BY ID", "MAMUL").AsEnumerable().Select(Function(r) String.Join(":", r(0), r(1), r(2), r(3), CDec(r(4)).ToString("0"))).ToArray()
        Assert.Equal({"1:0:1:MAMUL:1", "2:0:1:HAM1:2", "3:0:1:YARI:3", "3/4:3:2:YARI:1", "3/5:3:2:HAM2:4"}, a)

        ' MAMUL KES: (2*1+3)*10 labour, *5 overhead = 50+25 at today's rates; ISL: 7 (8 Jan -> 30/25);
        ' HAM1: 12*2 (1 Feb -> 35/28); YARI KES for 3: (1*3+1) = 4 -> 40+20 today; HAM2: 2*(3*4) (8 Jan -> 30/25).
        Dim t = m.MaliyetHesaplaTeorik(True, "MAMUL", 99D, db.Command, "1", "2", "", "", 0)
        Assert.Equal({55D, 90D, 45D, 190D, 9D}, {t.SatinalmaMaliyet, t.IscilikMaliyet, t.GenelUretimMaliyet, t.ToplamMaliyet, t.ToplamSure})
        Assert.Equal(Math.Round(75D / 40 + 7D / 30 + 24D / 35 + 60D / 40 + 24D / 30, 10), Math.Round(t.ToplamMaliyetEuro, 10))
        Assert.Equal(Math.Round(7D / 25 + 24D / 28 + 24D / 25, 10), Math.Round(t.SatinalmaMaliyetUsd, 10))
        Assert.Equal(2.8125D, t.IscilikMaliyetUsd)
        Assert.False(t.MaliyetsizSaha)

        ' Step 2 only: the outsourced step plus the purchase rows, which are always kept.
        t = m.MaliyetHesaplaTeorik(True, "MAMUL", 1D, db.Command, "1", "2", "", "", 2)
        Assert.Equal({55D, 0D, 55D}, {t.SatinalmaMaliyet, t.IscilikMaliyet, t.ToplamMaliyet})

        ' Without expansion only MAMUL's own steps, for the given quantity: (2*10+3)*15 + 7*10.
        t = m.MaliyetHesaplaTeorik(False, "MAMUL", 10D, db.Command, "1", "2", "", "", 0)
        Assert.Equal({70D, 230D, 115D, 415D, 23D}, {t.SatinalmaMaliyet, t.IscilikMaliyet, t.GenelUretimMaliyet, t.ToplamMaliyet, t.ToplamSure})

        ' No recipe: the latest price times the quantity, at its date's rates; no price: flagged.
        t = m.MaliyetHesaplaTeorik(True, "HAM1", 5D, db.Command, "1", "2", "", "", 0)
        Assert.Equal({60D, 60D, 60D / 35}, {t.SatinalmaMaliyet, t.ToplamMaliyet, t.ToplamMaliyetEuro})
        Assert.True(m.MaliyetHesaplaTeorik(True, "YOK", 1D, db.Command, "1", "2", "", "", 0).MaliyetsizSaha)
        ' With the recipe module off, MAMUL is priced as a purchase too.
        Islemler.Config(0).MdlUretimRecete = False
        Assert.Equal(7D, m.MaliyetHesaplaTeorik(True, "MAMUL", 1D, db.Command, "1", "2", "", "", 0).ToplamMaliyet)
    End Sub

    <Fact>
    Public Sub MaliyetHesaplaTeorikSatir_TekAdimiFiyatlar()
        Recete()
        Dim s = Function(opr As String, sira As Integer, miktar As Decimal) m.MaliyetHesaplaTeorikSatir("MAMUL", miktar, db.Command, "1", "2", "", opr, sira, "KES;ISL", "2;1", "3", "M1")
        ' In-house step 1 for 10: (2*10+3) = 23 -> 230 + 115, unit 34.5, at today's euro 40.
        Dim t = s("", 1, 10D)
        Assert.Equal({230D, 115D, 345D, 34.5D, 23D, 345D / 40}, {t.IscilikMaliyet, t.GenelUretimMaliyet, t.ToplamMaliyet, t.BirimMaliyet, t.ToplamSure, t.ToplamMaliyetEuro})
        Assert.Equal(Bugun, t.KurTarihi.Value)
        ' Step 2 is outsourced and its station and setup are missing; quantity 0 counts as 1.
        t = s("", 2, 0D)
        Assert.Equal({7D, 7D, 7D, 7D / 30}, {t.SatinalmaMaliyet, t.BirimMaliyet, t.ToplamMaliyet, t.ToplamMaliyetEuro})
        ' Another operation group, or a step past the list, gives nothing; step 0 is a purchase row.
        Assert.Equal(0D, s("ISIL", 1, 10D).ToplamMaliyet)
        Assert.Equal(0D, s("", 3, 10D).ToplamMaliyet)
        Assert.Equal(70D, s("ISIL", 0, 10D).SatinalmaMaliyet)
    End Sub

    <Fact>
    Public Sub MaliyetHesapla_ReceteAgacindanToplar()
        Recete()
        ' Rows of TRECETEIZLE summed per stock and step, with the quantities along the path: MAMUL KES 75 and ISL 7,
        ' HAM1 12*2, YARI (3 per MAMUL) KES (1*3+1)*15 = 60, HAM2 2*(3*4).
        Dim t = m.MaliyetHesapla(True, "MAMUL", 1D, db.Command, 1, "2", "", "", 0)
        Assert.Equal({190D, 90D, 45D, 9D}, {t.ToplamMaliyet, t.IscilikMaliyet, t.GenelUretimMaliyet, t.ToplamSure})
        ' Own rows only, step 2 of group ISIL, for 10.
        t = m.MaliyetHesapla(False, "MAMUL", 10D, db.Command, 1, "2", "", "ISIL", 2)
        Assert.Equal({70D, 70D, 0D}, {t.ToplamMaliyet, t.SatinalmaMaliyet, t.IscilikMaliyet})
        ' No recipe: price times quantity.
        t = m.MaliyetHesapla(False, "HAM1", 5D, db.Command, 1, "2", "", "", 0)
        Assert.Equal({60D, 60D}, {t.ToplamMaliyet, t.SatinalmaMaliyet})
    End Sub

    <Fact>
    Public Sub MaliyetGetirSiparis_AcikAlisSiparisininSonSatiri()
        Dim sip = "INSERT INTO SIPHAR(SIPHARTAKIPNO, SIPHARSTKKOD, SIPHARGCFLAG, SIPHARAKFLAG, SIPHARREFNO, SIPHARFIYAT, SIPHARTAR) VALUES (@0, @1, @2, @3, @4, @5, @6)"
        db.Yaz(sip, "OT1", "HAM9", 1, 1, 1, 5D, #1/9/2024#)
        db.Yaz(sip, "OT1", "HAM9", 1, 1, 2, 6D, #2/1/2024#)
        db.Yaz(sip, "OT1", "HAM9", 1, 2, 3, 100D, #2/1/2024#)
        db.Yaz(sip, "OT1", "HAM9", 2, 1, 4, 200D, #2/1/2024#)
        db.Yaz(sip, "", "HAM9", 1, 1, 5, 8D, #2/1/2024#)
        Dim f = Function(takip As String) String.Join("|", m.MaliyetGetirSiparis(db.Command, "HAM9", takip).AsEnumerable().Select(Function(r) r("SIPHARREFNO").ToString()))
        Assert.Equal("2", f("OT1"))
        Assert.Equal("5", f(Nothing))
        Assert.Equal("", f("OT2"))
    End Sub

    <Fact>
    Public Sub MaliyetHesaplaGerceklesen_FasonDepoVeMakineYollari()
        Recete()
        Dim sip = "INSERT INTO SIPHAR(SIPHARTAKIPNO, SIPHARSTKKOD, SIPHARGCFLAG, SIPHARAKFLAG, SIPHARREFNO, SIPHARFIYAT, SIPHARTAR) VALUES (@0, @1, 1, 1, @2, @3, @4)"
        db.Yaz(sip, "OT1", "HAM9", 1, 6D, #2/1/2024#)
        db.Yaz(sip, "OT2", "HAM9", 2, 300D, #1/9/2024#)
        ' Outsourced: the order price times the quantity, at the order date's rate (2 Feb -> 35).
        Dim t = m.MaliyetHesaplaGerceklesen("HAM9", db.Command, 4D, "OT1", "ISIL", 0, 0, #5/1/2024#)
        Assert.Equal({24D, 24D, 6D, 24D / 35}, {t.SatinalmaMaliyet, t.ToplamMaliyet, t.BirimMaliyet, t.ToplamMaliyetEuro})
        ' SATINALMA counts as outsourced without a route row.
        Assert.Equal(1200D, m.MaliyetHesaplaGerceklesen("HAM9", db.Command, 4D, "OT2", "SATINALMA", 0, 0, #5/1/2024#).ToplamMaliyet)
        Assert.True(m.MaliyetHesaplaGerceklesen("HAM9", db.Command, 4D, "OT3", "ISIL", 0, 0, #5/1/2024#).MaliyetsizSaha)

        ' From stock: the latest entry price up to the production order's date (31 Jan -> 10 of 5 Jan, rate 30).
        db.Yaz("INSERT INTO TURTEMRFIS(URTEMRTAR) VALUES (@0)", #1/31/2024#)
        t = m.MaliyetHesaplaGerceklesen("HAM1", db.Command, 3D, "", "DEPODAN TÜKETİLDİ", 0, 1, #5/1/2024#)
        Assert.Equal({30D, 30D, 10D, 1D}, {t.SatinalmaMaliyet, t.ToplamMaliyet, t.BirimMaliyet, t.ToplamMaliyetEuro})
        Assert.Equal(#1/5/2024#, t.SonHareketTarihi.Value)
        Assert.True(m.MaliyetHesaplaGerceklesen("HAM1", db.Command, 3D, "", "DEPODAN TÜKETİLDİ", 0, 9, #5/1/2024#).MaliyetsizSaha)

        ' In house: "01:30" is 90 minutes at M1's rates; the closing date falls back to the ticket's date.
        db.Yaz("INSERT INTO TURTISFIS(URTISTAR) VALUES (@0)", #2/2/2024#)
        Dim ish = "INSERT INTO TURTISHAR(URTISHARFISID, URTISHARISTASYON, URTISHARSURE, URTISHARBITTAR, URTISHARTAR) VALUES (1, @0, @1, @2, @3)"
        db.Yaz(ish, "M1", "01:30", #1/1/1900#, #3/3/2024#)
        db.Yaz(ish, "M1", "00:45", #1/10/2024#, #3/3/2024#)
        db.Yaz(ish, "M9", "00:45", #1/10/2024#, #3/3/2024#)
        t = m.MaliyetHesaplaGerceklesen("MAMUL", db.Command, 3D, "OT4", "KSM", 1, 1, #5/1/2024#)
        Assert.Equal({90D, 900D, 450D, 1350D, 450D, 1350D / 35}, {t.ToplamSure, t.IscilikMaliyet, t.GenelUretimMaliyet, t.ToplamMaliyet, t.BirimMaliyet, t.ToplamMaliyetEuro})
        Assert.Equal(#2/2/2024#, t.IsEmriKapamaTarihi.Value)
        t = m.MaliyetHesaplaGerceklesen("MAMUL", db.Command, 0D, "OT4", "KSM", 2, 1, #5/1/2024#)
        Assert.Equal({675D, 675D, 675D / 30}, {t.ToplamMaliyet, t.BirimMaliyet, t.ToplamMaliyetEuro})
        Assert.Equal(#1/10/2024#, t.IsEmriKapamaTarihi.Value)
        ' A station without rates, or no closing line, leaves the line unpriced.
        Assert.True(m.MaliyetHesaplaGerceklesen("MAMUL", db.Command, 1D, "OT4", "KSM", 3, 1, #5/1/2024#).MaliyetsizSaha)
        Assert.True(m.MaliyetHesaplaGerceklesen("MAMUL", db.Command, 1D, "OT4", "KSM", 9, 1, #5/1/2024#).MaliyetsizSaha)
    End Sub

End Class
