Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models

''' <summary>
''' Tests ManageStok's card writes with their sub-lists, card deletion, goods-receipt forms and the
''' PDM drawing copy. xUnit builds a new instance of this class for each test and calls Dispose
''' after it.
''' </summary>
Public Class ManageStokTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a new ManageStok over the same Command, Master and Sirket on each call, so two
    ''' instances in one test work on the same stored rows; every test here passes "AYSE" as the
    ''' third constructor argument.
    ''' </summary>
    Private Function Yeni() As ManageStok
        Return New ManageStok(db.Command, db.Master, "AYSE", db.Sirket)
    End Function

    Private Function Sayi(sql As String, ParamArray d As Object()) As Integer
        Return CInt(db.Deger(sql, d))
    End Function

    ''' <summary>A card with one row in every sub-list.</summary>
    Private Shared Function Kart(kod As String, cins As String) As ModelStokGrup.STKKART
        Dim k As New ModelStokGrup.STKKART With {.STKKOD = kod, .STKCINSI = cins, .STKBIRIM = "AD", .STKBIRIM2 = "KOLI", .STKBRM2CAR = 12.5D, .STKGENKDVNO = 3}
        ' Barcode and detail codes end with the card code, so the rows written for two cards stay
        ' apart; barcode unit number 2, factor 2.5 and size XL are read back unchanged.
        k.LISTSTKBARKOD.Add(New ModelStokGrup.STKBARKOD With {.STKBARKOD = "B-" & kod, .STKBARBRMNO = 2, .STKBARKATSAYI = 2.5D, .STKBARBOYUT1 = "XL"})
        ' The two detail rows are added in this order with types 1 and 2, and the first test
        ' expects them back with item numbers 1 and 2, so numbering follows list order.
        k.LISTSTKDETAY.Add(New ModelStokGrup.STKDETAY With {.STKDETBKOD = "ES-" & kod, .STKDETTIP = 1})
        k.LISTSTKDETAY.Add(New ModelStokGrup.STKDETAY With {.STKDETBKOD = "BZ-" & kod, .STKDETTIP = 2})
        k.LISTSTKFIYAT.Add(New ModelStokGrup.STKFIYAT With {.STKFIYDEPKOD = "D1", .STKFIYNO = "1", .STKFIYTUTAR = 99.9D, .STKFIYISKYUZ1 = 7.5D, .STKFIYBASTAR = #3/1/2024#})
        k.LISTSTKEBAT.Add(New ModelStokGrup.EBATLAR With {.EBATMIK1 = 2.5D, .EBATBIR1 = "M"})
        k.LISTSTKEBAT.Add(New ModelStokGrup.EBATLAR With {.EBATMIK1 = 4D, .EBATBIR1 = "CM"})
        ' GENSTKKOD is set here but module and topic are not; the first test reads both back as 1,
        ' so the writer fills them in.
        k.LISTGENEL.Add(New ModelStokGrup.TSTKGENEL With {.GENSTKKOD = kod, .GENINT = 4, .GENSTR = "Renk", .GENDBL = 1.75D, .GENDATE = #3/15/2024#})
        k.LISTREZERV.Add(New ModelStokGrup.STKREZERV With {.STKREZDEPKOD = "D1", .STKREZGIRSIPMINMIK = 5D, .STKREZCIKURTMAXTUT = 1250.5D})
        Return k
    End Function

    ''' <summary>
    ''' Saves S1 once, adds movements, then saves S1 again together with S2, and checks that the
    ''' second write replaces S1's sub-rows, shapes its text fields and computes the balance.
    ''' </summary>
    <Fact>
    Public Sub CreateStok_AltListelerleYazar_VarOlaniDegistirir()
        Dim m = Yeni()
        ' The first S1 carries barcode ESKI, so a surviving ESKI row after the second save would
        ' mean the sub-lists were appended instead of replaced.
        Dim eski = Kart("S1", "Eski")
        eski.LISTSTKBARKOD(0).STKBARKOD = "ESKI"
        m.CreateStok(New List(Of ModelStokGrup.STKKART) From {eski})
        ' Direction flag 1 with 10 and flag 2 with 3 on depot D1; the balance asserted below is 10
        ' - 3 = 7, so flag 2 counts against the stock.
        db.Yaz("INSERT INTO STKHAR(STKHARSTKKOD, STKHARTAR, STKHARGCFLAG, STKHARMIKTAR, STKHAROZELFIS, STKHARANADEPO) VALUES ('S1', @0, @1, @2, 0, 'D1')", #3/5/2024#, 1, 10D)
        db.Yaz("INSERT INTO STKHAR(STKHARSTKKOD, STKHARTAR, STKHARGCFLAG, STKHARMIKTAR, STKHAROZELFIS, STKHARANADEPO) VALUES ('S1', @0, @1, @2, 0, 'D1')", #3/6/2024#, 2, 3D)

        Dim s1 = Kart("S1", "O'Ring Conta")
        s1.STKOZKOD1 = New String("x"c, 45)
        ' S2 has empty sub-lists and no movements, so it gets a card row with a balance of 0 and
        ' no rows in any sub-table.
        m.CreateStok(New List(Of ModelStokGrup.STKKART) From {s1, New ModelStokGrup.STKKART With {.STKKOD = "S2", .STKCINSI = "Vida"}})

        ' Quotes are stripped, special codes cut to 40; the balance comes from S1's movements.
        Dim k = db.Oku("SELECT STKKOD, STKCINSI, STKOZKOD1, STKBIRIM2, STKBRM2CAR, STKGENKDVNO, STKBAKIYE FROM STKKART ORDER BY STKKOD").Rows
        Assert.Equal(2, k.Count)
        Assert.Equal({"ORing Conta", New String("x"c, 40), "KOLI"}, {k(0)(1), k(0)(2), k(0)(3)})
        Assert.Equal({12.5D, 3D, 7D}, {CDec(k(0)(4)), CDec(k(0)(5)), CDec(k(0)(6))})
        Assert.Equal(0D, CDec(k(1)(6)))
        ' The old card's sub-rows were replaced, not added to.
        Dim b = db.Oku("SELECT STKBARKOD, STKBARSTKKOD, STKBARBRMNO, STKBARKATSAYI, STKBARBOYUT1 FROM STKBARKOD").Rows
        Assert.Equal(1, b.Count)
        Assert.Equal({"B-S1", "S1", "XL"}, {b(0)(0), b(0)(1), b(0)(4)})
        Assert.Equal({2D, 2.5D}, {CDec(b(0)(2)), CDec(b(0)(3))})
        Dim d = db.Oku("SELECT STKDETBKOD, STKDETSKOD, STKDETTIP, STKDETITEMNO FROM STKDETAY ORDER BY STKDETITEMNO").Rows
        ' Each row is joined as code/card code/type/item number; STKDETSKOD gets the card code
        ' although the model rows never set it.
        Assert.Equal({"ES-S1/S1/1/1", "BZ-S1/S1/2/2"}, d.Cast(Of DataRow).Select(Function(r) String.Join("/", r.ItemArray)))
        Dim f = db.Oku("SELECT STKFIYSTKKOD, STKFIYDEPKOD, STKFIYNO, STKFIYTUTAR, STKFIYISKYUZ1, STKFIYBASTAR FROM STKFIYAT").Rows
        Assert.Equal(1, f.Count)
        Assert.Equal({"S1", "D1", "1"}, {f(0)(0), f(0)(1), f(0)(2)})
        Assert.Equal({99.9D, 7.5D}, {CDec(f(0)(3)), CDec(f(0)(4))})
        Assert.Equal(#3/1/2024#, CDate(f(0)(5)))
        Dim e = db.Oku("SELECT EBATMODUL, EBATKONU, EBATKOD, EBATSIRANO, EBATMIK1, EBATBIR1 FROM EBATLAR ORDER BY EBATSIRANO").Rows
        ' Module and topic come back as 1 and 1 and EBATKOD as the card code, none of which the
        ' model sets; sequence numbers follow list order.
        Assert.Equal({"1/1/S1/1/M", "1/1/S1/2/CM"}, e.Cast(Of DataRow).Select(Function(r) String.Join("/", r(0), r(1), r(2), r(3), r(5))))
        Assert.Equal({2.5D, 4D}, {CDec(e(0)(4)), CDec(e(1)(4))})
        Dim g = db.Oku("SELECT GENSTKKOD, GENMODUL, GENKONU, GENINT, GENSTR, GENDBL, GENDATE FROM TSTKGENEL").Rows
        Assert.Equal(1, g.Count)
        Assert.Equal({"S1", "1", "1", "4", "Renk"}, {g(0)(0), CStr(g(0)(1)), CStr(g(0)(2)), CStr(g(0)(3)), g(0)(4)})
        Assert.Equal(1.75D, CDec(g(0)(5)))
        Assert.Equal(#3/15/2024#, CDate(g(0)(6)))
        Dim r0 = db.Oku("SELECT STKREZSTKKOD, STKREZDEPKOD, STKREZGIRSIPMINMIK, STKREZCIKURTMAXTUT FROM STKREZERV").Rows
        Assert.Equal(1, r0.Count)
        Assert.Equal({"S1", "D1"}, {r0(0)(0), r0(0)(1)})
        Assert.Equal({5D, 1250.5D}, {CDec(r0(0)(2)), CDec(r0(0)(3))})
        ' One card log row per code (S1's second write updates it), and the stock lock is set again.
        Assert.Equal({"S1", "S2"}, db.Oku("SELECT SIRLOGKYTKODU FROM SIRKETLOG WHERE SIRLOGMODUL=1 AND SIRLOGKYTTIPI=1 AND SIRLOGKONU=1 ORDER BY 1").AsEnumerable().Select(Function(r) CStr(r(0))))
        Assert.Equal(1, Sayi("SELECT COUNT(*) FROM LOCKTABLE WHERE LOCKMODUL=1"))
    End Sub

    ''' <summary>
    ''' DeleteStok refuses a card with movements and leaves it whole, then DeleteStok and
    ''' NewDeleteStok remove cards with their sub-rows but not rows filed under another module; a
    ''' card without a code is rejected on create.
    ''' </summary>
    <Fact>
    Public Sub DeleteStok_HareketliKartReddedilir_AltListelerSilinir()
        Dim m = Yeni()
        m.CreateStok(New List(Of ModelStokGrup.STKKART) From {Kart("S1", "Sac"), Kart("S2", "Tel")})
        ' Rows of another module under the same code are not the card's.
        db.Yaz("INSERT INTO EBATLAR(EBATMODUL, EBATKONU, EBATKOD, EBATSIRANO) VALUES (2, 1, 'S1', 1)")
        db.Yaz("INSERT INTO TSTKGENEL(GENSTKKOD, GENMODUL, GENKONU) VALUES ('S1', 2, 1)")
        ' Gives S1 a movement, which is what the first delete attempt runs into.
        db.Yaz("INSERT INTO STKHAR(STKHARSTKKOD, STKHARGCFLAG, STKHARMIKTAR) VALUES ('S1', 1, 3)")

        Dim hata = Assert.Throws(Of Exception)(Sub() m.DeleteStok("S1", True))
        Assert.Equal("Hareket Görmüş Ürün Kartı Silme İşlemi Yapılamaz ...", hata.Message)
        ' Both cards and S1's barcode are still there, so the refusal happens before anything is
        ' removed.
        Assert.Equal(2, Sayi("SELECT COUNT(*) FROM STKKART"))
        Assert.Equal(1, Sayi("SELECT COUNT(*) FROM STKBARKOD WHERE STKBARSTKKOD='S1'"))

        Assert.True(m.DeleteStok("S2", True))
        ' S1 still has its movement, yet NewDeleteStok with False removes it.
        Assert.True(m.NewDeleteStok("S1", False))
        Assert.Equal(0, Sayi("SELECT COUNT(*) FROM STKKART"))
        For Each t In {"STKBARKOD", "STKDETAY", "STKFIYAT", "STKREZERV"}
            Assert.Equal(0, Sayi("SELECT COUNT(*) FROM " & t))
        Next
        ' Only the module-2 rows inserted above remain in EBATLAR and TSTKGENEL, so the module-1
        ' rows of both cards went with the cards.
        Assert.Equal("2", CStr(db.Deger("SELECT EBATMODUL FROM EBATLAR")))
        Assert.Equal("2", CStr(db.Deger("SELECT GENMODUL FROM TSTKGENEL")))

        Dim bos = Assert.Throws(Of Exception)(Sub() m.CreateStok(New List(Of ModelStokGrup.STKKART) From {New ModelStokGrup.STKKART}))
        Assert.Equal("Lütfen Ürün Kodu Belirtiniz ...", bos.Message)
        Assert.Equal(1, Sayi("SELECT COUNT(*) FROM LOCKTABLE WHERE LOCKMODUL=1"))
    End Sub

    ''' <summary>
    ''' Apostrophes in the maker, supplier and unit fields and in every sub-list's text are stored
    ''' as given, unlike STKCINSI in the first test.
    ''' </summary>
    <Fact>
    Public Sub CreateStok_TirnakliMetinlerOlduguGibiYazilir()
        Dim k = Kart("S1", "Sac")
        k.STKURETADI = "O'Brien Makina" : k.STKTEDARIKADI = "Ali'nin Deposu" : k.STKBIRIM2 = "12'li"
        k.LISTSTKBARKOD(0).STKBARBOYUT1 = "6'lı"
        k.LISTSTKDETAY(0).STKDETBKOD = "O'R-1"
        k.LISTSTKFIYAT(0).STKFIYDEPKOD = "Ali'nin"
        k.LISTSTKEBAT(0).EBATBIR1 = "12'li"
        k.LISTGENEL(0).GENSTR = "O'Ring"
        Yeni().CreateStok(New List(Of ModelStokGrup.STKKART) From {k})
        Assert.Equal({"O'Brien Makina", "Ali'nin Deposu", "12'li"}, db.Oku("SELECT STKURETADI, STKTEDARIKADI, STKBIRIM2 FROM STKKART").Rows(0).ItemArray)
        Assert.Equal("6'lı", db.Deger("SELECT STKBARBOYUT1 FROM STKBARKOD"))
        Assert.Equal("O'R-1", db.Deger("SELECT STKDETBKOD FROM STKDETAY WHERE STKDETITEMNO=1"))
        Assert.Equal("Ali'nin", db.Deger("SELECT STKFIYDEPKOD FROM STKFIYAT"))
        Assert.Equal("12'li", db.Deger("SELECT EBATBIR1 FROM EBATLAR WHERE EBATSIRANO=1"))
        Assert.Equal("O'Ring", db.Deger("SELECT GENSTR FROM TSTKGENEL"))
    End Sub

    ''' <summary>
    ''' Builds one goods-receipt form with one line per quantity, stock codes S1, S2, ... by
    ''' position, a remaining quantity of half the quantity and serials SN0, SN1, ...; quantities
    ''' 12.5 and 4 give S1 12.5/6.25 and S2 4/2.
    ''' </summary>
    Private Shared Function MalKabul(id As Integer, irsNo As String, ParamArray miktarlar As Decimal()) As ModelStokGrup.TMALFIS_KABUL
        Dim f As New ModelStokGrup.TMALFIS_KABUL With {.MALFISID = id, .MALFISTAR = #4/2/2024#, .MALFISIRSTAR = #4/1/2024#, .MALFISIRSNO = irsNo,
            .MALFISCARKOD = "320-01", .MALFISCARUNVAN = "Demir A.Ş.", .MALFISTSLMALAN = "Ali", .MALFISILKKULKOD = "AYSE", .MALFISILKTAR = #4/2/2024 9:30:00 AM#}
        For i = 0 To miktarlar.Length - 1
            ' The stock code is built from i + 1 and the serial from i, so the first line is S1
            ' with serial SN0.
            f.MALHAREKET.Add(New ModelStokGrup.TMALHAR_KABUL With {.MALHARTAR = #4/2/2024#, .MALHARSTKKOD = "S" & (i + 1), .MALHARDEPOKOD = "D1",
                .MALHARMIKTAR = miktarlar(i), .MALHARKALMIKTAR = miktarlar(i) / 2, .MALHARPASLANMA = "Yok", .MALHARSERINO = "SN" & i})
        Next
        Return f
    End Function

    ''' <summary>
    ''' Checks id allocation, the stored header and line fields, replacement of a resent form and
    ''' rejection of an unknown id.
    ''' </summary>
    <Fact>
    Public Sub CreateMalKabul_KimlikleYazar_YenidenKayitEskisiniSiler()
        Dim m = Yeni()
        Dim ilk = m.CreateMalKabul(New List(Of ModelStokGrup.TMALFIS_KABUL) From {MalKabul(0, "A-1", 12.5D, 4D), MalKabul(0, "A-2", 1D)})
        Assert.Equal({1, 2}, ilk.Select(Function(r) r.RefNo))
        Dim f = db.Oku("SELECT MALFISIRSNO, MALFISCARUNVAN, MALFISTSLMALAN, MALFISIRSTAR, MALFISILKTAR, MALFISTSLMEDEN FROM TMALFIS_KABUL WHERE MALFISID=1").Rows(0)
        ' MalKabul never sets MALFISTSLMEDEN, and it reads back as an empty string.
        Assert.Equal({"A-1", "Demir A.Ş.", "Ali", ""}, {f(0), f(1), f(2), f(5)})
        Assert.Equal({#4/1/2024#, #4/2/2024 9:30:00 AM#}, {CDate(f(3)), CDate(f(4))})
        Dim h = db.Oku("SELECT MALFISID, MALHARSTKKOD, MALHARMIKTAR, MALHARKALMIKTAR, MALHARPASLANMA, MALHARSERINO FROM TMALHAR_KABUL ORDER BY MALFISID, MALHARSTKKOD").Rows
        Assert.Equal({"1/S1/Yok/SN0", "1/S2/Yok/SN1", "2/S1/Yok/SN0"}, h.Cast(Of DataRow).Select(Function(r) String.Join("/", r(0), r(1), r(4), r(5))))
        Assert.Equal({12.5D, 6.25D, 4D, 2D}, {CDec(h(0)(2)), CDec(h(0)(3)), CDec(h(1)(2)), CDec(h(1)(3))})

        ' Saving form 1 again deletes it with its lines and writes it under a new id.
        Dim ikinci = m.CreateMalKabul(New List(Of ModelStokGrup.TMALFIS_KABUL) From {MalKabul(1, "A-1b", 7D)})
        ' The id after 1 and 2 is 3; id 1 is not reused.
        Assert.Equal(3, ikinci.Single().RefNo)
        Assert.Equal({"2/A-2", "3/A-1b"}, db.Oku("SELECT MALFISID, MALFISIRSNO FROM TMALFIS_KABUL ORDER BY MALFISID").AsEnumerable().Select(Function(r) r(0) & "/" & r(1)))
        ' Form 2 keeps its single line of 1 and form 3 holds the 7 from the resend; "0.##" drops
        ' the trailing zeros.
        Assert.Equal({"2/1", "3/7"}, db.Oku("SELECT MALFISID, MALHARMIKTAR FROM TMALHAR_KABUL ORDER BY MALFISID").AsEnumerable().Select(Function(r) r(0) & "/" & CDec(r(1)).ToString("0.##")))

        ' No form 99 exists, so there is nothing to delete and CreateMalKabul throws
        ' InvalidOperationException.
        Dim hata = Assert.Throws(Of InvalidOperationException)(Sub() m.CreateMalKabul(New List(Of ModelStokGrup.TMALFIS_KABUL) From {MalKabul(99, "X", 1D)}))
        Assert.Equal("Silinecek mal kabul fişi bulunamadı.", hata.Message)
        ' Still only the two forms from before, so the failed call added no form.
        Assert.Equal(2, Sayi("SELECT COUNT(*) FROM TMALFIS_KABUL"))
    End Sub

    ''' <summary>
    ''' Places a PDF inside nested folders of a named vault, then checks that PDMKasadanPDFGetir
    ''' copies it under a new name both into SatinalmaPath's PDM folder and into the given folder,
    ''' and throws for a missing file or a blank code.
    ''' </summary>
    <Fact>
    Public Sub PDMKasadanPDFGetir_KasadakiPdfiIkiKlasoreKopyalar()
        Dim kasalar = GeciciKlasor()
        ' The environment variable is process-wide and stays set after the test, as does the vault
        ' name below.
        Environment.SetEnvironmentVariable("OBREDEX_PDM_KASA", kasalar)
        Obredex.Params.ParamList.Stok.PDMKasaAdi = "Muhendislik"
        ' The file sits two folders below the vault folder, so the lookup has to search subfolders
        ' to find it.
        Dim alt = System.IO.Path.Combine(kasalar, "Muhendislik", "Parcalar", "2024")
        System.IO.Directory.CreateDirectory(alt)
        System.IO.File.WriteAllText(System.IO.Path.Combine(alt, "S-100.pdf"), "%PDF-1.4 S-100 teknik resim")
        ' Set as PathControls sets it: joined with "\" and ending in "\".
        Dim kok = GeciciKlasor()
        Islemler.Path.SatinalmaPath = kok & "\01\2026\Satınalma\"
        Dim kopya = GeciciKlasor()

        ' The code is passed with spaces around it and still finds S-100.pdf.
        Yeni().PDMKasadanPDFGetir(" S-100 ", kopya)

        ' Under MONO_IOMAP=all the "\" of the path turn into folders: the copy lands in
        ' <kok>/01/2026/Satınalma/PDM.
        Dim hedef = System.IO.Path.Combine(kok, "01", "2026", "Satınalma", "PDM", "PDM Teknik Resim - S-100.pdf")
        Assert.Equal("%PDF-1.4 S-100 teknik resim", System.IO.File.ReadAllText(hedef))
        Assert.Equal("%PDF-1.4 S-100 teknik resim", System.IO.File.ReadAllText(System.IO.Path.Combine(kopya, "PDM Teknik Resim - S-100.pdf")))
        Assert.Single(System.IO.Directory.GetFiles(kopya))

        Dim yok = Assert.Throws(Of Exception)(Sub() Yeni().PDMKasadanPDFGetir("S-999", kopya))
        Assert.Equal("Dosya bulunamadı: S-999.pdf", yok.Message)
        ' A code of spaces only gets its own message, separate from the not-found case.
        Assert.Equal("Stok kodu boş olamaz.", Assert.Throws(Of Exception)(Sub() Yeni().PDMKasadanPDFGetir(" ", kopya)).Message)
    End Sub

End Class
