Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Enums

Public Class ManageKasaTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
        Islemler.Config.Clear()
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Cash type 1 (series 2, order 3, direction 1) posting to ledger type 7 (series 3); cash type 2 with
    ''' paired numbers and no ledger; cards K1, K2 on ledger accounts 100 01, 100 02; K3 without one.
    ''' </summary>
    Private Sub Hazirla()
        db.Ekle("KASFISTIP", "KASFTNO, KASFTEVRAKNO, KASFTMUHFTNO", 1, 2, 7, 2, 2, 0)
        db.Ekle(db.Master & "..KASGENFISTIP", "KASGENFTNO, KASGENFTTIP, KASGENFTKAYONC, KASGENFTKARSI, KASGENFTMUH", 1, 1, 3, 0, 1, 2, 2, 3, 1, 0)
        db.Ekle("MUHFISTIP", "MUHFTNO, MUHFTEVRAKNO", 7, 3)
        db.Ekle(db.Master & "..MUHGENFISTIP", "MUHGENFTNO, MUHGENFTTIP, MUHGENFTKAYONC", 7, 1, 2)
        db.Ekle("EVRAKNO", "EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY", 38, 2, "K", 5, 4, 4, 3, "M", 1, 4)
        db.Ekle("KASAKART", "KASKOD, KASADI, KASMUHKODU", "K1", "Bir", "100 01", "K2", "İki", "100 02", "K3", "Üç", Nothing)
        db.Ekle("MUHHESAP", "MUHKOD", "100 01", "100 02")
        Islemler.Config.Add(New Lisans.Config With {.MdlMuhasebe = True})
    End Sub

    Private Shared Function Satir(kod As String, gc As Integer, tutar As Decimal, Optional muh As String = "") As ModelKasaGrup.KASAHAR
        Return New ModelKasaGrup.KASAHAR With {.KASHARKASKOD = kod, .KASHARGCFLAG = gc, .KASHARTUTAR = tutar, .KASHARMUHKOD = muh}
    End Function

    Private Shared Function Fis(tip As Integer, ParamArray satirlar As ModelKasaGrup.KASAHAR()) As ModelKasaGrup.KASAFIS
        Return New ModelKasaGrup.KASAFIS With {.KASFISTAR = #3/15/2024#, .KASFISTIPI = tip, .KASFISKASKOD = "K1", .KASFISKASADI = "Bir",
            .KASFISMASMER = "MM", .KASAHARLIST = satirlar.ToList()}
    End Function

    Private Function Kaydet(ParamArray fisler As ModelKasaGrup.KASAFIS()) As List(Of ManageKasa.IResult)
        Return New ManageKasa(db.Command, db.Master, "AYSE").InsertKasaFis(fisler.ToList())
    End Function

    Private Function Bakiye(kod As String) As String
        Return Satirlar("SELECT KASBORCTOP, KASALACAKTOP, KASBAKIYE FROM KASAKART WHERE KASKOD=@0", kod).Single()
    End Function

    ''' <summary>Rows as space-separated values; decimals without trailing zeros, dates as day.month.</summary>
    Private Function Satirlar(sql As String, ParamArray p As Object()) As String()
        Return db.Oku(sql, p).AsEnumerable().Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDbl(v).ToString(), If(TypeOf v Is Date, CDate(v).ToString("d.M"), v.ToString()))))).ToArray()
    End Function

    <Fact>
    Public Sub InsertKasaFis_NumaraSatirMuhasebeVeBakiye()
        Hazirla()
        Dim f = Fis(1, Satir("", 1, 100, "320 01"), Satir("K2", 2, 40, "320 01"), Satir("", 1, 10))
        Dim sayaclar = Function() Satirlar("SELECT EVRNO FROM EVRAKNO WHERE EVRNOMODUL=38 UNION ALL SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=38")
        Dim r = Kaydet(f).Single()
        Assert.Equal({"1", "0", "1", "K0005"}, {CStr(r.RefNo), CStr(r.KarRefNo), CStr(r.MuhRefNo), r.EvrakNo})
        ' Type, order and direction come from the type; the source defaults to the cash module; totals from the lines.
        Assert.Equal({"1 1 3 38 1 1 K1 K0005 MM 110 40"}, Satirlar("SELECT KASFISREFNO, KASFISTIPI, KASFISKAYONC, KASFISKAYNAK, KASFISGCFLAG, KASFISMUHREFNO, KASFISKASKOD, KASFISEVRAKNO1, KASFISMASMER, KASFISBORCTOP, KASFISALACAKTOP FROM KASAFIS"))
        Assert.Equal({"1 1 K1 1 100 K0005 MM", "1 2 K2 2 40 K0005 MM", "1 3 K1 1 10 K0005 MM"}, Satirlar("SELECT KASHARREFNO, KASHARSIRANO, KASHARKASKOD, KASHARGCFLAG, KASHARTUTAR, KASHAREVRAKNO, KASHARMASMER FROM KASAHAR ORDER BY KASHARSIRANO"))
        ' The lines carry the new ledger voucher's number, as the header does.
        Assert.Equal({"1", "1", "1"}, Satirlar("SELECT KASHARMUHREFNO FROM KASAHAR"))
        ' Each line with a counter account gives two ledger lines: the card's account in the line's direction, the counter account opposite.
        Assert.Equal({"1 M0001 7 38 140 140"}, Satirlar("SELECT MUHFISREFNO, MUHFISNO, MUHFISCINSI, MUHFISKAYNAK, MUHFISBORCTOP, MUHFISALACAKTOP FROM MUHFIS"))
        Assert.Equal({"1 100 01 1 100", "1 320 01 2 100", "2 100 02 2 40", "2 320 01 1 40"}, Satirlar("SELECT MUHHARSIRANO, MUHHARMUHKOD, MUHHARBATIPI, MUHHARTUTAR FROM MUHHAR ORDER BY MUHHARSIRANO, MUHHARMUHKOD"))
        Assert.Equal("110 0 110", Bakiye("K1"))
        Assert.Equal("0 40 -40", Bakiye("K2"))
        Assert.Equal({"6", "2"}, sayaclar())
        ' The log takes the session's user, not the one given to the manager.
        Assert.Equal({"1 TEST"}, Satirlar("SELECT SIRLOGKYTREFNO, SIRLOGILKKULKOD FROM SIRKETLOG WHERE SIRLOGMODUL=38"))
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=38").Rows.Count)

        ' The stored number rewrites the voucher and its ledger voucher (same number, new document number); K1, which lost its lines, is refreshed.
        f.KASAHARLIST = New List(Of ModelKasaGrup.KASAHAR) From {Satir("K2", 1, 30, "320 01")}
        Assert.Equal(1, Kaydet(f).Single().RefNo)
        Assert.Equal({"1 1 K0005 30"}, Satirlar("SELECT KASFISREFNO, KASFISMUHREFNO, KASFISEVRAKNO1, KASFISBORCTOP FROM KASAFIS"))
        Assert.Equal({"1 K2 30"}, Satirlar("SELECT KASHARREFNO, KASHARKASKOD, KASHARTUTAR FROM KASAHAR"))
        Assert.Equal({"1 M0002 30"}, Satirlar("SELECT MUHFISREFNO, MUHFISNO, MUHFISBORCTOP FROM MUHFIS"))
        Assert.Equal({"100 02 1", "320 01 2"}, Satirlar("SELECT MUHHARMUHKOD, MUHHARBATIPI FROM MUHHAR ORDER BY 1"))
        Assert.Equal("0 0 0", Bakiye("K1"))
        Assert.Equal("30 0 30", Bakiye("K2"))
        Assert.Equal({"6", "2"}, sayaclar())
    End Sub

    <Fact>
    Public Sub InsertKasaFis_EvrakNosuzFisSeridenNumaraAlir()
        Hazirla()
        ' A voucher given no document number at all takes the next of its series, as a blank one does.
        Dim f = Fis(1, Satir("", 1, 5))
        f.KASFISEVRAKNO1 = Nothing
        Cevapla(MesajKutusu(DialogResult.OK))
        Assert.Equal("K0005", Kaydet(f).Single().EvrakNo)
        Assert.Equal({"K0005"}, Satirlar("SELECT KASFISEVRAKNO1 FROM KASAFIS"))
    End Sub

    <Fact>
    Public Sub InsertKasaFis_KarsiNumaraKaynakVeHatalar()
        Hazirla()
        ' A type with pairing reserves the next number too and gives blank line counter codes the header's.
        Dim a = Fis(2, Satir("", 1, 50))
        a.KASFISKASKARSIKOD = "K2"
        ' A voucher from another module gets no ledger voucher.
        Dim b = Fis(1, Satir("", 1, 20, "320 01"))
        b.KASFISKAYNAK = Moduller.Fatura
        Assert.Equal({"1 2 0", "3 0 0"}, Kaydet(a, b).Select(Function(x) $"{x.RefNo} {x.KarRefNo} {x.MuhRefNo}"))
        ' The paired voucher mirrors the first: boxes swapped, totals crossed, directions flipped, linked both ways.
        Assert.Equal({"1 2 2 38 K1 K2 50 0", "2 1 2 38 K2 K1 0 50", "3 0 1 3 K1  20 0"}, Satirlar("SELECT KASFISREFNO, KASFISKARREFNO, KASFISTIPI, KASFISKAYNAK, KASFISKASKOD, KASFISKASKARSIKOD, KASFISBORCTOP, KASFISALACAKTOP FROM KASAFIS ORDER BY 1"))
        Assert.Equal({"1 K1 K2 1 50", "2 K2 K1 2 50", "3 K1  1 20"}, Satirlar("SELECT KASHARREFNO, KASHARKASKOD, KASHARKASKARSIKOD, KASHARGCFLAG, KASHARTUTAR FROM KASAHAR ORDER BY 1"))
        Assert.Equal("0 50 -50", Bakiye("K2"))
        Assert.Equal(0, db.Oku("SELECT * FROM MUHFIS").Rows.Count)
        Assert.Equal(4, CInt(db.Deger("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=38")))
        ' Saving it again rewrites both under their numbers; the old and the new counter box are refreshed.
        a.KASFISKASKARSIKOD = "K3"
        a.KASAHARLIST = New List(Of ModelKasaGrup.KASAHAR) From {Satir("", 1, 20)}
        Assert.Equal("1 2", Kaydet(a).Select(Function(x) $"{x.RefNo} {x.KarRefNo}").Single())
        Assert.Equal({"1 K1 1 20", "2 K3 2 20"}, Satirlar("SELECT KASHARREFNO, KASHARKASKOD, KASHARGCFLAG, KASHARTUTAR FROM KASAHAR WHERE KASHARREFNO<3 ORDER BY 1"))
        Assert.Equal("0 0 0", Bakiye("K2"))
        Assert.Equal("0 20 -20", Bakiye("K3"))

        ' A card without a ledger account stops the save silently: Nothing, nothing written, the lock released.
        Assert.Null(Kaydet(Fis(1, Satir("K3", 1, 5, "320 01"))))
        Assert.Equal(3, db.Oku("SELECT * FROM KASAFIS").Rows.Count)
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=38").Rows.Count)

        ' A failure (here an unreachable master database) is shown, not thrown, and gives Nothing.
        Islemler.ApplicationServerPath = GeciciKlasor()
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        Assert.Null(New ManageKasa(db.Command, "YOKMASTER", "AYSE").InsertKasaFis(New List(Of ModelKasaGrup.KASAFIS) From {Fis(1, Satir("", 1, 5))}))
        Assert.Single(metinler)
        Assert.Equal(3, db.Oku("SELECT * FROM KASAFIS").Rows.Count)
    End Sub

    <Fact>
    Public Sub InsertKasa_KartYazarDegistirirVeBakiye()
        Hazirla()
        db.Ekle("KASAHAR", "KASHARKASKOD, KASHARTAR, KASHARGCFLAG, KASHARTUTAR", "K1", #3/1/2024#, 1, 70)
        Dim m As New ManageKasa(db.Command, db.Master, "AYSE")
        m.InsertKasa(New List(Of ModelKasaGrup.KASAKART) From {
            New ModelKasaGrup.KASAKART With {.KASKOD = "K1", .KASADI = "Merkez", .KASMUHKODU = "100 09", .KASBAKIYE = 5, .KASSONTAHTAR = #2/1/2024#},
            New ModelKasaGrup.KASAKART With {.KASKOD = "K4", .KASADI = "Dört", .KASDOVKOD = "USD"}})
        ' The card with the same code is replaced; the balance given is replaced by the refresh from the movements.
        Assert.Equal({"K1 Merkez 100 09  1.2 70 0 70", "K4 Dört  USD 1.1 0 0 0"},
            Satirlar("SELECT KASKOD, KASADI, KASMUHKODU, KASDOVKOD, KASSONTAHTAR, KASBORCTOP, KASALACAKTOP, KASBAKIYE FROM KASAKART WHERE KASKOD IN ('K1', 'K4') ORDER BY 1"))
        Assert.Equal(4, db.Oku("SELECT * FROM KASAKART").Rows.Count)
        Assert.Equal({"K1 AYSE", "K4 AYSE"}, Satirlar("SELECT SIRLOGKYTKODU, SIRLOGILKKULKOD FROM SIRKETLOG WHERE SIRLOGMODUL=38 AND SIRLOGKYTTIPI=1 ORDER BY 1"))
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=38").Rows.Count)
        ' A card that can't be written (here a missing one) is reported to the caller, and the lock released.
        Assert.ThrowsAny(Of Exception)(Sub() m.InsertKasa(New List(Of ModelKasaGrup.KASAKART) From {Nothing}))
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=38").Rows.Count)
    End Sub

    <Fact>
    Public Sub InsertKasaFis_CariFisiVeAyniKasaninMuhasebeKodu()
        Hazirla()
        ' Cash type 3 posts to ledger type 7 and to account type 5.
        db.Ekle("KASFISTIP", "KASFTNO, KASFTEVRAKNO, KASFTMUHFTNO, KASFTCARFTNO", 3, 2, 7, 5)
        db.Ekle(db.Master & "..KASGENFISTIP", "KASGENFTNO, KASGENFTTIP, KASGENFTKAYONC, KASGENFTMUH, KASGENFTCAR", 3, 1, 3, 1, 1)
        db.Ekle("CARFISTIP", "CARFTNO", 5)
        db.Ekle(db.Master & "..CARGENFISTIP", "CARGENFTNO, CARGENFTKAYONC", 5, 6)
        db.Ekle("CARKART", "CARKOD, CARUNVAN", "C1", "Bir", "C2", "İki")
        Islemler.Config(0).MdlCari = True
        Dim Carli = Function(gc As Integer, tutar As Decimal, car As String) As ModelKasaGrup.KASAHAR
                        Dim h = Satir("", gc, tutar, "320 01")
                        h.KASHARCARKOD = car : h.KASHARCARUNVAN = car
                        Return h
                    End Function
        Dim f = Fis(3, Carli(1, 100, "C1"), Carli(2, 30, "C2"), Carli(1, 5, ""))
        Dim r = Kaydet(f).Single()
        Assert.Equal({"1", "1", "1"}, {CStr(r.RefNo), CStr(r.MuhRefNo), CStr(r.CarRefNo)})
        ' Every line of the box takes the box's ledger account, not only the one that looked it up.
        Assert.Equal({"1 100 01 1 100", "1 320 01 2 100", "2 100 01 2 30", "2 320 01 1 30", "3 100 01 1 5", "3 320 01 2 5"},
            Satirlar("SELECT MUHHARSIRANO, MUHHARMUHKOD, MUHHARBATIPI, MUHHARTUTAR FROM MUHHAR ORDER BY MUHHARSIRANO, MUHHARMUHKOD"))
        ' Lines with an account give an account voucher in the opposite direction, linked by its own number; the cash voucher stores it.
        Assert.Equal({"1 5 38 C1 K0005 30 100 1"}, Satirlar("SELECT CARFISREFNO, CARFISTIPI, CARFISKAYNAK, CARFISCARKOD, CARFISEVRAKNO1, CARFISBORCTOP, CARFISALACAKTOP, CARFISTOPREFNO FROM CARFIS"))
        Assert.Equal({"1 C1 2 100 6", "2 C2 1 30 6"}, Satirlar("SELECT CARHARSIRANO, CARHARCARKOD, CARHARGCFLAG, CARHARTUTAR, CARHARKAYONC FROM CARHAR ORDER BY 1"))
        Assert.Equal({"1"}, Satirlar("SELECT KASFISTOPCARREFNO FROM KASAFIS"))
        Assert.Equal("0 100 -100", Satirlar("SELECT CARBORCTOP, CARALACAKTOP, CARBAKIYE FROM CARKART WHERE CARKOD='C1'").Single())

        ' A re-save replaces the account voucher under its number.
        f.KASAHARLIST = New List(Of ModelKasaGrup.KASAHAR) From {Carli(1, 40, "C2")}
        Assert.Equal(1, Kaydet(f).Single().CarRefNo)
        Assert.Equal({"1 C2 2 40"}, Satirlar("SELECT CARHARREFNO, CARHARCARKOD, CARHARGCFLAG, CARHARTUTAR FROM CARHAR"))
        Assert.Equal("0 0 0", Satirlar("SELECT CARBORCTOP, CARALACAKTOP, CARBAKIYE FROM CARKART WHERE CARKOD='C1'").Single())
    End Sub

    <Fact>
    Public Sub DeleteKasaFisHarVeKart()
        Hazirla()
        Islemler.Config(0).MdlMuhasebe = False
        Kaydet(Fis(1, Satir("", 1, 100)), Fis(1, Satir("K2", 2, 40), Satir("", 2, 10)))
        Dim m As New ManageKasa(db.Command, db.Master, "AYSE")
        ' Without the balance flag the lines go and the balance stays.
        m.DeleteKasaHar(1, False)
        Assert.Equal({"1", "2"}, Satirlar("SELECT KASFISREFNO FROM KASAFIS ORDER BY 1"))
        Assert.Equal({"2", "2"}, Satirlar("SELECT KASHARREFNO FROM KASAHAR"))
        Assert.Equal("100 10 90", Bakiye("K1"))
        ' With it, the cards of the deleted lines are refreshed.
        m.DeleteKasaFis(2, True)
        Assert.Equal({"1"}, Satirlar("SELECT KASFISREFNO FROM KASAFIS"))
        Assert.Empty(Satirlar("SELECT * FROM KASAHAR"))
        Assert.Equal("0 0 0", Bakiye("K1"))
        Assert.Equal("0 0 0", Bakiye("K2"))

        ' A card with movements is kept, with a message; without movements the card, its balances and its log go.
        Kaydet(Fis(1, Satir("", 1, 5)))
        db.Ekle("KASMIZDEGER", "KASKOD, KASBORC", "K2", 1)
        db.Ekle("SIRKETLOG", "SIRLOGMODUL, SIRLOGKYTTIPI, SIRLOGKONU, SIRLOGKYTKODU, SIRLOGKYTREFNO", 38, 1, 1, "K2", 0)
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        m.DeleteKasa("K1", True)
        Assert.Equal({"Hareket Görmüş Kasa Kartı Silme İşlemi Yapılamaz ..."}, metinler)
        m.DeleteKasa("K2", True)
        Assert.Equal({"K1", "K3"}, Satirlar("SELECT KASKOD FROM KASAKART ORDER BY 1"))
        Assert.Equal({"K1"}, Satirlar("SELECT DISTINCT KASKOD FROM KASMIZDEGER"))
        Assert.Empty(Satirlar("SELECT * FROM SIRKETLOG WHERE SIRLOGKYTTIPI=1"))
        ' Without the check the card goes in any case, and only the card.
        m.DeleteKasa("K1", False)
        Assert.Equal({"K3"}, Satirlar("SELECT KASKOD FROM KASAKART"))
        Assert.Equal({"K1"}, Satirlar("SELECT DISTINCT KASKOD FROM KASMIZDEGER"))
    End Sub

    <Fact>
    Public Sub FaturaToKasa_FaturaNakitOdemelerindenKasaFisi()
        Hazirla()
        db.Ekle("FATFISTIP", "FATFTNO, FATFTKASFTNO, FATFTACIKLAMA", 4, 1, "SATIŞ")
        ' Cash rows (type 2) of invoice 9; a bank row and another invoice's row are left out.
        db.Ekle("FATFISTOPLAM", "FFTREFNO, FFTTAMSAYI2, FFTKARTKOD, FFTTUTAR, FFTBASLIK, FFTEVRAKNO1, FFTDOVKOD, FFTDOVTUTAR, FFTVADETAR",
             9, 2, "K1", 300, "NAKİT", "N-1", "USD", 10, #1/1/1900#, 9, 2, "K2", 200, "", "", "", 0, #6/30/2024#,
             9, 6, "H1", 999, "", "", "", 0, #6/30/2024#, 8, 2, "K1", 70, "", "", "", 0, #6/30/2024#)
        Dim fatura As New ModelFaturaGrup.FATFIS With {.FATFISREFNO = 9, .FATFISTIPI = 4, .FATFISTAR = #5/10/2024#, .FATFISGCFLAG = 1, .FATFISGENTOPLAM = 500, .FATFISGENDOVTOP = 10,
            .FATFISEVRAKNO1 = "F-9", .FATFISCARKOD = "C1", .FATFISCARUNVAN = "Bir"}
        Dim m As New ManageKasa(db.Command, db.Master, "AYSE")
        Dim r = m.FaturaToKasa(fatura)
        Assert.Equal({"1", "K0005"}, {CStr(r.RefNo), r.EvrakNo})
        ' The header mirrors the invoice's direction and takes the invoice's totals and the first row's cash card.
        Assert.Equal({"1 1 3 2 K1 Bir K0005 F-9 0 500 0 10"}, Satirlar("SELECT KASFISREFNO, KASFISTIPI, KASFISKAYNAK, KASFISGCFLAG, KASFISKASKOD, KASFISKASADI, KASFISEVRAKNO1, KASFISEVRAKNO2, KASFISBORCTOP, KASFISALACAKTOP, KASFISDOVBORCTOP, KASFISDOVALACAKTOP FROM KASAFIS"))
        ' One line per cash row; an unset due date becomes the invoice date.
        Assert.Equal({"1 1 K1 2 300 2 NAKİT C1 N-1 F-9 NO LU SATIŞ İLE Bir USD 10 300 10.5", "1 2 K2 2 200 2  C1  F-9 NO LU SATIŞ İLE Bir  0 200 30.6"},
            Satirlar("SELECT KASHARREFNO, KASHARSIRANO, KASHARKASKOD, KASHARGCFLAG, KASHARTUTAR, KASHARISTIPNO, KASHARISTIPKOD, KASHARCARKOD, KASHAREVRAKNO, KASHARACIKLAMA, KASHARDOVKOD, KASHARDOVTUTAR, KASHARNETTUTAR, KASHARVADETAR FROM KASAHAR ORDER BY KASHARSIRANO"))
        ' The counter is moved through the instance overload, which adds one more.
        Assert.Equal(3, CInt(db.Deger("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=38")))
        ' The boxes written are refreshed.
        Assert.Equal("0 300 -300", Bakiye("K1"))
        Assert.Equal("0 200 -200", Bakiye("K2"))

        ' The invoice's own cash voucher number is reused and the counter left alone; a document number is still used up.
        fatura.FATFISKASREFNO = 40
        r = m.FaturaToKasa(fatura)
        Assert.Equal({"40", "K0006"}, {CStr(r.RefNo), r.EvrakNo})
        Assert.Equal(7, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO WHERE EVRNOMODUL=38")))
        Assert.Equal(3, CInt(db.Deger("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=38")))
        ' Without cash rows nothing is written.
        fatura.FATFISREFNO = 7
        Assert.Equal(0, m.FaturaToKasa(fatura).RefNo)
        Assert.Equal({"1", "40"}, Satirlar("SELECT KASFISREFNO FROM KASAFIS ORDER BY 1"))
        ' A failure after the header (here a row with no due date at all) is passed on, not returned as an empty result.
        db.Ekle("FATFISTOPLAM", "FFTREFNO, FFTTAMSAYI2, FFTKARTKOD, FFTTUTAR", 6, 2, "K1", 5)
        fatura.FATFISREFNO = 6
        Assert.ThrowsAny(Of Exception)(Function() m.FaturaToKasa(fatura))
    End Sub

    <Fact>
    Public Sub BankaToKasa_KasaKartiBasinaBagliFis()
        Hazirla()
        db.Ekle("BANFISTIP", "BANFTNO, BANFTKASFTNO, BANFTCARFTNO", 3, 1, 5)
        db.Ekle(db.Master & "..BANGENFISTIP", "BANGENFTNO, BANGENFTKOD", 3, "BNK")
        ' The document number is taken from the cash series named by the bank type's cash voucher type.
        db.Ekle("EVRAKNO", "EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY", 38, 1, "KB", 1, 3)
        db.Yaz("UPDATE KASAKART SET KASBORCTOP=@0, KASBAKIYE=@0", 999)
        Dim banka As New ModelBankaGrup.BANKAFIS With {.BANFISTAR = #4/2/2024#, .BANFISTIPI = 3, .BANFISGCFLAG = 2, .BANFISEVRAKNO1 = "B-1", .BANFISEVRAKNO3 = "E3",
            .BANKAHAREKET = New List(Of ModelBankaGrup.BANKAHAR) From {
                New ModelBankaGrup.BANKAHAR With {.BANHARISTIPNO = 3, .BANHARISTIPKOD = "NAKIT", .BANHARKARTIP = 2, .BANHARKARKOD = "K1", .BANHARKARUNVAN = "Bir",
                    .BANHARGCFLAG = 1, .BANHARBORC = 300, .BANHARDOVBORC = 30, .BANHARTAR = #4/3/2024#},
                New ModelBankaGrup.BANKAHAR With {.BANHARISTIPNO = 3, .BANHARKARTIP = 2, .BANHARKARKOD = "K2", .BANHARGCFLAG = 2, .BANHARALACAK = 50, .BANHARTAR = #4/4/2024#},
                New ModelBankaGrup.BANKAHAR With {.BANHARISTIPNO = 0, .BANHARKARTIP = 2, .BANHARKARKOD = "K1", .BANHARGCFLAG = 2, .BANHARALACAK = 120, .BANHARTAR = #4/5/2024#},
                New ModelBankaGrup.BANKAHAR With {.BANHARISTIPNO = 4, .BANHARKARTIP = 1, .BANHARKARKOD = "C1", .BANHARGCFLAG = 1, .BANHARBORC = 70}}}
        Dim m As New ManageKasa(db.Command, db.Master, "AYSE")
        Dim r = m.BankaToKasa(banka)
        Assert.Equal({"1", "KB001"}, {CStr(r.RefNo), r.EvrakNo})
        ' One voucher per cash card, all linked to the first; bank credits are the cash debits. The counter skips one number each time.
        Assert.Equal({"1 1 39 2 K1 KB001 B-1 E3 120 300 0 30 1", "3 1 39 2 K2 KB001 B-1 E3 50 0 0 0 1"},
            Satirlar("SELECT KASFISREFNO, KASFISTIPI, KASFISKAYNAK, KASFISGCFLAG, KASFISKASKOD, KASFISEVRAKNO1, KASFISEVRAKNO2, KASFISEVRAKNO3, KASFISBORCTOP, KASFISALACAKTOP, KASFISDOVBORCTOP, KASFISDOVALACAKTOP, KASFISTOPREFNO FROM KASAFIS ORDER BY 1"))
        ' Every line of the card, its direction flipped; the operation-less line goes along.
        Assert.Equal({"1 1 K1 2 300 30 3 BNK,NAKIT EVRAK İLE 3.4 1", "1 2 K1 1 120 0 0 BNK, EVRAK İLE 5.4 1", "3 1 K2 1 50 0 3 BNK, EVRAK İLE 4.4 1"},
            Satirlar("SELECT KASHARREFNO, KASHARSIRANO, KASHARKASKOD, KASHARGCFLAG, KASHARTUTAR, KASHARDOVTUTAR, KASHARISTIPNO, KASHARACIKLAMA, KASHARTAR, KASHARTOPREFNO FROM KASAHAR ORDER BY 1, 2"))
        Assert.Equal(5, CInt(db.Deger("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=38")))
        ' The boxes written are refreshed; the others keep their balance.
        Assert.Equal("120 300 -180", Bakiye("K1"))
        Assert.Equal("50 0 50", Bakiye("K2"))
        Assert.Equal("999 0 999", Bakiye("K3"))

        ' The link number removes them together and refreshes the cards.
        m.DeleteKasaTopRefFis(77, True)
        Assert.Equal(2, db.Oku("SELECT * FROM KASAFIS").Rows.Count)
        m.DeleteKasaTopRefFis(1, True)
        Assert.Empty(Satirlar("SELECT KASFISREFNO FROM KASAFIS UNION ALL SELECT KASHARREFNO FROM KASAHAR"))
        Assert.Equal("0 0 0", Bakiye("K1"))
        Assert.Equal("999 0 999", Bakiye("K3"))
        ' A failure (here a voucher with no line list) is passed on, not returned as an empty result.
        Assert.ThrowsAny(Of Exception)(Function() m.BankaToKasa(New ModelBankaGrup.BANKAFIS With {.BANFISTIPI = 3}))
    End Sub

End Class
