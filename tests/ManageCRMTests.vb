Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports CrmAyar = ElleVel.Obredex.Params.ParamList.CRM

Public Class ManageCRMTests
    Implements IDisposable

    ''' <summary>
    ''' Owned by the test class and released in Dispose; every seed row and every ManageCRM built
    ''' here goes through its Command and Master.
    ''' </summary>
    Private ReadOnly db As New Veritabani
    ''' <summary>
    ''' Islemler.KulDepartman and the CRM department setting are shared state that the tests change,
    ''' so their starting values are kept here and written back in Dispose.
    ''' </summary>
    Private ReadOnly eskiDepartman As String = Islemler.KulDepartman
    Private ReadOnly eskiAyar As Integer = CrmAyar.GDepartmanAktiviteGor

    Public Sub New()
        ' MUDUR is alone in Yönetim, K1 and K2 share Satış and K3 is in Destek, so with the
        ' department setting on K1 gains K2's activities but not K3's.
        For Each k In {("MUDUR", "Yönetim"), ("K1", "Satış"), ("K2", "Satış"), ("K3", "Destek")}
            db.Yaz("INSERT INTO " & db.Master & "..TKULDETAY(KULKOD, KULDEPARTMAN) VALUES (@0, @1)", k.Item1, k.Item2)
        Next
        db.Yaz("INSERT INTO TTEKFIS(TEKFISCARKOD, TEKFISCARUNVAN) VALUES (@0, @1), (@2, @3)", "C1", "Ege Ltd", "C2", "Marmara AŞ")
        db.Yaz("INSERT INTO TSERVIS(SERCARKOD) VALUES (@0)", "C1")
        db.Yaz("INSERT INTO CARKART(CARKOD, CARUNVAN) VALUES (@0, @1), (@2, @3)", "C1", "Ege Ltd", "C2", "Marmara AŞ")
        db.Yaz("INSERT INTO SATKART(SATKOD, SATUNVAN) VALUES (@0, @1)", "P1", "Aday AŞ")
        ' Address item 1 for C2; the pending-activity test expects İzmir, Türkiye and Bornova on
        ' C2's row.
        db.Yaz("INSERT INTO ADRESLER(ADRMODUL, ADRKOD1, ADRITEMNO, ADRIL, ADRULKE, ADRILCE) VALUES (@0, @1, @2, @3, @4, @5)", 2, "C2", 1, "İzmir", "Türkiye", "Bornova")
        ' Uses C2's activity key (RefNo 0, SiraNo 1); the pending-activity test expects YORUM 1 on
        ' that row.
        db.Yaz("INSERT INTO TEKAKTACIK(TEKACIKKOD, TEKACIKREFNO, TEKACIKSIRANO) VALUES (@0, @1, @2)", "C2", 0, 1)
        ' Module, RefNo, Kod, SiraNo, done, state, last update, related salesperson.
        For Each a In {(101, 1, "TK1", 1, 0, "Görüşülüyor", #2024-03-05#, "K1"), (101, 2, "TK2", 1, 0, "Kazanıldı", #2024-03-05#, "K1"),
                       (2, 0, "C2", 1, 0, "Arandı", #2024-03-06#, "K2"), (2, 0, "C1", 1, 1, "Arandı", #2024-03-10 17:45#, "K1"),
                       (43, 0, "P1", 1, 0, "Ziyaret", #2024-03-07#, "K3"), (124, 1, "C1", 2, 0, "Açık", #2024-03-08#, "K1")}
            ' The activity and its salesperson row are written with the same module, RefNo, code
            ' and SiraNo, so each pair matches on that key.
            db.Yaz("INSERT INTO TEKAKT(TEKAKTMODUL, TEKAKTREFNO, TEKAKTKOD, TEKAKTSIRANO, TEKAKTTAMAM, TEKAKTDURUMU, TEKAKTGUNCELLEMETAR) VALUES (@0, @1, @2, @3, @4, @5, @6)",
                   a.Item1, a.Item2, a.Item3, a.Item4, a.Item5, a.Item6, a.Item7)
            db.Yaz("INSERT INTO TEKAKTILG(TEKAKTILGMODUL, TEKAKTILGREFNO, TEKAKTILGKOD, TEKAKTILGSIRANO, TEKAKTILGSATKOD) VALUES (@0, @1, @2, @3, @4)",
                   a.Item1, a.Item2, a.Item3, a.Item4, a.Item8)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs even after a failed assert because Dispose still runs; KULYONETICI is set to 0
        ' rather than restored.
        Islemler.KulDepartman = eskiDepartman
        Islemler.KulInfo.KULYONETICI = 0
        CrmAyar.GDepartmanAktiviteGor = eskiAyar
        db.Dispose()
    End Sub

    ''' <summary>
    ''' The manager flag is global and is set before construction; building a ManageCRM also sets
    ''' Islemler.KulDepartman to the user's department, as the asserts on Yönetim and Satış show.
    ''' </summary>
    Private Function Crm(kulKod As String, Optional yonetici As Boolean = False) As ManageCRM
        Islemler.KulInfo.KULYONETICI = If(yonetici, 1, 0)
        Return New ManageCRM(db.Command, db.Master, kulKod, "Ad", db.Sirket)
    End Function

    ''' <summary>Kod, type label and resolved customer of each row, sorted.</summary>
    Private Shared Function Ozet(t As DataTable) As String()
        ' Ordinal sorting makes the comparison independent of query order and culture, e.g.
        ' C1|Servis sorts before C2|Müşteri and P1 before TK1.
        Return t.AsEnumerable().Select(Function(r) $"{r("TEKAKTKOD")}|{r("AKTTIP")}|{r("CARKOD")}|{r("CARUNVAN")}").OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub BekleyenAktivite_YoneticiKullaniciVeDepartman()
        ' With no filter a manager gets every open activity; the done C1 row is left out, and so
        ' is TK2.
        Dim tumu = Crm("MUDUR", True).BekleyenAktiviteGetir(Nothing)
        Assert.Equal({"C1|Servis|C1|Ege Ltd", "C2|Müşteri|C2|Marmara AŞ", "P1|Müşteri Adayı|P1|Aday AŞ", "TK1|Teklif|C1|Ege Ltd"}, Ozet(tumu))
        Dim c2 = tumu.AsEnumerable().Single(Function(r) r("TEKAKTKOD").ToString() = "C2")
        Assert.Equal("1|İzmir|Türkiye|Bornova", $"{c2("YORUM")}|{c2("ADRIL")}|{c2("ADRULKE")}|{c2("ADRILCE")}")
        Assert.Equal("Yönetim", Islemler.KulDepartman)
        Assert.Equal({"C2|Müşteri|C2|Marmara AŞ"}, Ozet(Crm("MUDUR", True).BekleyenAktiviteGetir("C2")))
        ' A plain user sees his own; with the department setting on, his department's too.
        Dim k1 = Crm("K1")
        Assert.Equal("Satış", Islemler.KulDepartman)
        ' An empty filter acts as none; K1 sees his open TK1 and the C1 service activity, while
        ' his done C1 row stays out.
        Assert.Equal({"C1|Servis|C1|Ege Ltd", "TK1|Teklif|C1|Ege Ltd"}, Ozet(k1.BekleyenAktiviteGetir("")))
        CrmAyar.GDepartmanAktiviteGor = 1
        ' Satış adds K2's C2; P1 belongs to K3 in Destek and stays hidden.
        Assert.Equal({"C1|Servis|C1|Ege Ltd", "C2|Müşteri|C2|Marmara AŞ", "TK1|Teklif|C1|Ege Ltd"}, Ozet(k1.BekleyenAktiviteGetir("")))
        ' The calls leave no parameters on the shared command, so later queries on db.Command
        ' start without stale ones.
        Assert.Equal(0, db.Command.Parameters.Count)
    End Sub

    <Fact>
    Public Sub TamamlananAktivite_TarihAraligiVeKullanici()
        ' Only the C1 row with TEKAKTTAMAM 1 is done, and it is labelled Müşteri.
        Assert.Equal({"C1|Müşteri|C1|Ege Ltd"}, Ozet(Crm("MUDUR", True).TamamlananAktiviteGetir(#2024-03-01#, #2024-03-31#)))
        Dim k1 = Crm("K1")
        ' The end day counts whole; reversed bounds match nothing.
        Assert.Single(k1.TamamlananAktiviteGetir(#2024-03-10#, #2024-03-10#).Rows)
        Assert.Empty(k1.TamamlananAktiviteGetir(#2024-03-11#, #2024-03-31#).Rows)
        Assert.Empty(k1.TamamlananAktiviteGetir(#2024-03-31#, #2024-03-01#).Rows)
        ' K2's only activity, C2, is not done.
        Assert.Empty(Crm("K2").TamamlananAktiviteGetir(#2024-03-01#, #2024-03-31#).Rows)
    End Sub

    <Fact>
    Public Sub TumAktivite_CariVeyaRefNoIleAcikVeTamamlanan()
        Dim mudur = Crm("MUDUR", True)
        ' C1 appears twice, once done as Müşteri and once open as Servis; TK2 is absent here as
        ' well.
        Assert.Equal({"C1|Müşteri|C1|Ege Ltd", "C1|Servis|C1|Ege Ltd", "C2|Müşteri|C2|Marmara AŞ", "P1|Müşteri Adayı|P1|Aday AŞ", "TK1|Teklif|C1|Ege Ltd"},
                     Ozet(mudur.TumAktiviteGetir("", #2024-03-01#, #2024-03-31#)))
        ' Between 6 and 10 March, C1 has the done row from 10 March 17:45 and the service row from
        ' 8 March.
        Assert.Equal({"C1|Müşteri|C1|Ege Ltd", "C1|Servis|C1|Ege Ltd"}, Ozet(mudur.TumAktiviteGetir("C1", #2024-03-06#, #2024-03-10#)))
        ' By reference number: 0 lifts the filter in every branch.
        Assert.Equal({"C1|Servis|C1|Ege Ltd", "TK1|Teklif|C1|Ege Ltd"}, Ozet(mudur.TumAktiviteGetir(1, #2024-03-01#, #2024-03-31#)))
        ' Five rows, the same as the unfiltered code search.
        Assert.Equal(5, mudur.TumAktiviteGetir(0, #2024-03-01#, #2024-03-31#).Rows.Count)
        ' Rights are read at each call: a plain user sees the activities he is related to.
        Assert.Equal({"C1|Müşteri|C1|Ege Ltd", "C1|Servis|C1|Ege Ltd", "TK1|Teklif|C1|Ege Ltd"}, Ozet(Crm("K1").TumAktiviteGetir(CStr(Nothing), #2024-03-01#, #2024-03-31#)))
        ' K2 is linked only to C2.
        Assert.Equal({"C2|Müşteri|C2|Marmara AŞ"}, Ozet(Crm("K2").TumAktiviteGetir(0, #2024-03-01#, #2024-03-31#)))
    End Sub

End Class
