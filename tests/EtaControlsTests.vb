Imports ElleVel.Obredex.Data.Eta
Imports DepoAyar = ElleVel.Obredex.Params.ParamList.Stok

Public Class EtaControlsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets a fresh database, which
    ''' Dispose releases.
    ''' </summary>
    Private ReadOnly db As New Veritabani
    Private ReadOnly c As New Controls(db.Command)
    Private ReadOnly metinler As New List(Of String)
    ''' <summary>
    ''' Captured at construction and written back in Dispose, because the depot balance setting is
    ''' shared static state that one test changes.
    ''' </summary>
    Private ReadOnly eskiDepoAyari As Integer = DepoAyar.GDepoKartBakiyeKontroluOnayFlagi

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
        DepoAyar.GDepoKartBakiyeKontroluOnayFlagi = eskiDepoAyari
        db.Dispose()
    End Sub

    ''' <summary>Answers the next boxes in order, noting their texts.</summary>
    Private Sub Yanitla(ParamArray cevaplar As DialogResult())
        ' Each box that opens takes the next answer in order and adds its text to metinler. Call
        ' this before the checks, since the boxes are modal.
        Cevapla(cevaplar.Select(Function(x) MesajKutusu(x, metinler)).ToArray())
    End Sub

    <Fact>
    Public Sub Stok_AcikKapaliIzinliVeYok()
        For Each s In {("S1", 1), ("S0", 0), ("S2", 2)}
            db.Yaz("INSERT INTO STKKART(STKKOD, STKCALFLAG) VALUES (@0, @1)", s.Item1, s.Item2)
        Next
        ' The answers go, in order, to the S0 block, the S2 question (OK), the S2 question again
        ' (Cancel) and the not-found box for YOK.
        Yanitla(DialogResult.OK, DialogResult.OK, DialogResult.Cancel, DialogResult.OK)
        ' Flag 1 passes silently and flag 0 refuses after a box. Flag 2 asks: OK returns True and
        ' Cancel returns False.
        Assert.True(c.Stok("S1"))
        Assert.False(c.Stok("S0"))
        Assert.True(c.Stok("S2"))
        Assert.False(c.Stok("S2"))
        Assert.False(c.Stok("YOK"))
        Assert.Equal({"S0 Kodlu Stok Kartı Çalışma Durumu Kapalı Olarak İşaretlenmiş ...",
                      "S2 Kodlu Stok Kartı İzne Bağlı Olarak Çalışmaktadır.",
                      "S2 Kodlu Stok Kartı İzne Bağlı Olarak Çalışmaktadır.",
                      "YOK Kodlu Stok Kartı Tabloda Bulunamadı ..."}, metinler)
    End Sub

    <Fact>
    Public Sub VarlikKontrolleri_TekKayitKabulYokVeTekrarRed()
        ' These look up a code by count, show no box and accept exactly one row.
        Dim kontroller As (Tablo As String, Kolon As String, Kontrol As Func(Of String, Boolean))() = {
            ("STKGRUP", "STKGRPKOD", Function(k) c.StokGrup(k)), ("HIZMET", "HIZKOD", Function(k) c.Hizmet(k)),
            ("DEPO", "DEPKOD", Function(k) c.Depo(k)), ("PARTI", "PARTIKOD", Function(k) c.Parti(k)),
            ("SATKART", "SATKOD", Function(k) c.Potansiyel(k)), ("KASAKART", "KASKOD", Function(k) c.Kasa(k)),
            ("SATPLSKART", "SATPLSKOD", Function(k) CBool(c.SaticiKarti(k))), ("MASRAFMER", "MASMERKOD", Function(k) CBool(c.MasrafMerkezi(k)))}
        ' Each table gets A1 once and A2 twice, so True means exactly one matching row; zero rows
        ' and two rows both give False.
        For Each k In kontroller
            For Each kod In {"A1", "A2", "A2"}
                db.Yaz("INSERT INTO " & k.Tablo & "(" & k.Kolon & ") VALUES (@0)", kod)
            Next
            Assert.True(k.Kontrol("A1"), k.Tablo)
            Assert.False(k.Kontrol("A2"), k.Tablo)
            Assert.False(k.Kontrol("YOK"), k.Tablo)
        Next
        ' Depot codes compare case-sensitively; a closed lot is still found.
        Assert.False(c.Depo("a1"))
        db.Yaz("UPDATE PARTI SET PARTICALFLAG=0")
        Assert.True(c.Parti("A1"))
        ' None of these checks opens a box.
        Assert.Empty(metinler)
    End Sub

    <Fact>
    Public Sub NitelikliMi_YalnizOzelKartNoBosOlanDegil()
        db.Yaz("INSERT INTO SATKART(SATKOD, SATOZELKARTNO) VALUES ('P1', ''), ('P2', 'OZ7')")
        ' Only an empty special-card number gives False; a code with no row at all gives True.
        Assert.False(c.NitelikliMi("P1"))
        Assert.True(c.NitelikliMi("P2"))
        Assert.True(c.NitelikliMi("YOK"))
    End Sub

    <Fact>
    Public Sub Cari_CalismaKaraListeVeUyari()
        For Each s In {("C1", 1, 0, ""), ("C0", 0, 0, ""), ("C2", 2, 0, ""), ("CK", 0, 1, ""), ("CU", 1, 1, "Vadesi geçmiş")}
            db.Yaz("INSERT INTO CARKART(CARKOD, CARCALFLAG, CARKARALISTEFLAG, CARUYARI) VALUES (@0, @1, @2, @3)", s.Item1, s.Item2, s.Item3, s.Item4)
        Next
        Const kapali = "Seçmiş Olduğunuz Cari Çalışma Durumu Kapalı ..."
        Const kara = "Seçmiş Olduğunuz Cari Kara Liste Olarak İşaretlenmiş." & vbCrLf & "Yinede Cariyi Seçmek İstediğinizden Emin Misiniz ... "
        ' The seven answers go to: the C0 block, the C2 question (Cancel), the CK closed block,
        ' the CK blacklist question (OK), the CU blacklist question (Cancel), the CU warning and
        ' the YOK not-found box.
        Yanitla(DialogResult.OK, DialogResult.Cancel, DialogResult.OK, DialogResult.OK, DialogResult.Cancel, DialogResult.OK, DialogResult.OK)
        Assert.True(c.Cari("C1"))
        Assert.False(c.Cari("C0"))
        ' Flag 2 asks, and the Cancel answer refuses the card.
        Assert.False(c.Cari("C2"))
        ' The blacklist answer replaces the working-state result; the warning shows either way.
        Assert.True(c.Cari("CK"))
        ' CU is open but blacklisted: Cancel on the question gives False, and its CARUYARI text
        ' still shows afterwards.
        Assert.False(c.Cari("CU"))
        Assert.False(c.Cari("YOK"))
        Assert.Equal({kapali, "Seçmiş Olduğunuz Cari İzine Bağlı Çalışmaktadır." & vbCrLf & "Yinede Cariyi Seçmek İstediğinizden Emin Misiniz ...",
                      kapali, kara, kara, "Vadesi geçmiş", "Cari Kart Bulunamadı ..."}, metinler)
    End Sub

    <Fact>
    Public Sub Banka_AcikKapaliIzinliVeYok()
        For Each s In {("B1", 1), ("B0", 0), ("B2", 2)}
            db.Yaz("INSERT INTO BANKHESAP(BANHESKOD, BANHESCALFLAG) VALUES (@0, @1)", s.Item1, s.Item2)
        Next
        ' The answers go to the B0 block, the B2 question (OK) and the YOK not-found box.
        Yanitla(DialogResult.OK, DialogResult.OK, DialogResult.OK)
        Assert.True(c.Banka("B1"))
        Assert.False(c.Banka("B0"))
        Assert.True(c.Banka("B2"))
        Assert.False(c.Banka("YOK"))
        Assert.Equal({"Seçmiş Olduğunuz Banka Hesabı Çalışma Durumu Kapalı ...",
                      "Seçmiş Olduğunuz Banka Hesabı İzine Bağlı Çalışmaktadır." & vbCrLf & "Yinede Banka Hesabını Seçmek İstediğinizden Emin Misiniz ...",
                      "Banka Hesabı Bulunamadı ..."}, metinler)
    End Sub

    <Fact>
    Public Sub Muhasebe_YalnizAltHesabiOlmayan()
        For Each s In {("120", 1), ("120 01", 1), ("121", 0), ("1210", 1)}
            db.Yaz("INSERT INTO MUHHESAP(MUHKOD, MUHCALFLAG) VALUES (@0, @1)", s.Item1, s.Item2)
        Next
        Yanitla(DialogResult.OK)
        ' "120" has the row "120 01" under it, so it is refused with a box; the leaf "120 01"
        ' passes.
        Assert.False(c.Muhasebe("120"))
        Assert.True(c.Muhasebe("120 01"))
        ' "1210" is no sub-account of "121", and the closed flag is read but not used.
        Assert.True(c.Muhasebe("121"))
        ' A missing account returns False without a box, so only one text is collected.
        Assert.False(c.Muhasebe("YOK"))
        Assert.Equal({"Belirtmiş Olduğunuz Muhasebe Hesabı Alt Seviyesi Mevcut ..."}, metinler)
    End Sub

    <Fact>
    Public Sub KasaCalisma_GunHaftaAyYil()
        TurkceKultur()
        ' Six OK answers cover the six refused dates; the accepted dates open no box.
        Yanitla(DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.OK)
        Assert.True(c.KasaCalisma(1, Now))
        Assert.False(c.KasaCalisma(1, Now.AddDays(-1)))
        ' The week starts on Monday in Turkish; the same weekday weeks apart is another week.
        Dim haftaBasi = Today.AddDays(-((7 + Today.DayOfWeek - DayOfWeek.Monday) Mod 7))
        Assert.True(c.KasaCalisma(2, haftaBasi))
        Assert.False(c.KasaCalisma(2, haftaBasi.AddDays(-1)))
        Assert.False(c.KasaCalisma(2, Now.AddDays(-21)))
        ' Two years back in the same month still fails the month check, so the year takes part in
        ' it.
        Assert.False(c.KasaCalisma(3, Now.AddYears(-2)))
        Assert.False(c.KasaCalisma(3, Now.AddMonths(-1)))
        Assert.True(c.KasaCalisma(4, New Date(Now.Year, 1, 1)))
        Assert.False(c.KasaCalisma(4, Now.AddYears(1)))
        ' Kind 5 accepts even a date years back and opens no box.
        Assert.True(c.KasaCalisma(5, New Date(2001, 1, 1)))
        Dim kutu = "Seçmiş Olduğunuz Kasa Kartı " & vbCrLf & "Çalışılan "
        Assert.Equal({kutu & "Günde Değil ...", kutu & "Haftada Değil ...", kutu & "Haftada Değil ...", kutu & "Ayda Değil ...", kutu & "Ayda Değil ...", kutu & "Yılda Değil ..."}, metinler)
    End Sub

    <Fact>
    Public Sub DepoBakiye_AsimAyaraGore()
        ' The two D1 rows add up to a balance of 10; the D2 row does not count for D1.
        db.Yaz("INSERT INTO DEPSTKKART(DEPSTKSTKKOD, DEPSTKDEPOKOD, DEPSTKBAKIYE) VALUES ('S1', 'D1', 6), ('S1', 'D1', 4), ('S1', 'D2', 50)")
        DepoAyar.GDepoKartBakiyeKontroluOnayFlagi = DepoAyar.GDepoKartBakiyeKontroluOnayFlagEnum.Engelle
        Yanitla(DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.Cancel)
        ' Under Engelle, an amount equal to the balance, which leaves exactly zero, passes; 12
        ' would leave -2 and is refused.
        Assert.True(c.DepoBakiye("S1", "D1", 10))
        Assert.False(c.DepoBakiye("S1", "D1", 12))
        ' No balance row counts as 0.
        Assert.False(c.DepoBakiye("S1", "D9", 1))
        DepoAyar.GDepoKartBakiyeKontroluOnayFlagi = DepoAyar.GDepoKartBakiyeKontroluOnayFlagEnum.OnaysizGecis
        ' OnaysizGecis lets an overdraw through without a box.
        Assert.True(c.DepoBakiye("S1", "D1", 12))
        DepoAyar.GDepoKartBakiyeKontroluOnayFlagi = DepoAyar.GDepoKartBakiyeKontroluOnayFlagEnum.Sor
        ' Sor asks the user: OK accepts 12.5 and Cancel refuses 11.
        Assert.True(c.DepoBakiye("S1", "D1", 12.5D))
        Assert.False(c.DepoBakiye("S1", "D1", 11))
        DepoAyar.GDepoKartBakiyeKontroluOnayFlagi = 99
        ' An unknown setting value refuses the amount without a box, so only four texts are
        ' collected.
        Assert.False(c.DepoBakiye("S1", "D1", 11))
        Const engel = "Depo Bakiyesi Sıfırın Altına Düşüyor Fiş Kayıt Edilemez ..."
        ' The question shows the balance with eight decimals and the amount in Turkish form, e.g.
        ' 12.5D as "12,5".
        Dim soru = Function(m As String) "Stok Bakiyesi Sıfırın Altına Düşüyor, Emin Misiniz ..." & vbCrLf & "Stok Kodu : S1" & vbCrLf & "Bakiye : 10,00000000" & vbCrLf & "Fiş Miktarı : " & m
        Assert.Equal({engel, engel, soru("12,5"), soru("11")}, metinler)
    End Sub

End Class
