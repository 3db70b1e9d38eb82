Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.Eta.Models.ModelBankaGrup
Imports ElleVel.Obredex.Enums

Public Class ManageBankaTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
        db.Dispose()
    End Sub

    Private Function Yeni() As ManageBanka
        Return New ManageBanka(db.Command, db.Master, "AYSE")
    End Function

    ''' <summary>Rows as space-separated values; decimals without trailing zeros, dates as day.month.</summary>
    Private Function Satirlar(sql As String, ParamArray p As Object()) As String()
        Return db.Oku(sql, p).AsEnumerable().Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDbl(v).ToString(), If(TypeOf v Is Date, CDate(v).ToString("d.M"), v.ToString()))))).ToArray()
    End Function

    Private Function Bakiye(kod As String) As String
        Return Satirlar("SELECT BANHESBORCTOP, BANHESALACAKTOP, BANHESBAKIYE FROM BANKHESAP WHERE BANHESKOD=@0", kod).Single()
    End Function

    ''' <summary>
    ''' Bank type 1: a transfer (paired voucher); type 3: posts account lines to account type 5 and cash
    ''' lines to cash type 1. Both series 2, order 4. Accounts H1, H2, account C1, cash box K1.
    ''' </summary>
    Private Sub Hazirla()
        db.Ekle("BANFISTIP", "BANFTNO, BANFTEVRAKNO, BANFTCARFTNO, BANFTKASFTNO", 1, 2, 0, 0, 3, 2, 5, 1)
        db.Ekle(db.Master & "..BANGENFISTIP", "BANGENFTNO, BANGENFTKOD, BANGENFTKAYONC, BANGENFTKARSI, BANGENFTCAR, BANGENFTKAS", 1, "VIR", 4, 1, 0, 0, 3, "BNK", 4, 0, 1, 1)
        db.Ekle("EVRAKNO", "EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY", 39, 2, "B", 1, 4)
        db.Ekle("BANKHESAP", "BANHESKOD, BANHESADI", "H1", "Bir", "H2", "İki")
        db.Ekle("CARKART", "CARKOD, CARUNVAN", "C1", "Cari")
        db.Ekle("KASAKART", "KASKOD, KASADI", "K1", "Kasa")
    End Sub

    Private Shared Function Har(istip As Integer, kartip As Integer, kod As String, gc As Integer, tutar As Decimal) As BANKAHAR
        Return New BANKAHAR With {.BANHARISTIPNO = istip, .BANHARKARTIP = kartip, .BANHARKARKOD = kod, .BANHARKARUNVAN = kod, .BANHARGCFLAG = gc,
            .BANHARBORC = If(gc = 1, tutar, 0), .BANHARALACAK = If(gc = 2, tutar, 0)}
    End Function

    Private Shared Function Fis(tip As Integer, gc As Integer, ParamArray satirlar As BANKAHAR()) As BANKAFIS
        Return New BANKAFIS With {.BANFISTAR = #4/2/2024#, .BANFISTIPI = tip, .BANFISGCFLAG = gc, .BANFISKAYNAK = Moduller.Banka, .BANFISHESKOD = "H1", .BANFISHESADI = "Bir",
            .BANFISHESKARSIKOD = "H2", .BANFISHESKARSIADI = "İki", .BANKAHAREKET = satirlar.ToList()}
    End Function

    Private Function Kaydet(ParamArray fisler As BANKAFIS()) As String()
        Return Yeni().InsertBankaFis(fisler.ToList()).Select(Function(x) $"{x.RefNo} {x.KarRefNo} {x.EvrakNo} {x.TopCarRefNo} {x.TopKasRefNo}").ToArray()
    End Function

    <Fact>
    Public Sub BankaHesap_OlusturVeHareketliyseSilmez()
        Dim m = Yeni()
        m.CreateBankaHesap(New List(Of BANKHESAP) From {
            New BANKHESAP With {.BANHESKOD = "H1", .BANHESADI = "Bir", .BANHESVADEGUN = 30, .BANHESKOMORAN = 1.5D, .BANHESMUTABAKATTAR = #1/31/2024#, .BANHESHESAPIBANNO = "TR01", .BANHESBAKIYE = 5},
            New BANKHESAP With {.BANHESKOD = "H2"}})
        ' The balance given is replaced by the refresh from the (absent) movements.
        Assert.Equal({"H1 Bir 30 1,5 31.1 TR01 0", "H2  0 0 1.1  0"}, Satirlar("SELECT BANHESKOD, BANHESADI, BANHESVADEGUN, BANHESKOMORAN, BANHESMUTABAKATTAR, BANHESHESAPIBANNO, BANHESBAKIYE FROM BANKHESAP ORDER BY 1"))
        Assert.Equal({"H1", "H2"}, Satirlar("SELECT SIRLOGKYTKODU FROM SIRKETLOG WHERE SIRLOGMODUL=39 AND SIRLOGKYTTIPI=1 ORDER BY 1"))
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=39").Rows.Count)
        Assert.Equal("Lütfen Kayıt Giriniz ...", Assert.Throws(Of Exception)(Sub() m.CreateBankaHesap(New List(Of BANKHESAP))).Message)
        ' A code that exists is replaced.
        m.CreateBankaHesap(New List(Of BANKHESAP) From {New BANKHESAP With {.BANHESKOD = "H2", .BANHESADI = "Yeni"}})
        Assert.Equal({"H2 Yeni"}, Satirlar("SELECT BANHESKOD, BANHESADI FROM BANKHESAP WHERE BANHESKOD='H2'"))

        ' An account with movements is kept, with a message; without, it goes with its balance rows; unchecked, it goes anyway.
        db.Ekle("BANKAHAR", "BANHARHESKOD, BANHARTUTAR", "H1", 10)
        db.Ekle("BANKHESMIZDEGER", "BANHESKOD", "H2")
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        m.DeleteBankaHesap("H1", True)
        Assert.Equal({"Hareket Görmüş Banka Hesabı Silinemez ..."}, metinler)
        m.DeleteBankaHesap("H2", True)
        Assert.Equal({"H1"}, Satirlar("SELECT BANHESKOD FROM BANKHESAP"))
        Assert.Empty(Satirlar("SELECT * FROM BANKHESMIZDEGER"))
        m.DeleteBankaHesap("H1", False)
        Assert.Empty(Satirlar("SELECT * FROM BANKHESAP"))
    End Sub

    <Fact>
    Public Sub InsertBanka_AnaVeritabanindaDegistirirVeSiler()
        Dim m = Yeni()
        m.InsertBanka(New BANKA With {.BANKNO = "12", .BANKADI = "Ziraat"})
        m.InsertBanka(New BANKA With {.BANKNO = "15", .BANKADI = "Halk"})
        m.InsertBanka(New BANKA With {.BANKNO = "12", .BANKADI = "Ziraat Bankası", .BANKACIKLAMA1 = "A"})
        Dim bankalar = Function() Satirlar("SELECT BANKNO, BANKADI, BANKACIKLAMA1 FROM " & db.Master & "..BANKTAN ORDER BY 1")
        Assert.Equal({"12 Ziraat Bankası A", "15 Halk "}, bankalar())
        m.DeleteBanka("12")
        Assert.Equal({"15 Halk "}, bankalar())
        ' A failure is passed on to the caller.
        Assert.ThrowsAny(Of Exception)(Sub() Call New ManageBanka(db.Command, "YOKMASTER", "AYSE").InsertBanka(New BANKA With {.BANKNO = "20"}))
        Assert.Equal({"15 Halk "}, bankalar())
    End Sub

    <Fact>
    Public Sub InsertBankaFis_VirmanCariVeKasa()
        Hazirla()
        Dim virman = Fis(1, 2, Har(1, 0, "", 2, 500), Har(0, 0, "", 1, 9))
        Dim tahsil = Fis(3, 1, Har(4, 1, "C1", 1, 200), Har(3, 2, "K1", 1, 80))
        Assert.Equal({"1 2 B0001 0 0", "3 0 B0002 1 1"}, Kaydet(virman, tahsil))
        ' The transfer writes its mirror under the next number: accounts swapped, totals crossed, linked both ways.
        Assert.Equal({"1 2 1 4 H1 H2 B0001 0 500 0 0", "2 1 1 4 H2 H1 B0001 500 0 0 0", "3 0 3 4 H1 H2 B0002 280 0 1 1"},
            Satirlar("SELECT BANFISREFNO, BANFISKARREFNO, BANFISTIPI, BANFISKAYONC, BANFISHESKOD, BANFISHESKARSIKOD, BANFISEVRAKNO1, BANFISBORCTOP, BANFISALACAKTOP, BANFISTOPCARREFNO, BANFISTOPKASREFNO FROM BANKAFIS ORDER BY 1"))
        ' Lines without an operation are dropped; the others take the header's accounts, number and date, mirrored lines flipped.
        Assert.Equal({"1 1 2 H1 H2 2 500 B0001 2.4 0 0", "2 1 1 H2 H1 1 500 B0001 2.4 0 0", "3 1 0 H1 H2 1 200 B0002 2.4 1 1", "3 2 0 H1 H2 1 80 B0002 2.4 1 1"},
            Satirlar("SELECT BANHARREFNO, BANHARSIRANO, BANHARKARREFNO, BANHARHESKOD, BANHARHESKARSIKOD, BANHARGCFLAG, BANHARTUTAR, BANHAREVRAKNO, BANHARTAR, BANHARTOPCARREFNO, BANHARTOPKASREFNO FROM BANKAHAR ORDER BY 1, 2"))
        ' The account line went to an account voucher and the cash line to a cash voucher, both linked to the bank voucher.
        Assert.Equal({"1 1 C1 200"}, Satirlar("SELECT CARFISREFNO, CARFISTOPREFNO, CARHARCARKOD, CARHARTUTAR FROM CARFIS JOIN CARHAR ON CARHARREFNO=CARFISREFNO"))
        Assert.Equal({"1 1 K1 2 80"}, Satirlar("SELECT KASFISREFNO, KASFISTOPREFNO, KASHARKASKOD, KASHARGCFLAG, KASHARTUTAR FROM KASAFIS JOIN KASAHAR ON KASHARREFNO=KASFISREFNO"))
        Assert.Equal("280 500 -220", Bakiye("H1"))
        Assert.Equal("500 0 500", Bakiye("H2"))
        Assert.Equal({"3", "4"}, Satirlar("SELECT EVRNO FROM EVRAKNO WHERE EVRNOMODUL=39 UNION ALL SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=39"))
        Assert.Equal({"1", "2", "3"}, Satirlar("SELECT SIRLOGKYTREFNO FROM SIRKETLOG WHERE SIRLOGMODUL=39 ORDER BY 1"))
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=39").Rows.Count)

        ' Saving again under the stored number replaces the voucher and its linked vouchers.
        tahsil.BANFISREFNO = 3
        tahsil.BANKAHAREKET = New List(Of BANKAHAR) From {Har(4, 1, "C1", 1, 150)}

        Assert.Equal({"3 0 B0002 2 0"}, Kaydet(tahsil))
        Assert.Equal({"3 150 2 0"}, Satirlar("SELECT BANFISREFNO, BANFISBORCTOP, BANFISTOPCARREFNO, BANFISTOPKASREFNO FROM BANKAFIS WHERE BANFISREFNO=3"))
        Assert.Equal({"3 150"}, Satirlar("SELECT BANHARREFNO, BANHARTUTAR FROM BANKAHAR WHERE BANHARREFNO=3"))
        Assert.Equal({"2 150"}, Satirlar("SELECT CARHARREFNO, CARHARTUTAR FROM CARHAR"))
        Assert.Empty(Satirlar("SELECT KASFISREFNO FROM KASAFIS UNION ALL SELECT KASHARREFNO FROM KASAHAR"))
        Assert.Equal("150 500 -350", Bakiye("H1"))
        Assert.Equal({"3", "4"}, Satirlar("SELECT EVRNO FROM EVRAKNO WHERE EVRNOMODUL=39 UNION ALL SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=39"))
    End Sub

    <Fact>
    Public Sub InsertBankaFis_EvrakNosuzFisSeridenNumaraAlir()
        Hazirla()
        ' A voucher given no document number at all takes the next of its series, as a blank one does.
        Dim f = Fis(1, 2, Har(1, 0, "", 2, 500))
        f.BANFISEVRAKNO1 = Nothing
        Cevapla(MesajKutusu(DialogResult.OK))
        Assert.Equal({"1 2 B0001 0 0"}, Kaydet(f))
        Assert.Equal({"B0001", "B0001"}, Satirlar("SELECT BANFISEVRAKNO1 FROM BANKAFIS"))
    End Sub

    <Fact>
    Public Sub InsertBankaFis_MuhasebeFisi()
        Hazirla()
        ' Bank type 5 posts to ledger type 7; account H1 is on ledger account 102 01.
        db.Ekle("BANFISTIP", "BANFTNO, BANFTEVRAKNO, BANFTMUHFTNO", 5, 2, 7)
        db.Ekle(db.Master & "..BANGENFISTIP", "BANGENFTNO, BANGENFTMUH", 5, 1)
        db.Ekle("MUHFISTIP", "MUHFTNO", 7)
        db.Ekle(db.Master & "..MUHGENFISTIP", "MUHGENFTNO", 7)
        db.Yaz("UPDATE BANKHESAP SET BANHESMUHKODU=@0 WHERE BANHESKOD='H1'", "102 01")
        Dim karsi = Har(4, 1, "C1", 1, 200)
        karsi.BANHARKARMUHKOD = "120 01"
        Dim f = Fis(5, 1, karsi, Har(3, 2, "K1", 2, 50))
        Assert.Equal(1, Yeni().InsertBankaFis(New List(Of BANKAFIS) From {f}).Single().MuhRefNo)
        ' A line with a counter ledger code gives the pair: the account's code in its direction, the counter code opposite.
        Assert.Equal({"1 7 200 200 39"}, Satirlar("SELECT MUHFISREFNO, MUHFISCINSI, MUHFISBORCTOP, MUHFISALACAKTOP, MUHFISKAYNAK FROM MUHFIS"))
        Assert.Equal({"1 102 01 1 200", "1 120 01 2 200"}, Satirlar("SELECT MUHHARSIRANO, MUHHARMUHKOD, MUHHARBATIPI, MUHHARTUTAR FROM MUHHAR ORDER BY 2"))
        Assert.Equal({"1", "1", "1"}, Satirlar("SELECT BANFISMUHREFNO FROM BANKAFIS UNION ALL SELECT BANHARMUHREFNO FROM BANKAHAR"))
        ' Deleting the bank voucher removes its ledger voucher.
        Yeni().DeleteBankaFis(1)
        Assert.Empty(Satirlar("SELECT MUHFISREFNO FROM MUHFIS UNION ALL SELECT MUHHARREFNO FROM MUHHAR"))
    End Sub

    <Fact>
    Public Sub DeleteBankaFis_BagliFislerVeBakiye()
        Hazirla()
        db.Ekle("MUHFIS", "MUHFISREFNO", 7, 8)
        Dim a = Fis(3, 1, Har(4, 1, "C1", 1, 200), Har(3, 2, "K1", 1, 80))
        a.BANFISMUHREFNO = 7
        Kaydet(a, Fis(3, 2, Har(4, 1, "C1", 2, 50)))
        Assert.Equal("280 50 230", Bakiye("H1"))
        Dim m = Yeni()
        ' The lines go and the account is refreshed; the header and its links stay.
        m.DeleteBankaHar(2)
        Assert.Equal({"1", "1"}, Satirlar("SELECT BANHARREFNO FROM BANKAHAR"))
        Assert.Equal({"1", "2"}, Satirlar("SELECT BANFISREFNO FROM BANKAFIS ORDER BY 1"))
        Assert.Equal("280 0 280", Bakiye("H1"))
        ' The voucher goes with its lines and its linked account, cash and ledger vouchers.
        m.DeleteBankaFis(1)
        Assert.Equal({"2"}, Satirlar("SELECT BANFISREFNO FROM BANKAFIS"))
        Assert.Empty(Satirlar("SELECT * FROM BANKAHAR"))
        Assert.Equal({"2"}, Satirlar("SELECT CARFISREFNO FROM CARFIS"))
        Assert.Empty(Satirlar("SELECT * FROM KASAFIS"))
        Assert.Equal({"8"}, Satirlar("SELECT MUHFISREFNO FROM MUHFIS"))
        Assert.Equal("0 0 0", Bakiye("H1"))
        ' A transfer goes with its mirrored voucher, and the counter account is refreshed.
        Kaydet(Fis(1, 2, Har(1, 0, "", 2, 500)))
        Assert.Equal("500 0 500", Bakiye("H2"))
        m.DeleteBankaFis(3)
        Assert.Equal({"2"}, Satirlar("SELECT BANFISREFNO FROM BANKAFIS UNION SELECT BANHARREFNO FROM BANKAHAR"))
        Assert.Equal("0 0 0", Bakiye("H2"))
    End Sub

    <Fact>
    Public Sub FaturatoBanka_FaturaBankaOdemelerindenBankaFisi()
        db.Ekle("FATFISTIP", "FATFTNO, FATFTBANFTNO, FATFTACIKLAMA", 4, 3, "SATIŞ")
        db.Ekle("EVRAKNO", "EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY", 39, 3, "BF", 1, 3)
        db.Ekle("BANKHESAP", "BANHESKOD, BANHESADI", "H1", "Bir")
        ' Bank rows (type 6) of invoice 9, one on an unknown account; a cash row and another invoice's row are left out.
        db.Ekle("FATFISTOPLAM", "FFTREFNO, FFTTAMSAYI2, FFTKARTKOD, FFTTUTAR, FFTBASLIK, FFTEVRAKNO1, FFTDOVKOD, FFTDOVTUTAR, FFTVADETAR",
             9, 6, "H1", 400, "HAVALE", "H-1", "USD", 40, #1/1/1900#, 9, 6, "YOK", 100, "", "", "", 0, #6/30/2024#,
             9, 2, "K1", 50, "", "", "", 0, #6/30/2024#, 8, 6, "H1", 70, "", "", "", 0, #6/30/2024#)
        Dim m = Yeni()
        Assert.Equal({"6 400 H1 Bir", "6 100  "}, m.FatfisToplamGetir("9").AsEnumerable().Select(Function(r) $"{CInt(r("FFTTAMSAYI2"))} {CDbl(r("FFTTUTAR"))} {r("BANHESKOD")} {r("BANHESADI")}"))

        Dim fatura As New ModelFaturaGrup.FATFIS With {.FATFISREFNO = 9, .FATFISTIPI = 4, .FATFISTAR = #5/10/2024#, .FATFISGCFLAG = 2, .FATFISGENTOPLAM = 500, .FATFISGENDOVTOP = 40,
            .FATFISEVRAKNO1 = "F-9", .FATFISCARKOD = "C1", .FATFISCARUNVAN = "Bir"}
        Dim r1 As ManageBanka.IResult = m.FaturatoBanka(fatura)
        Assert.Equal({"1", "BF001"}, {CStr(r1.RefNo), r1.EvrakNo})
        ' The header mirrors the invoice's direction and takes its totals and the first row's account.
        Assert.Equal({"1 3 3 1 H1 Bir BF001 F-9 500 0 40 0"}, Satirlar("SELECT BANFISREFNO, BANFISTIPI, BANFISKAYNAK, BANFISGCFLAG, BANFISHESKOD, BANFISHESADI, BANFISEVRAKNO1, BANFISEVRAKNO2, BANFISBORCTOP, BANFISALACAKTOP, BANFISDOVBORCTOP, BANFISDOVALACAKTOP FROM BANKAFIS"))
        ' One line per bank row; an unset due date becomes the invoice date.
        Assert.Equal({"1 1 H1 1 400 6 HAVALE 6 C1 H-1 F-9 NO LU SATIŞ İLE Bir USD 40 10.5", "1 2  1 100 6  6 C1  F-9 NO LU SATIŞ İLE Bir  0 30.6"},
            Satirlar("SELECT BANHARREFNO, BANHARSIRANO, BANHARHESKOD, BANHARGCFLAG, BANHARTUTAR, BANHARISTIPNO, BANHARISTIPKOD, BANHARKARTIP, BANHARKARKOD, BANHAREVRAKNO, BANHARACIKLAMA, BANHARDOVKOD, BANHARDOVTUTAR, BANHARVADETAR FROM BANKAHAR ORDER BY BANHARSIRANO"))
        ' The counter is moved through the instance overload, which adds one more.
        Assert.Equal(3, CInt(db.Deger("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=39")))
        ' The accounts written are refreshed.
        Assert.Equal("400 0 400", Bakiye("H1"))
        ' Without bank rows nothing is written.
        fatura.FATFISREFNO = 7
        Assert.Equal(0, CType(m.FaturatoBanka(fatura), ManageBanka.IResult).RefNo)
        Assert.Equal(1, db.Oku("SELECT * FROM BANKAFIS").Rows.Count)
        ' A failure after the header (here a row with no due date at all) is passed on, not returned as an empty result.
        db.Ekle("FATFISTOPLAM", "FFTREFNO, FFTTAMSAYI2, FFTKARTKOD, FFTTUTAR", 6, 6, "H1", 5)
        fatura.FATFISREFNO = 6
        Assert.ThrowsAny(Of Exception)(Function() m.FaturatoBanka(fatura))
    End Sub

    <Fact>
    Public Sub TirnakliMetinler_HesapFisVeFaturadanFis()
        Hazirla()
        Dim m = Yeni()
        ' A quote in an account's name or description is plain text.
        m.CreateBankaHesap(New List(Of BANKHESAP) From {New BANKHESAP With {.BANHESKOD = "H3", .BANHESADI = "Ali'nin hesabı", .BANHESACIK1 = "O'Brien"}})
        Assert.Equal({"Ali'nin hesabı O'Brien"}, Satirlar("SELECT BANHESADI, BANHESACIK1 FROM BANKHESAP WHERE BANHESKOD='H3'"))
        ' So is one in a voucher's or a line's description and party name, on both sides of a transfer.
        Dim h = Har(1, 0, "", 2, 500)
        h.BANHARACIKLAMA = "Ali'nin payı" : h.BANHARKARUNVAN = "O'Brien"
        Dim f = Fis(1, 2, h)
        f.BANFISACIKLAMA1 = "Ali'nin virmanı"
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        Assert.Equal({"1 2 B0001 0 0"}, Kaydet(f))
        Assert.Empty(metinler)
        Assert.Equal({"1 Ali'nin virmanı", "2 Ali'nin virmanı"}, Satirlar("SELECT BANFISREFNO, BANFISACIKLAMA1 FROM BANKAFIS ORDER BY 1"))
        Assert.Equal({"1 Ali'nin payı O'Brien", "2 Ali'nin payı O'Brien"}, Satirlar("SELECT BANHARREFNO, BANHARACIKLAMA, BANHARKARUNVAN FROM BANKAHAR ORDER BY 1"))
        ' And one in an invoice's party name or in the name of the account it is paid to.
        db.Ekle("FATFISTIP", "FATFTNO, FATFTBANFTNO, FATFTACIKLAMA", 4, 3, "SATIŞ")
        db.Ekle("FATFISTOPLAM", "FFTREFNO, FFTTAMSAYI2, FFTKARTKOD, FFTTUTAR, FFTVADETAR", 9, 6, "H3", 400, #6/30/2024#)
        Dim r As ManageBanka.IResult = m.FaturatoBanka(New ModelFaturaGrup.FATFIS With {.FATFISREFNO = 9, .FATFISTIPI = 4, .FATFISTAR = #5/10/2024#, .FATFISGCFLAG = 2,
            .FATFISEVRAKNO1 = "F-9", .FATFISCARKOD = "C1", .FATFISCARUNVAN = "O'Brien"})
        Assert.Equal({"Ali'nin hesabı"}, Satirlar("SELECT BANFISHESADI FROM BANKAFIS WHERE BANFISREFNO=@0", r.RefNo))
        Assert.Equal({"Ali'nin hesabı O'Brien F-9 NO LU SATIŞ İLE O'Brien"}, Satirlar("SELECT BANHARHESADI, BANHARKARUNVAN, BANHARACIKLAMA FROM BANKAHAR WHERE BANHARREFNO=@0", r.RefNo))
    End Sub

End Class
