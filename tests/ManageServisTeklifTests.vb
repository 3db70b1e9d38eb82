Imports System.Globalization
Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Enums

Public Class ManageServisTeklifTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        Islemler.Config.Clear()
        ' The tests change Islemler.Config and the finance setting, which are shared, so both are
        ' reset here before the database is released.
        Params.ParamList.Siparis.GSatisSiparisFinansYayinIzinVer = 0
        db.Dispose()
    End Sub

    ''' <summary>Rows as "a:b:c" with numbers in invariant form (decimals without trailing zeros).</summary>
    Private Function Satirlar(sql As String, ParamArray p As Object()) As String()
        ' Rows are rendered like the route tests, but dates show only the day.
        Return db.Oku(sql, p).AsEnumerable().Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", CultureInfo.InvariantCulture), If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), CStr(If(IsDBNull(v), "", v))))))).ToArray()
    End Function

    ''' <summary>
    ''' Seeds one counter row; when no series is given, series 1 is used.
    ''' </summary>
    Private Sub Evrak(modul As Integer, taki As String, no As Integer, hane As Integer, Optional sira As Integer = 1)
        db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (@0, @1, @2, @3, @4)", modul, sira, taki, no, hane)
    End Sub

    Private Function Servis(serNo As String, ParamArray arizalar As String()) As ModelSatisSonrasiHizmet.TSERVIS
        ' Builds a request with status 1, and one fault per code given, each described as the code
        ' plus " arızası".
        Return New ModelSatisSonrasiHizmet.TSERVIS With {.SERNO = serNo, .SERDURUM = 1, .SERCARKOD = "C1", .SERTAR = #5/20/2024#, .SERSTKKOD = "M1", .SERILKKULKOD = "AYSE",
            .TSERVISARIZA = arizalar.Select(Function(a) New ModelSatisSonrasiHizmet.TSERVISARIZA With {.ARIZAKOD = a, .ARIZAACIK = a & " arızası"}).ToList()}
    End Function

    <Fact>
    Public Sub CreateServis_EvrakNoKilitArizalarVeGuncelleme()
        ' Prefix SR, next number 42 and width 6 give SR000042.
        Evrak(124, "SR", 42, 6)
        ' The lock row for module 124 holds 5 before the call.
        db.Yaz("INSERT INTO LOCKTABLE(LOCKMODUL, LOCKDEGER) VALUES (@0, @1)", 124, 5)
        Dim m As New ManageSatisSonrasiHizmet(db.Command, db.Master, "AYSE", db.Sirket)
        Dim s = Servis("", "A1", "A2")
        Dim r = m.CreateServis(s).Single()
        ' The drawn number is also written back into the model's SERNO.
        Assert.Equal("1:SR000042:SR000042", $"{r.RefNo}:{r.EvrakNo}:{s.SERNO}")
        Assert.Equal({"1:SR000042:1:C1:M1:2024-05-20:AYSE"}, Satirlar("SELECT SERID, SERNO, SERDURUM, SERCARKOD, SERSTKKOD, SERTAR, SERILKKULKOD FROM TSERVIS"))
        ' Both faults are attached to request 1.
        Assert.Equal({"1:A1:A1 arızası", "1:A2:A2 arızası"}, Satirlar("SELECT SERFISID, ARIZAKOD, ARIZAACIK FROM TSERVISARIZA ORDER BY 2"))
        ' The counter moves on; the lock row is taken (deleted) and put back free; the log names the request.
        Assert.Equal({"43"}, Satirlar("SELECT EVRNO FROM EVRAKNO"))
        Assert.Equal({"124:0"}, Satirlar("SELECT LOCKMODUL, LOCKDEGER FROM LOCKTABLE"))
        Assert.Equal({"124:1:AYSE"}, Satirlar("SELECT SIRLOGMODUL, SIRLOGKYTREFNO, SIRLOGILKKULKOD FROM SIRKETLOG"))

        ' An update keeps the status, replaces the faults and draws no number.
        s.SERID = 1 : s.SERDURUM = 3 : s.SERCARKOD = "C2" : s.SERTAR = #5/20/2024 14:30# : s.SERSONTAR = #5/21/2024 09:15#
        s.TSERVISARIZA = Servis("", "A3").TSERVISARIZA
        ' The same ref and document number come back, because nothing new is drawn.
        Assert.Equal("1:SR000042", String.Join(":", m.CreateServis(s).Select(Function(x) $"{x.RefNo}:{x.EvrakNo}")))
        ' The status stays 1, while the account changes to C2.
        Assert.Equal({"1:SR000042:1:C2"}, Satirlar("SELECT SERID, SERNO, SERDURUM, SERCARKOD FROM TSERVIS"))
        ' The dates keep their time, as on the first save.
        Assert.Equal({"20.05.2024 14:30", "21.05.2024 09:15"}, db.Oku("SELECT SERTAR, SERSONTAR FROM TSERVIS").Rows(0).ItemArray.Select(Function(v) CDate(v).ToString("dd.MM.yyyy HH:mm")))
        Assert.Equal({"1:A3"}, Satirlar("SELECT SERFISID, ARIZAKOD FROM TSERVISARIZA"))
        ' The counter is still 43, and there is still a single lock row.
        Assert.Equal({"43:1"}, Satirlar("SELECT EVRNO, (SELECT COUNT(*) FROM LOCKTABLE) FROM EVRAKNO"))
    End Sub

    <Fact>
    Public Sub CreateServis_VerilenNumaraEksikVeTasanSayac()
        Dim m As New ManageSatisSonrasiHizmet(db.Command, db.Master, "AYSE", db.Sirket)
        ' Saves a single request and returns its document number.
        Dim no = Function(s As ModelSatisSonrasiHizmet.TSERVIS) m.CreateServis(s).Single().EvrakNo
        ' No counter row: the request is saved without a number.
        Assert.Equal("", no(Servis("")))
        Evrak(124, "SR", 1234567, 6)
        ' A number given by the caller is kept and leaves the counter alone.
        Assert.Equal("X-1", no(Servis("X-1")))
        ' The counter is untouched at 1234567.
        Assert.Equal(1234567, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))
        ' A number longer than the width leaves only the prefix, and the counter still moves on.
        Assert.Equal("SR", no(Servis("")))
        ' All three requests are kept with ids 1 to 3, including the one without a number.
        Assert.Equal({"1:", "2:X-1", "3:SR"}, Satirlar("SELECT SERID, SERNO FROM TSERVIS ORDER BY 1"))
        Assert.Equal(1234568, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))
    End Sub

    <Fact>
    Public Sub CreateServisAktivite_ParcalarGuncellemeVeDurumZorunlu()
        Dim m As New ManageSatisSonrasiHizmet(db.Command, db.Master, "AYSE", db.Sirket)
        ' Builds a part line whose amount is miktar × 12.5: 2 gives 25, 1.5 gives 18.75, and 4
        ' gives 50.
        Dim parca = Function(kod As String, miktar As Decimal) New ModelSatisSonrasiHizmet.TSERVISHARPAR With {.SERHARPARKOD = kod, .SERHARPARMIKTAR = miktar, .SERHARPARFIYAT = 12.5D, .SERHARPARTUTAR = miktar * 12.5D, .SERHARPARDOVKOD = "USD", .SERHARPARDOVKUR = 32.25D, .SERHARPARKODTIP = 1}
        Dim akt As New ModelSatisSonrasiHizmet.TSERVISAKT With {.SERAKTSERID = 7, .SERAKTACIKLAMA = "Ziyaret", .SERAKTARACKM = 125.5D, .SERAKTBASTAR = #6/3/2024#,
            .TSERVISHARPAR = New List(Of ModelSatisSonrasiHizmet.TSERVISHARPAR) From {parca("P1", 2), parca("P2", 1.5D)}}
        ' A visit without a status is refused before anything is written.
        Assert.StartsWith("Lütfen Durum Seçiniz", Assert.Throws(Of Exception)(Function() m.CreateServisAktivite(akt)).Message)
        ' The refused call wrote no visit row.
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM TSERVISAKT")))
        akt.SERAKTDURUM = 2
        Dim r = m.CreateServisAktivite(akt).Single()
        ' The visit gets ref 1 and activity ref 1, and no document number.
        Assert.Equal("1:1:", $"{r.RefNo}:{r.AktiviteRefNo}:{r.EvrakNo}")
        ' Both the first and the last user code are the manager's user.
        Assert.Equal({"1:7:2:125.5:2024-06-03:Ziyaret:AYSE:AYSE"}, Satirlar("SELECT SERAKTID, SERAKTSERID, SERAKTDURUM, SERAKTARACKM, SERAKTBASTAR, SERAKTACIKLAMA, SERAKTILKKULKOD, SERAKTSONKULKOD FROM TSERVISAKT"))
        Assert.Equal({"1:P1:2:12.5:25:USD:32.25:1", "1:P2:1.5:12.5:18.75:USD:32.25:1"},
                     Satirlar("SELECT SERHARPARFISID, SERHARPARKOD, SERHARPARMIKTAR, SERHARPARFIYAT, SERHARPARTUTAR, SERHARPARDOVKOD, SERHARPARDOVKUR, SERHARPARKODTIP FROM TSERVISHARPAR ORDER BY 2"))
        ' The visit is logged under module 124 with ref 1.
        Assert.Equal({"124:1"}, Satirlar("SELECT SIRLOGMODUL, SIRLOGKYTREFNO FROM SIRKETLOG"))

        ' A second visit, then an update of the first: its parts are rebuilt from the list given.
        akt.SERAKTID = 0
        Assert.Equal(2, m.CreateServisAktivite(akt).Single().RefNo)
        akt.SERAKTID = 1 : akt.SERAKTDURUM = 3
        akt.TSERVISHARPAR = New List(Of ModelSatisSonrasiHizmet.TSERVISHARPAR) From {parca("P3", 4)}
        ' The update returns the existing id 1.
        Assert.Equal(1, m.CreateServisAktivite(akt).Single().RefNo)
        Assert.Equal({"1:3", "2:2"}, Satirlar("SELECT SERAKTID, SERAKTDURUM FROM TSERVISAKT ORDER BY 1"))
        ' Visit 1 now has only P3 (4 × 12.5 = 50), while visit 2 keeps its P1 and P2.
        Assert.Equal({"1:P3:50", "2:P1:25", "2:P2:18.75"}, Satirlar("SELECT SERHARPARFISID, SERHARPARKOD, SERHARPARTUTAR FROM TSERVISHARPAR ORDER BY 1, 2"))
    End Sub

    <Fact>
    Public Sub Toplamlar_FisVeSatirToplamlariYazilirSilinir()
        Dim m As New ManageTeklif(db.Command, db.Master, "AYSE", db.Sirket)
        For Each id In {5, 6}
            ' The header supplies the values that the totals take over: id, date, source 101,
            ' account C<id> and document numbers T-<id> and E2.
            Dim fis As New ModelTeklif.TTEKFIS With {.TEKFISID = id, .TEKFISTAR = #5/20/2024#, .TEKFISKAYNAK = 101, .TEKFISCARKOD = "C" & id, .TEKFISEVRAKNO = "T-" & id, .TEKFISEVRAKNO2 = "E2"}
            ' Date, ref number, source, account and document numbers 1 and 2 come from the header.
            m.CreateToplam(New List(Of ModelTeklif.TTEKFISTOPLAM) From {
                New ModelTeklif.TTEKFISTOPLAM With {.TFTKONU = 6759, .TFTREFNO = 99, .TFTCARKOD = "X", .TFTEVRAKNO1 = "X", .TFTTUTAR = 12.5D, .TFTACIKLAMA1 = "EUR", .TFTVADETAR = #6/1/2024#},
                New ModelTeklif.TTEKFISTOPLAM With {.TFTKONU = 6417, .TFTTAMSAYI1 = 2, .TFTEVRAKNO3 = "E3", .TFTACIKLAMA1 = "Nakliye"}}, fis)
            m.CreateHarToplam(New List(Of ModelTeklif.TTEKHARTOPLAM) From {
                New ModelTeklif.TTEKHARTOPLAM With {.THTTAR = #5/21/2024#, .THTREFNO = id * 10, .THTTIPI = id, .THTKONU = 2, .THTSAYI1 = 3.5D, .THTCARKOD = "H", .THTKAYNAK = 101},
                New ModelTeklif.TTEKHARTOPLAM With {.THTREFNO = id * 10, .THTTIPI = id, .THTKONU = 1, .THTACIKLAMA1 = "Koli"}})
        Next
        ' Ordered by topic, 6417 comes first. An unset TFTVADETAR reads back as 1900-01-01, and an
        ' unset amount or integer as 0.
        Assert.Equal({"5:2024-05-20:101:C5:T-5:E2:E3:6417:0:Nakliye:2:1900-01-01", "5:2024-05-20:101:C5:T-5:E2::6759:12.5:EUR:0:2024-06-01"},
                     Satirlar("SELECT TFTREFNO, TFTTAR, TFTKAYNAK, TFTCARKOD, TFTEVRAKNO1, TFTEVRAKNO2, TFTEVRAKNO3, TFTKONU, TFTTUTAR, TFTACIKLAMA1, TFTTAMSAYI1, TFTVADETAR FROM TTEKFISTOPLAM WHERE TFTREFNO=@0 ORDER BY TFTKONU", 5))
        ' Line totals take nothing from the header: the second row has the 1900-01-01 date, no
        ' account and source 0.
        Assert.Equal({"2024-05-21:50:5:2:3.5::H:101", "1900-01-01:50:5:1:0:Koli::0"}, Satirlar("SELECT THTTAR, THTREFNO, THTTIPI, THTKONU, THTSAYI1, THTACIKLAMA1, THTCARKOD, THTKAYNAK FROM TTEKHARTOPLAM WHERE THTTIPI=@0 ORDER BY THTKONU DESC", 5))
        ' Deleting by quote id removes that quote's rows only.
        m.DeleteToplam(5)
        ' The delete matches quote id 5 on TFTREFNO for header totals and on THTTIPI for line
        ' totals.
        m.DeleteHarToplam(5)
        ' Only quote 6's two rows of each kind remain.
        Assert.Equal({"6:6:2:6:6:2"}, Satirlar("SELECT MIN(TFTREFNO), MAX(TFTREFNO), COUNT(*), (SELECT MIN(THTTIPI) FROM TTEKHARTOPLAM), (SELECT MAX(THTTIPI) FROM TTEKHARTOPLAM), (SELECT COUNT(*) FROM TTEKHARTOPLAM) FROM TTEKFISTOPLAM"))
    End Sub

    ''' <summary>Sale order type 203 (open), documents from series 4, tracking numbers from series 6; a quote header, its id back.</summary>
    Private Function Teklif(carTip As String, carKod As String) As Integer
        ' The order setup is seeded only on the first call in a test, while SIPFISTIP is still
        ' empty.
        If db.Deger("SELECT COUNT(*) FROM SIPFISTIP") = 0 Then
            ' @2 fills both code and description, @6 (0) fills every flag after SIPFTIRSFTNO, and
            ' SIPFTEVRAKNO 4 selects series 4.
            db.Yaz("INSERT INTO SIPFISTIP(SIPFTMODUL, SIPFTNO, SIPFTKOD, SIPFTACIKLAMA, SIPFTONAY, SIPFTEVRAKNO, SIPFTDIZDOS, SIPFTIRSFTNO, SIPFTFATFTNO, SIPFTKDVDAHIL, SIPFTMAXSATIR," &
                   " SIPFTOTVFLAG, SIPFTKDVOTVBLOKAJ, SIPFTREZERVAYIR, SIPFTTESLIMKARSILA, SIPFTKESINSIP, SIPFTKAPALISIP, SIPFTEEVRAKNO) VALUES (@0, @1, @2, @2, @3, @4, @5, @6, @6, @6, @6, @6, @6, @6, @6, @6, @6, @6)", 17, 203, "T203", 1, 4, "", 0)
            db.Yaz("INSERT INTO " & db.Master & "..SIPGENFISTIP(SIPGENFTNO, SIPGENFTTIP, SIPGENFTACKAPA, SIPGENFTKAYONC) VALUES (@0, @1, @2, @3)", 203, 2, 1, 2)
            ' Series 4 has prefix S, next number 7 and width 4, which gives order number S0007.
            Evrak(17, "S", 7, 4, 4)
            ' Series 6 has prefix K, next number 1 and width 3, which gives K001 and K002 for the
            ' lines.
            Evrak(17, "K", 1, 3, 6)
            db.Yaz("INSERT INTO TSABITLER(SABITMODUL, SABITKONU, SABITINT) VALUES (@0, @1, @2)", 17, 9, 6)
            ' The config entry added here is cleared in Dispose.
            Islemler.Config.Add(New Lisans.Config)
        End If
        ' @10 (300) is used as both the goods total and the VAT base, with gross total 350 and VAT
        ' 50.
        db.Yaz("INSERT INTO TTEKFIS(TEKFISCARTIP, TEKFISCARKOD, TEKFISCARUNVAN, TEKFISEVRAKNO, TEKFISDEPOKOD, TEKFISKAYNAK, TEKFISCARADR1, TEKFISCARADR2, TEKFISCARADR3, TEKFISODEMESEKLI, TEKFISMALTOP, TEKFISGENTOP, TEKFISKDVMATRAHI, TEKFISKDVTUTARI)" &
               " VALUES (@0, @1, @2, @3, @4, @5, @6, @7, @8, @9, @10, @11, @10, @12)", carTip, carKod, "Teklif Firması", "TK-1", "D1", 101, "Adr 1", "Adr 2", "Adr 3", "Peşin", 300, 350, 50)
        ' Returns the highest quote id, which is the row just written.
        Return CInt(db.Deger("SELECT MAX(TEKFISID) FROM TTEKFIS"))
    End Function

    Private Sub Satir(teklif As Integer, sira As Integer, kod As String, miktar As Decimal, tutar As Decimal, kdvYuz As Decimal)
        ' Price is tutar / miktar and VAT is tutar × kdvYuz / 100, while base and net price take
        ' the amount. Line A gives 200 / 10 = 20 and VAT 40; line B gives 100 / 5 = 20 and VAT 10.
        db.Yaz("INSERT INTO TTEKHAR(TEKHARTEKFISID, TEKHARSIRANO, TEKHARKODTIP, TEKHARSTKKOD, TEKHARMIKTAR, TEKHARFIYAT, TEKHARTUTAR, TEKHARKDVYUZ, TEKHARKDVTUTAR, TEKHARKDVMATRAH, TEKHARNETFIYAT, TEKHARTERMINTAR, TEKHARACIKLAMA)" &
               " VALUES (@0, @1, @2, @3, @4, @5, @6, @7, @8, @6, @6, @9, @10)", teklif, sira, 1, kod, miktar, tutar / miktar, tutar, kdvYuz, tutar * kdvYuz / 100, #7/1/2024#, "Satır " & kod)
    End Sub

    Private Shared Function Onay(durum As TeklifOnayDurum) As List(Of ModelTeklif.TTEKFISONAY)
        ' One approval entry with the given flag, user, message and machine name.
        Return New List(Of ModelTeklif.TTEKFISONAY) From {New ModelTeklif.TTEKFISONAY With {.TEKFISONAYFLAG = durum, .TEKFISONAYKULKOD = "AYSE", .TEKFISONAYKULADI = "Ayşe", .TEKFISONAYMESAJ = "Tamam", .TEKFISONAYPCNAME = "PC1"}}
    End Function

    <Fact>
    Public Sub TeklifOnay_OnaylananTeklifSiparisOlur()
        ' Quote 1 is another one; quote 2 (lines 2 and 3) is approved.
        Satir(Teklif("Kayıtlı", "C0"), 1, "X", 1, 1, 0)
        Dim id = Teklif("Kayıtlı", "C1")
        Satir(id, 1, "A", 10, 200, 20)
        Satir(id, 2, "B", 5, 100, 10)
        ' The row with THTREFNO 3 does not reach the order; only topics 1 and 2 from these rows
        ' appear on line A.
        For Each t In {({2, 1, "Koli", 0}), ({2, 2, "", 3}), ({3, 3, "Yok", 9})}
            db.Yaz("INSERT INTO TTEKHARTOPLAM(THTREFNO, THTTIPI, THTKONU, THTACIKLAMA1, THTSAYI1) VALUES (@0, @1, @2, @3, @4)", t(0), id, t(1), t(2), t(3))
        Next
        db.Yaz("INSERT INTO TTEKFISTOPLAM(TFTREFNO, TFTKONU, TFTTAMSAYI1, TFTACIKLAMA1, TFTTUTAR) VALUES (@0, @1, @2, @3, @4)", id, 6759, 0, "EUR", 500)
        ' Only this quote's property for stock A is copied: Z has no line, and the last row
        ' belongs to quote 1.
        For Each o In {({id, "A", "Renk"}), ({id, "Z", "Boy"}), ({1, "A", "Eski"})}
            db.Yaz("INSERT INTO TSTKHAROZELLIK(STKFISID, STKMODUL, STKHAROZSTKKOD, STKHAROZELLIK, STKHARDEGER) VALUES (@0, @1, @2, @3, @4)", o(0), 101, o(1), o(2), "D")
        Next
        ' Of the two notes, only the one with ACIKTIP "2" is copied to the order.
        For Each a In {({"2", 1, "Not 1"}), ({"1", 2, "İç not"})}
            db.Yaz("INSERT INTO ACIKLAMALAR(ACIKMODUL, ACIKKONU, ACIKTIP, ACIKKOD, ACIKREFNO, ACIKITEMNO, ACIKDETAY) VALUES (@0, @1, @2, @3, @4, @5, @6)", 101, 7, a(0), "K", id, a(1), a(2))
        Next
        ' A payment plan is not copied while the finance setting is off.
        db.Yaz("INSERT INTO TODEMEPLAN(ODEKAYNAKREFNO, ODEMODUL, ODETIP, ODETUTAR) VALUES (@0, @1, @2, @3)", id, 101, "Çek", 100)

        Dim m As New ManageTeklif(db.Command, db.Master, "AYSE", db.Sirket)
        ' The approved quote returns the new order's ref, which is 1.
        Assert.Equal(1, m.TeklifOnay(id, 203, Moduller.Teklif, Onay(TeklifOnayDurum.Onaylandi)))
        ' The order takes S0007 and the quote's number as its second number, order type 203,
        ' source 17, and the quote's depot, addresses, payment text and totals.
        Assert.Equal({"1:S0007:TK-1:C1:Teklif Firması:203:17:D1:Adr 1:Adr 2:Adr 3:Peşin:300:350"},
                     Satirlar("SELECT SIPFISREFNO, SIPFISEVRAKNO1, SIPFISEVRAKNO2, SIPFISCARKOD, SIPFISCARUNVAN, SIPFISTIPI, SIPFISKAYNAK, SIPFISANADEPO, SIPFISADRES1, SIPFISADRES2, SIPFISADRES3, SIPFISACIKLAMA1, SIPFISMALTOP, SIPFISGENTOPLAM FROM SIPFIS"))
        ' Each line total is amount plus VAT: 200 + 40 = 240 and 100 + 10 = 110. Tracking numbers
        ' run K001 and K002.
        Assert.Equal({"1:1:A:Satır A:10:20:200:40:240:D1:K001:2024-07-01", "1:2:B:Satır B:5:20:100:10:110:D1:K002:2024-07-01"},
                     Satirlar("SELECT SIPHARREFNO, SIPHARSIRANO, SIPHARSTKKOD, SIPHARACIKLAMA1, SIPHARMIKTAR, SIPHARFIYAT, SIPHARTUTAR, SIPHARKDVTUTAR, SIPHARTOPLAMTUT, SIPHARDEPOKOD, SIPHARTAKIPNO, SIPHARTERMINTAR FROM SIPHAR ORDER BY 2"))
        ' Line totals: packaging type and count of line A come from the quote's line totals.
        Assert.Equal({"1:A:0:Koli", "2:A:3:", "5:A:0:"}, Satirlar("SELECT SHTKONU, SHTKARTKOD, SHTSAYI1, SHTACIKLAMA1 FROM TSIPHARTOPLAM WHERE SHTREFNO=1 ORDER BY 1"))
        ' VAT is split by rate, 40 on 200 and 10 on 100, and the 6759 row is copied with 500 and
        ' EUR.
        Assert.Equal({"101:40:200:", "102:10:100:", "6759:500:0:EUR"}, Satirlar("SELECT SPTKONU, SPTTUTAR, SPTMATRAH, SPTACIKLAMA1 FROM SIPFISTOPLAM WHERE SPTKONU IN (101, 102, 6759) ORDER BY 1"))
        Assert.Equal({"1:17:A:Renk"}, Satirlar("SELECT STKFISID, STKMODUL, STKHAROZSTKKOD, STKHAROZELLIK FROM TSTKHAROZELLIK WHERE STKMODUL=17"))
        Assert.Equal({"17:1:2:Not 1"}, Satirlar("SELECT ACIKMODUL, ACIKREFNO, ACIKTIP, ACIKDETAY FROM ACIKLAMALAR WHERE ACIKMODUL=17"))
        ' The approval row, the link from the quote, the won activity on the quote; no plan entry.
        Assert.Equal({"2:AYSE:Ayşe:2:Tamam:PC1"}, Satirlar("SELECT TEKFISONAYREFNO, TEKFISONAYKULKOD, TEKFISONAYKULADI, TEKFISONAYFLAG, TEKFISONAYMESAJ, TEKFISONAYPCNAME FROM TTEKFISONAY"))
        ' Quote 2 now links to order 1, while quote 1 stays at 0.
        Assert.Equal({"1:0", "2:1"}, Satirlar("SELECT TEKFISID, TEKFISSIPREFNO FROM TTEKFIS ORDER BY 1"))
        Assert.Equal({"2:1:101:Kazanıldı:True:Ayşe Tarafından Teklif Kazanıldı:AYSE"}, Satirlar("SELECT TEKAKTREFNO, TEKAKTSIRANO, TEKAKTMODUL, TEKAKTDURUMU, TEKAKTTAMAM, TEKAKTNOT, TEKAKTEKLEYEN FROM TEKAKT"))
        ' The payment plan was not copied because the finance setting is off.
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM FINPLN")))
    End Sub

    <Fact>
    Public Sub TeklifOnay_PotansiyelKartFinansPlaniRedVeBulunamayanTeklif()
        Dim m As New ManageTeklif(db.Command, db.Master, "AYSE", db.Sirket)
        ' An unknown quote gives 0 and writes nothing.
        Assert.Equal(0, m.TeklifOnay(9, 203, Moduller.Teklif, Onay(TeklifOnayDurum.Onaylandi)))
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM SIPFIS")))
        ' A potential card with an empty number that matches a card: the approval stops first.
        db.Yaz("INSERT INTO CARKART(CARKOD, CARUNVAN, CAROZELKARTNO) VALUES (@0, @1, @2), (@3, @4, @5)", "C9", "Gerçek Firma", "P7", "C8", "Boş", "")
        Dim bos = Teklif("Potansiyel", "")
        Satir(bos, 1, "A", 1, 10, 0)
        Assert.Contains("Lütfen Potansiyel Kartı Cari Karta Dönüştürünüz", Assert.Throws(Of Exception)(Function() m.TeklifOnay(bos, 203, Moduller.Teklif, Onay(TeklifOnayDurum.Onaylandi))).Message)
        ' Neither an order nor an approval row was written.
        Assert.Equal("0:0", Satirlar("SELECT (SELECT COUNT(*) FROM SIPFIS), (SELECT COUNT(*) FROM TTEKFISONAY)").Single())
        ' A potential card with a matching card becomes that account; with the finance setting on, plan rows with a type go to FINPLN.
        Dim id = Teklif("Potansiyel", "P7")
        Satir(id, 1, "A", 2, 50, 20)
        ' Two plan rows are added, the second without a type.
        For Each p In {({"Çek", 120.5D}), ({"", 80D})}
            db.Yaz("INSERT INTO TODEMEPLAN(ODEKAYNAKREFNO, ODEMODUL, ODETIP, ODEVADETAR, ODEACIKLAMA, ODETUTAR, ODEDOVKOD) VALUES (@0, @1, @2, @3, @4, @5, @6)", id, 101, p(0), #8/1/2024#, "Taksit", p(1), "TL")
        Next
        ' This turns on a shared setting, which Dispose resets to 0.
        Params.ParamList.Siparis.GSatisSiparisFinansYayinIzinVer = 1
        Assert.Equal(1, m.TeklifOnay(id, 203, Moduller.Teklif, Onay(TeklifOnayDurum.Onaylandi)))
        ' The order is placed under C9 with its title instead of under P7.
        Assert.Equal({"1:C9:Gerçek Firma"}, Satirlar("SELECT SIPFISREFNO, SIPFISCARKOD, SIPFISCARUNVAN FROM SIPFIS"))
        ' Only the typed plan row reaches FINPLN, with order ref 1 as source id and 17 as source.
        Assert.Equal({"Çek:Tahsilat:Cari:C9:Gerçek Firma:2024-08-01:Taksit:120.5:TL:1:17:TEST"},
                     Satirlar("SELECT FINPLNKATEGORI, FINPLNISLEM, FINPLNKARTTIPI, FINPLNKARTKODU, FINPLNKARTUNVAN, FINPLNVADETAR, FINPLNACIKLAMA, FINPLNTUTAR, FINPLNDDOVIZKODU, FINPLNKAYNAKID, FINPLNKAYNAK, FINPLNILKKULKOD FROM FINPLN"))
        ' A rejected quote becomes no order and gives 0: its approval row and the lost activity only.
        Dim red = Teklif("Kayıtlı", "C1")
        Satir(red, 1, "A", 1, 10, 0)
        db.Yaz("INSERT INTO TODEMEPLAN(ODEKAYNAKREFNO, ODEMODUL, ODETIP, ODETUTAR) VALUES (@0, @1, @2, @3)", red, 101, "Çek", 10)
        ' A rejection writes no order and returns 0.
        Assert.Equal(0, m.TeklifOnay(red, 203, Moduller.Teklif, Onay(TeklifOnayDurum.RedEdildi)))
        ' The counts stay at 1 from the earlier approval, and the quote keeps link 0; its plan row
        ' is not copied even though the setting is on.
        Assert.Equal("1:1:1:0", Satirlar("SELECT (SELECT COUNT(*) FROM SIPFIS), (SELECT COUNT(*) FROM SIPHAR), (SELECT COUNT(*) FROM FINPLN), TEKFISSIPREFNO FROM TTEKFIS WHERE TEKFISID=@0", red).Single())
        ' The rejected quote gets approval flag 1 and an activity marked lost.
        Assert.Equal({$"{red}:1:Kaybedildi:Ayşe Tarafından Teklif Kaybedildi"}, Satirlar("SELECT TEKFISONAYREFNO, TEKFISONAYFLAG, TEKAKTDURUMU, TEKAKTOKMESAJ FROM TTEKFISONAY JOIN TEKAKT ON TEKAKTREFNO=TEKFISONAYREFNO WHERE TEKFISONAYREFNO=@0", red))
    End Sub

End Class
