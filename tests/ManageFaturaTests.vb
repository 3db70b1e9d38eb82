Imports System.Globalization
Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.Eta.Models.ModelFaturaGrup

Public Class ManageFaturaTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    ''' <summary>
    ''' Sales invoice type 8 (exit, record order 1) linked to stock, account type 5, ledger type 7, cash type 2
    ''' and bank type 3, with their document series; customer C1, leaf account 600 01, cash K1, bank B1.
    ''' </summary>
    Public Sub New()
        db.Yaz("INSERT INTO FATFISTIP(FATFTNO, FATFTACIKLAMA, FATFTEVRAKNO, FATFTSTKFTNO, FATFTCARFTNO, FATFTMUHFTNO, FATFTKASFTNO, FATFTBANFTNO) VALUES (@0, @1, @2, @3, @4, @5, @6, @7)", 8, "SATIŞ FATURASI", 1, 51, 5, 7, 2, 3)
        db.Yaz("INSERT INTO " & db.Master & "..FATGENFISTIP(FATGENFTNO, FATGENFTTIP, FATGENFTKAYONC, FATGENFTSTK, FATGENFTCAR, FATGENFTMUH, FATGENFTBAN, FATGENFTKAS) VALUES (@0, 2, 1, 1, 1, 1, 1, 1)", 8)
        db.Yaz("INSERT INTO MUHFISTIP(MUHFTNO, MUHFTEVRAKNO) VALUES (@0, @1)", 7, 3)
        db.Yaz("INSERT INTO " & db.Master & "..MUHGENFISTIP(MUHGENFTNO, MUHGENFTTIP, MUHGENFTKAYONC, MUHGENFTOZELFIS) VALUES (@0, @1, @2, @3)", 7, 1, 2, 0)
        db.Yaz("INSERT INTO CARFISTIP(CARFTNO, CARFTEVRAKNO) VALUES (@0, @1)", 5, 2)
        db.Yaz("INSERT INTO " & db.Master & "..CARGENFISTIP(CARGENFTNO, CARGENFTKAYONC, CARGENFTOZELFIS) VALUES (@0, @1, @2)", 5, 3, 0)
        For Each e In {({3, 1, "F", 41}), ({4, 3, "M", 5}), ({2, 2, "C", 7}), ({38, 2, "K", 1}), ({39, 3, "B", 1})}
            db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (@0, @1, @2, @3, 4)", e(0), e(1), e(2), e(3))
        Next
        ' The ledger voucher's document type is looked up for the account module, its lines' for the invoice module.
        For Each b In {({"FT", 3}), ({"CR", 2})}
            db.Yaz("INSERT INTO " & db.Master & "..MUHBELISLEMTIP(MBITBELGETURU, MBITMODULNO, MBITISLEMTIP) VALUES (@0, @1, 1)", b(0), b(1))
        Next
        db.Yaz("INSERT INTO CARKART(CARKOD, CARUNVAN) VALUES (@0, @1)", "C1", "Bir")
        db.Yaz("INSERT INTO MUHHESAP(MUHKOD, MUHCALFLAG) VALUES (@0, 0)", "600 01")
        db.Yaz("INSERT INTO KASAKART(KASKOD, KASADI) VALUES (@0, @1)", "K1", "Merkez")
        db.Yaz("INSERT INTO BANKHESAP(BANHESKOD, BANHESADI) VALUES (@0, @1)", "B1", "Ziraat")
        Islemler.Config.Clear()
        Islemler.Config.Add(New Lisans.Config With {.MdlMuhasebe = True})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Islemler.Config.Clear()
        db.Dispose()
    End Sub

    ''' <summary>Rows as "a:b:c" with numbers in invariant form (decimals without trailing zeros, dates as yyyy-MM-dd).</summary>
    Private Function Satirlar(sql As String, ParamArray p As Object()) As String()
        Return db.Oku(sql, p).AsEnumerable().Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", CultureInfo.InvariantCulture), If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), CStr(If(IsDBNull(v), "", v))))))).ToArray()
    End Function

    Private Function Yeni() As ManageFatura
        Return New ManageFatura(db.Command, db.Master, "AYSE")
    End Function

    Private Function Kaydet(ParamArray f As FATFIS()) As String()
        Return Yeni().CreateFatura(db.Sirket, f.ToList()).Select(Function(r) $"{r.RefNo}:{r.EvrakNo}:{r.StkRefNo}:{r.CarRefNo}:{r.MuhRefNo}:{r.KasRefNo}:{r.BanRefNo}").ToArray()
    End Function

    Private Shared Function Fis(ParamArray satirlar As FATHAR()) As FATFIS
        Return New FATFIS With {.FATFISTIPI = 8, .FATFISTAR = #6/10/2024#, .FATFISCARKOD = "C1", .FATFISCARUNVAN = "Bir", .FATFISANADEPO = "D1", .FATHAREKET = satirlar.ToList()}
    End Function

    Private Function Sayilar() As String
        Return Satirlar("SELECT " & String.Join(", ", {"FATFIS", "FATHAR", "FATFISTOPLAM", "STKFIS", "STKHAR", "CARFIS", "CARHAR", "MUHFIS", "MUHHAR", "KASAFIS", "KASAHAR", "BANKAFIS", "BANKAHAR"}.Select(Function(t) "(SELECT COUNT(*) FROM " & t & ")"))).Single()
    End Function

    <Fact>
    Public Sub CreateFatura_IkiFaturaToplamlarBagliFislerVeYenidenKayit()
        Dim a As New FATHAR With {.FATHARSTKKOD = "A", .FATHARKODTIP = 1, .FATHARMIKTAR = 5, .FATHARTUTAR = 200, .FATHARISKYUZ1 = 10, .FATHARISKYTUT1 = 20, .FATHARTOPLAMIND = 20,
            .FATHARKDVYUZ = 20, .FATHARKDVMATRAH = 180, .FATHARKDVTUTAR = 36, .FATHARDOVKOD = "EUR", .FATHARDOVTUTAR = 20, .FATHARMUHKOD = "600 01", .FATHARACIKLAMA = "Mal A"}
        Dim b As New FATHAR With {.FATHARSTKKOD = "B", .FATHARKODTIP = 1, .FATHARMIKTAR = 2, .FATHARTUTAR = 100, .FATHARKDVYUZ = 10, .FATHARKDVMATRAH = 100, .FATHARKDVTUTAR = 10, .FATHARDEPOKOD = "D2"}
        Dim f1 = Fis(a, b)
        f1.FATFISMALTOP = 300 : f1.FATFISKALINDYTOP = 20 : f1.FATFISGENINDTOP = 14 : f1.FATFISGENTOPLAM = 999
        Dim f2 = Fis(New FATHAR With {.FATHARSTKKOD = "H1", .FATHARKODTIP = 2, .FATHARMIKTAR = 1, .FATHARTUTAR = 50, .FATHARKDVYUZ = 20, .FATHARKDVMATRAH = 50, .FATHARKDVTUTAR = 10})
        f2.FATFISEVRAKNO1 = "X-9" : f2.FATFISMALTOP = 50
        ' The first invoice's paid parts, written ahead under the number it will take: 100 in cash (K1), 126 through the bank (B1).
        Yeni().CreateFatfisToplam(New List(Of FATFISTOPLAM) From {
            New FATFISTOPLAM With {.FFTKONU = 2001, .FFTBASLIK = "Nakit", .FFTTAMSAYI2 = 2, .FFTKARTKOD = "K1", .FFTTUTAR = 100},
            New FATFISTOPLAM With {.FFTKONU = 2002, .FFTBASLIK = "Havale", .FFTTAMSAYI2 = 6, .FFTKARTKOD = "B1", .FFTTUTAR = 126, .FFTVADETAR = #7/1/2024#}}, New FATFIS With {.FATFISREFNO = 1})

        ' The second invoice's line makes no ledger pair, so it keeps no ledger number.
        Assert.Equal({"1:F0041:1:1:1:1:1", "2:X-9:0:2:0:0:0"}, Kaydet(f1, f2))
        ' Header totals come from the lines: base 280, VAT 46, total 326; type, flag, order and source from the type.
        Assert.Equal({"1:F0041:8:2:1:3:280:46:326:1:1:1:1:1", "2:X-9:8:2:1:3:50:10:60:0:2:0:0:0"},
                     Satirlar("SELECT FATFISREFNO, FATFISEVRAKNO1, FATFISTIPI, FATFISGCFLAG, FATFISKAYONC, FATFISKAYNAK, FATFISKDVMATRAHI, FATFISKDVTUTARI, FATFISGENTOPLAM, FATFISSTKREFNO, FATFISCARREFNO, FATFISMUHREFNO, FATFISKASREFNO, FATFISBANREFNO FROM FATFIS ORDER BY 1"))
        Assert.Equal({"1:1:A:D1:8:2:C1", "1:2:B:D2:8:2:C1", "2:1:H1:D1:8:2:C1"}, Satirlar("SELECT FATHARREFNO, FATHARSIRANO, FATHARSTKKOD, FATHARDEPOKOD, FATHARTIPI, FATHARGCFLAG, FATHARCARKOD FROM FATHAR ORDER BY 1, 2"))
        ' Discount slot 1; general discount 14 / (300 - 20) = 5 %; VAT per rate; currency after the line discount (20 - 10 %).
        Assert.Equal({"1:1:20:20:0:0:", "1:31:14:280:5:0:", "1:101:36:180:0:20:", "1:102:10:100:0:10:", "1:201:18:0:0:0:EUR", "2:101:10:50:0:20:"},
                     Satirlar("SELECT FFTREFNO, FFTKONU, FFTTUTAR, FFTMATRAH, FFTORAN, FFTKDVORAN, FFTDOVKOD FROM FATFISTOPLAM WHERE FFTKONU < 80 OR FFTKONU BETWEEN 100 AND 300 ORDER BY 1, 2"))
        Assert.Equal({"1:23", "2:19"}, Satirlar("SELECT FFTREFNO, COUNT(*) FROM FATFISTOPLAM WHERE FFTEVRAKNO1 IN (@0, @1) AND FFTTIPI = 8 AND FFTGCFLAG = 2 GROUP BY FFTREFNO", "F0041", "X-9"))
        ' Stock: the first invoice's stock lines, under the invoice type's stock type (51) and source 3.
        Assert.Equal({"1:51:2:3:F0041:C1:D1"}, Satirlar("SELECT STKFISREFNO, STKFISTIPI, STKFISGCFLAG, STKFISKAYNAK, STKFISEVRAKNO1, STKFISCARKOD, STKFISANADEPO FROM STKFIS"))
        Assert.Equal({"1:A:D1:5", "2:B:D2:2"}, Satirlar("SELECT STKHARSIRANO, STKHARSTKKOD, STKHARANADEPO, STKHARMIKTAR FROM STKHAR WHERE STKHARREFNO = 1 ORDER BY 1"))
        ' Account: one line per invoice, direction reversed, amount = goods total, VAT from the lines.
        Assert.Equal({"1:5:3:F0041:300:0", "2:5:3:X-9:50:0"}, Satirlar("SELECT CARFISREFNO, CARFISTIPI, CARFISKAYNAK, CARFISEVRAKNO1, CARFISBORCTOP, CARFISALACAKTOP FROM CARFIS ORDER BY 1"))
        Assert.Equal({"1:1:FATURA:F0041:1:300:46:20:300", "2:1:FATURA:X-9:1:50:10:0:50"}, Satirlar("SELECT CARHARREFNO, CARHARSIRANO, CARHARISTIPKOD, CARHAREVRAKNO, CARHARGCFLAG, CARHARTUTAR, CARHARKDVTUTAR, CARHARDOVTUTAR, CARHARKALAN FROM CARHAR ORDER BY 1"))
        Assert.Equal({"350:0:350"}, Satirlar("SELECT CARBORCTOP, CARALACAKTOP, CARBAKIYE FROM CARKART"))
        ' Ledger: a balanced pair for the line with an account code (customer on the invoice's side, the account opposite).
        Assert.Equal({"1:M0005:7:3:2:200:200:CR"}, Satirlar("SELECT MUHFISREFNO, MUHFISNO, MUHFISCINSI, MUHFISKAYNAK, MUHFISKAYITONC, MUHFISBORCTOP, MUHFISALACAKTOP, MUHFISBELTUR FROM MUHFIS"))
        Assert.Equal({"1:600 01:1:200:FT:F0041:Mal A", "1:C1:2:200:FT:F0041:Mal A"}, Satirlar("SELECT MUHHARSIRANO, MUHHARMUHKOD, MUHHARBATIPI, MUHHARTUTAR, MUHHARBELTUR, MUHHAREVRAKNO, MUHHARACIKLAMA FROM MUHHAR WHERE MUHHARREFNO = 1 ORDER BY 2"))
        ' Cash and bank: the whole invoice total on the header, the paid part on the line.
        Assert.Equal({"1:2:1:K1:Merkez:K0001:F0041:326:0"}, Satirlar("SELECT KASFISREFNO, KASFISTIPI, KASFISGCFLAG, KASFISKASKOD, KASFISKASADI, KASFISEVRAKNO1, KASFISEVRAKNO2, KASFISBORCTOP, KASFISALACAKTOP FROM KASAFIS"))
        Assert.Equal({"1:1:2:Nakit:C1:100:F0041 NO LU SATIŞ FATURASI İLE Bir:2024-06-10"}, Satirlar("SELECT KASHARREFNO, KASHARSIRANO, KASHARISTIPNO, KASHARISTIPKOD, KASHARCARKOD, KASHARTUTAR, KASHARACIKLAMA, KASHARVADETAR FROM KASAHAR"))
        Assert.Equal({"1:3:1:B1:Ziraat:B0001:326"}, Satirlar("SELECT BANFISREFNO, BANFISTIPI, BANFISGCFLAG, BANFISHESKOD, BANFISHESADI, BANFISEVRAKNO1, BANFISBORCTOP FROM BANKAFIS"))
        Assert.Equal({"1:6:6:C1:126:2024-07-01"}, Satirlar("SELECT BANHARREFNO, BANHARISTIPNO, BANHARKARTIP, BANHARKARKOD, BANHARTUTAR, BANHARVADETAR FROM BANKAHAR"))
        Assert.Equal({"1:1", "2:1", "2:2", "3:1", "3:2", "4:1"}, Satirlar("SELECT SIRLOGMODUL, SIRLOGKYTREFNO FROM SIRKETLOG ORDER BY 1, 2"))

        ' Saving the first invoice again replaces its header, lines, totals and linked vouchers, the cash voucher too.
        ' The type no longer links cash or bank, so their old numbers go with the deleted vouchers.
        db.Yaz("UPDATE " & db.Master & "..FATGENFISTIP SET FATGENFTKAS=0, FATGENFTBAN=0")
        f1.FATHAREKET.Remove(b)
        a.FATHARMIKTAR = 7
        Assert.Equal({"1:F0041:3:3:1:0:0"}, Kaydet(f1))
        Assert.Equal({"1:3:3:1:0:0:180:36", "2:0:2:0:0:0:50:10"}, Satirlar("SELECT FATFISREFNO, FATFISSTKREFNO, FATFISCARREFNO, FATFISMUHREFNO, FATFISKASREFNO, FATFISBANREFNO, FATFISKDVMATRAHI, FATFISKDVTUTARI FROM FATFIS ORDER BY 1"))
        Assert.Equal({"3:A:7"}, Satirlar("SELECT STKHARREFNO, STKHARSTKKOD, STKHARMIKTAR FROM STKHAR"))
        Assert.Equal({"2", "3"}, Satirlar("SELECT CARFISREFNO FROM CARFIS ORDER BY 1"))
        Assert.Equal("2:2:41:1:1:2:2:1:2:0:0:0:0", Sayilar())
        ' The invoice keeps its document number; the rewritten ledger voucher takes a new one.
        Assert.Equal({"2:7", "3:42", "4:7", "38:2", "39:2"}, Satirlar("SELECT EVRNOMODUL, EVRNO FROM EVRAKNO ORDER BY 1"))
        ' Saved again under a type that makes no stock, account or ledger voucher: the old ones are deleted, and their numbers with them.
        db.Yaz("UPDATE FATFISTIP SET FATFTSTKFTNO=0")
        db.Yaz("UPDATE " & db.Master & "..FATGENFISTIP SET FATGENFTCAR=0, FATGENFTMUH=0")
        Assert.Equal("1:F0041:0:0:0:0:0", Kaydet(f1).Single())
        Assert.Equal("0:0:0:0:0", Satirlar("SELECT FATFISSTKREFNO, FATFISCARREFNO, FATFISMUHREFNO, (SELECT COUNT(*) FROM STKFIS), (SELECT COUNT(*) FROM MUHFIS) FROM FATFIS WHERE FATFISREFNO=1").Single())
    End Sub

    <Fact>
    Public Sub CreateFatura_VerilenSirketeYazar()
        ' The manager was built for another company, which set the shared company name.
        Dim onceki = "ONCEKI" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Veritabani.Calistir("master", "CREATE DATABASE " & onceki)
        Veritabani.Betik(onceki, "stubs/SqlServer/eta/sirket.sql")
        Dim m As New ManageFatura(db.Command, db.Master, "AYSE", onceki)
        ' The invoice given for this company goes there whole: header, line and totals.
        Dim f = Fis(New FATHAR With {.FATHARSTKKOD = "H1", .FATHARKODTIP = 2, .FATHARMIKTAR = 1, .FATHARTUTAR = 50, .FATHARKDVMATRAH = 50})
        Assert.Equal({"1:F0041:1"}, m.CreateFatura(db.Sirket, New List(Of FATFIS) From {f}).Select(Function(r) $"{r.RefNo}:{r.EvrakNo}:{r.CarRefNo}"))
        Assert.Equal({"1:H1"}, Satirlar("SELECT FATHARREFNO, FATHARSTKKOD FROM FATHAR"))
        Assert.Equal(0, CInt(db.Deger("SELECT (SELECT COUNT(*) FROM " & onceki & "..FATHAR) + (SELECT COUNT(*) FROM " & onceki & "..FATFISTOPLAM)")))
    End Sub

    <Fact>
    Public Sub SelectFatFisToplam_AdresSatirlariSilmelerVeHatalar()
        Dim f = Fis(New FATHAR With {.FATHARSTKKOD = "A", .FATHARKODTIP = 1, .FATHARMIKTAR = 1, .FATHARTUTAR = 10, .FATHARKDVMATRAH = 10})
        With f
            .FATFISSEVKADRNO = 3 : .FATFISSEVKADRIL = "Ankara" : .FATFISSEVKADRPOSTA = "06100" : .FATFISADRFATYETKILI = "Veli" : .FATFISADRTASKOD = "T1"
            .FATFISADRTARIH = #6/20/2024# : .FATFISEPOSTA = "a@b.c" : .FATFISGONDERIMSEKLI = "2"
        End With
        Dim m = Yeni()
        ' Without the stock link no stock voucher is written, though the invoice has a stock line.
        m.StokBaglantisiKurma = False
        Assert.Equal({"1:0:1", "2:0:2"}, m.CreateFatura(db.Sirket, New List(Of FATFIS) From {f, Fis()}).Select(Function(x) $"{x.RefNo}:{x.StkRefNo}:{x.CarRefNo}"))
        Assert.Equal(0, CInt(db.Deger("SELECT COUNT(*) FROM STKFIS")))
        ' Address and carrier rows are read back by their codes: the delivery date (code 95) and the sending method (6754) too.
        Dim r = m.SelectFatFisToplam(1)
        Assert.Equal({"3", "Ankara", "Veli", "T1", "a@b.c", "06100", "", "20.06.2024", "2"}, {CStr(r.AdrTipNo), r.AdrFatIl, r.AdrYetkili, r.AdrTasKod, r.Eposta, r.AdrFatPosta, r.AdrFatIlce, r.AdrTarih.ToString("dd.MM.yyyy"), r.EGonderimSekli})
        ' The sending method is stored as a number (0 when not numeric).
        Assert.Equal({"2", "0"}, Satirlar("SELECT FFTTAMSAYI1 FROM FATFISTOPLAM WHERE FFTKONU = @0 ORDER BY FFTREFNO", 6754))

        ' Cancelling marks that invoice only.
        m.IptalFatFis(1)
        Assert.Equal({"1:1", "2:0"}, Satirlar("SELECT FATFISREFNO, FATFISIPTALFLAG FROM FATFIS ORDER BY 1"))

        ' The deletes touch only the invoice's own rows; the linked account vouchers stay.
        m.DeleteFatHar(1)
        m.DeleteFatFisToplam(1)
        Assert.Equal({"0", ""}, {CStr(m.SelectFatFisToplam(1).AdrTipNo), m.SelectFatFisToplam(1).AdrFatIl})
        m.DeleteFatFis(2)
        Assert.Equal("1:0:0:0:0:2:1:0:0:0:0:0:0", Sayilar())

        ' A line whose ledger account is unknown stops the save: Nothing comes back, and the lines written before the check are removed.
        Assert.Null(m.CreateFatura(db.Sirket, New List(Of FATFIS) From {Fis(New FATHAR With {.FATHARSTKKOD = "A", .FATHARTUTAR = 5, .FATHARMUHKOD = "999"})}))
        Assert.Equal({"1"}, Satirlar("SELECT FATFISREFNO FROM FATFIS"))
        Assert.Empty(Satirlar("SELECT FATHARREFNO, FATHARSTKKOD FROM FATHAR"))
        ' An invoice without a type stops before anything is written.
        f.FATFISTIPI = 0
        Assert.StartsWith("Fatura Fiş Tipi Belirtiniz ...", Assert.Throws(Of Exception)(Function() Kaydet(f)).Message)
        Assert.Equal("1:0:0:0:0:2:1:0:0:0:0:0:0", Sayilar())
    End Sub

End Class
