Imports ElleVel.Obredex.Data.PrileZo.Manage

''' <summary>ManageUretim's stock balances, work-order components, station time and log.</summary>
Public Class ManageUretimBakiyeTests
    Implements IDisposable

    ''' <summary>
    ''' Field initialisers run in order, so the ManageUretim below is built on this instance's
    ''' Command.
    ''' </summary>
    Private ReadOnly db As New Veritabani
    Private ReadOnly m As New ManageUretim(db.Command, db.Master, "TEST", db.Sirket)

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Every movement gets the same date; gc is the direction flag, and ozelfis marks a row that
    ''' the balances leave out, as the first test shows.
    ''' </summary>
    Private Sub Har(stk As String, depo As String, gc As Integer, miktar As Decimal, Optional parti As String = "", Optional ozelfis As Integer = 0)
        db.Yaz("INSERT INTO STKHAR(STKHARSTKKOD, STKHARANADEPO, STKHARGCFLAG, STKHARMIKTAR, STKHARPARTINO, STKHAROZELFIS, STKHARTAR) VALUES (@0, @1, @2, @3, @4, @5, @6)", stk, depo, gc, miktar, parti, ozelfis, #3/1/2024#)
    End Sub

    ''' <summary>
    ''' DepoBakiyeGetir sums S1 in D1 as entries minus exits: 10 - 3 + 4 = 11, leaving out D2's 5,
    ''' the ozelfis-flagged 100 and S2's 7. With lot P1 only its 4 counts, and an unknown stock
    ''' gives 0.
    ''' </summary>
    <Fact>
    Public Sub DepoBakiyeGetir_DepodakiGirisEksiCikis()
        Har("S1", "D1", 1, 10D) : Har("S1", "D1", 2, 3D) : Har("S1", "D1", 1, 4D, "P1")
        Har("S1", "D2", 1, 5D) : Har("S1", "D1", 1, 100D, "", 1) : Har("S2", "D1", 1, 7D)
        Assert.Equal(11D, m.DepoBakiyeGetir(db.Command, "S1", "D1"))
        Assert.Equal(4D, m.DepoBakiyeGetir(db.Command, "S1", "D1", "P1"))
        Assert.Equal(0D, m.DepoBakiyeGetir(db.Command, "S3", "D1"))
        ' The method leaves no parameters behind on the shared Command.
        Assert.Equal(0, db.Command.Parameters.Count)
    End Sub

    ''' <summary>
    ''' Builds every term NetBakiyeGetir adds or subtracts, each alongside one row that must be left
    ''' out.
    ''' </summary>
    <Fact>
    Public Sub NetBakiyeGetir_StokSiparisTalepVeUretimTerimleri()
        ' Stock in D1: 100 - 30 (D2's 50 only without a depot list).
        Har("S1", "D1", 1, 100D) : Har("S1", "D1", 2, 30D) : Har("S1", "D2", 1, 50D) : Har("S1", "D1", 1, 1000D, "", 1)
        ' With a factor of 12 and a divisor of 1, one KOLI order line counts as 12 units.
        db.Yaz("INSERT INTO STKKART(STKKOD, STKBIRIM, STKBIRIM2, STKBRM2CAR, STKBRM2BOL) VALUES (@0, @1, @2, @3, @4)", "S1", "AD", "KOLI", 12D, 1D)
        ' Open purchase orders 8 AD + 1 KOLI (12) = 20; a closed one is left out. Open sales orders 12.
        Dim sip = "INSERT INTO SIPHAR(SIPHARSTKKOD, SIPHARSTKBRM, SIPHARGCFLAG, SIPHARAKFLAG, SIPHARKALMIKTAR, SIPHARTAKIPNO) VALUES (@0, @1, @2, @3, @4, @5)"
        db.Yaz(sip, "S1", "AD", 1, 1, 8D, "")
        db.Yaz(sip, "S1", "KOLI", 1, 1, 1D, "")
        db.Yaz(sip, "S1", "AD", 1, 2, 50D, "")
        db.Yaz(sip, "S1", "AD", 2, 1, 12D, "")
        ' This row is for S9, so it adds nothing to S1; its tracking number OT2 is the open
        ' purchase order that keeps IE2 out below.
        db.Yaz(sip, "S9", "AD", 1, 1, 1D, "OT2")
        ' Sales requests: 5 whose latest action is of type 3 counts; 7 whose latest is type 2 does not.
        db.Yaz("INSERT INTO SATTALEP(TALSTKKOD, TALMIKTAR, TALKAYNAK, TALTAKIPNO) VALUES (@0, @1, 0, ''), (@0, @2, 0, '')", "S1", 5D, 7D)
        Dim akt = "INSERT INTO SATAKT(SATAKTREFNO, SATAKTTAR, SATAKTTIPI) VALUES (@0, @1, @2)"
        ' Request 1's latest action (2 January) is type 3 and request 2's is type 2, which is why
        ' 5 counts and 7 does not, although both have a type-3 row.
        db.Yaz(akt, 1, #1/1/2024#, 2) : db.Yaz(akt, 1, #1/2/2024#, 3)
        db.Yaz(akt, 2, #1/1/2024#, 3) : db.Yaz(akt, 2, #1/2/2024#, 2)
        ' Production: IE1 ordered 15, closed 5 -> 10; IE2 is tied to an open purchase order and left out.
        db.Yaz("INSERT INTO " & db.Master & "..TURTGENFISTIP(URTGENFTNO, URTGENFTTIP) VALUES (@0, @1), (@2, @3)", 10, 1, 20, 2)
        db.Yaz("INSERT INTO TURTISFIS(URTISTIPNO) VALUES (@0), (@1)", 10, 20)
        Dim ish = "INSERT INTO TURTISHAR(URTISHARFISID, URTISHARSTKKOD, URTISHAROPRTAKIPNO, URTISHARISEMRNO, URTISHARMIKTAR, URTISHARIPTALFLAG, URTISHARSONRAKIOPR) VALUES (@0, @1, @2, @3, @4, 0, '')"
        ' Ticket 1's type 10 maps to general type 1 and adds 15; ticket 2's type 20 maps to type
        ' 2, so its 5 is subtracted.
        db.Yaz(ish, 1, "S1", "OT1", "IE1", 15D)
        db.Yaz(ish, 2, "S1", "OT1", "IE1", 5D)
        db.Yaz(ish, 1, "S1", "OT2", "IE2", 40D)
        ' Depot requests 8 + 2 less 2 issued = 8.
        db.Yaz("INSERT INTO TDEPTALHAR(TALHARSTKKOD, TALHARSTKMIKTAR) VALUES (@0, @1), (@0, @2)", "S1", 8D, 2D)
        db.Yaz("INSERT INTO TDEPTALCIKIS(TALCIKISSTKKOD, TALCIKISMIKTAR) VALUES (@0, @1)", "S1", 2D)

        ' 70 + 20 + 5 + 10 - 8 - 12
        Assert.Equal(85D, m.NetBakiyeGetir(db.Command, "S1", "'D1', N'D9'"))
        ' An empty depot list takes every depot, so D2's 50 is added: 85 + 50 = 135.
        Assert.Equal(135D, m.NetBakiyeGetir(db.Command, "S1", ""))
        Assert.Equal(0, db.Command.Parameters.Count)
        ' A list item that is neither quoted nor a number is refused before anything runs.
        Assert.Throws(Of ArgumentException)(Function() m.NetBakiyeGetir(db.Command, "S1", "'D1', D2"))
        ' The parameters stay empty after the refusal too.
        Assert.Equal(0, db.Command.Parameters.Count)
    End Sub

    <Fact>
    Public Sub UretimEmriReceteBilesenGetir_IlkAdimAltReceteyi_SonrakiOncekiUrunuTuketir()
        ' Order 1 makes 2 YARI from 6+2 HAM2 and 1 HAM3 (HAM4 has nothing to give).
        Dim emr = "INSERT INTO TURTEMRHAR(URTEMRHARFISID, URTEMRHARUSTKOD, URTEMRHARSTKKOD, URTEMRHARSTKCINS, URTEMRHARSTKBRM, URTEMRHARMIKTAR, URTEMRHARKARSILA) VALUES (1, @0, @1, @2, @3, @4, @5)"
        db.Yaz(emr, "MAMUL", "YARI", "Yarı", "AD", 2D, 0D)
        ' 6 ordered plus 2 already met, for 2 YARI, gives 8 / 2 = 4 HAM2 per YARI; HAM3 gives 1 /
        ' 2 = 0.5.
        db.Yaz(emr, "YARI", "HAM2", "Ham 2", "KG", 6D, 2D)
        db.Yaz(emr, "YARI", "HAM3", "", "", 1D, 0D)
        db.Yaz(emr, "YARI", "HAM4", "Ham 4", "KG", 0D, 0D)
        ' HAM2's card has "x" as name and unit, but the row shows the order line's "Ham 2" and
        ' "KG"; HAM3's order line leaves both empty, so the card's "Ham 3" and "AD" appear. Rack
        ' codes come from the card.
        db.Yaz("INSERT INTO STKKART(STKKOD, STKCINSI, STKBIRIM, STKRAFKODU) VALUES (@0, @1, @2, @3), (@4, @5, @6, @7)", "HAM2", "x", "x", "R2", "HAM3", "Ham 3", "AD", "R1")
        db.Yaz("INSERT INTO TURTROTA(URTROTAKOD, URTROTADEPO) VALUES (@0, @1), (@2, @3)", "KES", "D1", "ISL", "D2")
        ' The order's own depots D1 and D3 feed the MRP balance column: HAM2 10 + 5 = 15, YARI 0 +
        ' 3 = 3.
        db.Yaz("INSERT INTO TURTEMRDEP(URTEMRDEPEMRID, URTEMRDEPDEPKOD) VALUES (1, @0), (1, @1)", "D1", "D3")
        Dim ish = "INSERT INTO TURTISHAR(URTISHARRECKOD, URTISHARUSTRECKOD, URTISHARSTKKOD, URTISHARISEMRNO, URTISHAROPERASYON, URTISHAROPRTAKIPNO, URTISHARURTEMRID) VALUES (@0, @1, @2, @3, @4, @5, 1)"
        db.Yaz(ish, "YARI", "MAMUL", "YARI", "IE1", "KES", "OT1")
        db.Yaz(ish, "YARI", "MAMUL", "YARI", "IE1", "ISL", "OT2")
        ' D2's 100 HAM2 is in neither KES's depot nor the order's depots, so it appears in no HAM2
        ' balance.
        Har("HAM2", "D1", 1, 10D) : Har("HAM2", "D3", 1, 5D) : Har("HAM2", "D2", 1, 100D)
        Har("HAM3", "D1", 1, 1D) : Har("YARI", "D2", 1, 4D) : Har("YARI", "D3", 1, 3D)

        ' Each row is flattened to sequence:rack:code:name:unit plus four quantities formatted
        ' with the invariant culture and "0.##", so 1.5 stays "1.5".
        Dim satirlar = Function(takip As String) m.UretimEmriReceteBilesenGetir("YARI", 1, 3D, db.Command, takip).AsEnumerable().Select(
            Function(r) String.Join(":", r("SIRA"), r("RAFKODU"), r("URTRECSTKKOD"), r("URTRECSTKCINS"), r("URTRECSTKBRM"),
                String.Join("/", {"URTRECMIKTAR", "RECETEMIKTARI", "OPERASYONDEPOBAKIYE", "OPERASYONDEPOBAKIYEMRP"}.Select(Function(c) CDec(r(c)).ToString("0.##", Globalization.CultureInfo.InvariantCulture))))).ToArray()
        ' First step: per YARI 4 HAM2 and 0.5 HAM3, times 3; balances in KES's depot D1 and in the order's D1+D3.
        Assert.Equal({"1:R1:HAM3:Ham 3:AD:1.5/0.5/1/1", "2:R2:HAM2:Ham 2:KG:12/4/10/15"}, satirlar("OT1"))
        ' Next step: the previous step's product, one for one; balances in ISL's depot D2.
        Assert.Equal({"1::YARI:::3/1/4/3"}, satirlar("OT2"))
        ' A tracking number with no step gives an empty table rather than an exception.
        Assert.Empty(satirlar("YOK"))
    End Sub

    <Fact>
    Public Sub IstasyonCalismaSuresiHesapla_MesaiEksiMola_HaftaSonuYok()
        ' Two shifts with an hour's gap between them; there is one break in each shift.
        db.Yaz("INSERT INTO TMAKINEMESAI(MAKMESMAKKOD, MAKMESBASSAAT, MAKMESBITSAAT) VALUES (@0, @1, @2), (@0, @3, @4)", "M1", "08:00", "12:00", "13:00", "17:00")
        db.Yaz("INSERT INTO TMAKINEMOLA(MAKMOLAMAKKOD, MAKMOLABASSAAT, MAKMOLABITSAAT) VALUES (@0, @1, @2), (@0, @3, @4)", "M1", "10:00", "10:15", "15:30", "16:00")
        ' Friday 1 March 11:00: 1 h + (4 - 0.5) h; Saturday and Sunday skipped; Monday until 09:00: 1 h.
        Assert.Equal(5.5D, m.IstasyonCalismaSuresiHesapla("M1", #3/1/2024 11:00:00 AM#, #3/4/2024 9:00:00 AM#))
        ' A whole Tuesday: 8 h less 0.75 h of breaks.
        Assert.Equal(7.25D, m.IstasyonCalismaSuresiHesapla("M1", #3/5/2024#, #3/6/2024#))
        ' A station with no shift rows yields 0.
        Assert.Equal(0D, m.IstasyonCalismaSuresiHesapla("M9", #3/5/2024#, #3/6/2024#))
        ' An end before the start yields 0 rather than a negative figure.
        Assert.Equal(0D, m.IstasyonCalismaSuresiHesapla("M1", #3/6/2024#, #3/5/2024#))
    End Sub

    <Fact>
    Public Sub InsertUrtLog_BirSatirYazar()
        ' The enum value is stored as 206; a1 to a5 go to LOGACIK1 to LOGACIK5, 1.5 to 5.25 go to
        ' LOGSAY1 to LOGSAY5, and OT1 goes to LOGTAKIPNO.
        m.InsertUrtLog(#3/5/2024 14:30:15#, Enums.UrtLogKonu.UretimEmriOperasyonKapamaGeriAlindi, "S1", "K2", 7, "12", "AYSE", "a1", "a2", "a3", "a4", "a5", 1.5D, 2D, 3D, 4D, 5.25D, "OT1")
        Dim r = db.Oku("SELECT * FROM TURTLOG").Rows
        Assert.Equal(1, r.Count)
        Assert.Equal(#3/5/2024 14:30:15#, CDate(r(0)("LOGTAR")))
        Assert.Equal("206|S1|K2|7|12|AYSE|OT1|a1|a5", String.Join("|", {"LOGKONU", "LOGKYTKOD", "LOGKYTKOD2", "LOGREFNO", "LOGREFNO2", "LOGKULKOD", "LOGTAKIPNO", "LOGACIK1", "LOGACIK5"}.Select(Function(c) r(0)(c).ToString())))
        Assert.Equal({1.5D, 5.25D}, {CDec(r(0)("LOGSAY1")), CDec(r(0)("LOGSAY5"))})
    End Sub

End Class
