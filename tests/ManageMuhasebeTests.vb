Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Enums

Public Class ManageMuhasebeTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test works through its own Veritabani
    ''' and Dispose releases it afterwards.
    ''' </summary>
    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the first column of every row as text, in the order the query gives, so that
    ''' assertions can compare whole arrays at once.
    ''' </summary>
    Private Function Kodlar(sql As String) As String()
        Return db.Oku(sql).AsEnumerable().Select(Function(r) CStr(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub InsertMuhasebe_YazarDegistirirVeLoglar()
        ' The manager gets the shared command, the master database name, a user code and the
        ' company, and every call in this test goes through this one instance.
        Dim m As New ManageMuhasebe(db.Command, db.Master, "AYSE", db.Sirket)
        ' The first call writes two new cards: 120 01 with type 1 and rate 18.5, and 320 01 with a
        ' foreign amount of 3.25.
        m.InsertMuhasebe(New List(Of ModelMuhasebeGrup.MUHHESAP) From {
            New ModelMuhasebeGrup.MUHHESAP With {.MUHKOD = "120 01", .MUHADI1 = "Alıcılar", .MUHHESTIP = 1, .MUHKDVORAN = 18.5D},
            New ModelMuhasebeGrup.MUHHESAP With {.MUHKOD = "320 01", .MUHADI1 = "Satıcılar", .MUHEKTUT1 = 3.25D}})
        ' This second call uses a code that already exists, so it replaces that card instead of
        ' adding one.
        m.InsertMuhasebe(New List(Of ModelMuhasebeGrup.MUHHESAP) From {New ModelMuhasebeGrup.MUHHESAP With {.MUHKOD = "120 01", .MUHADI1 = "Yurt İçi Alıcılar", .MUHKDVORAN = 20D}})
        Dim t = db.Oku("SELECT MUHKOD, MUHADI1, MUHHESTIP, MUHKDVORAN, MUHEKTUT1 FROM MUHHESAP ORDER BY MUHKOD").Rows
        Assert.Equal(2, t.Count)
        ' MUHHESTIP reads 0 even though the first write set it to 1, so the rewrite replaces the
        ' whole row rather than merging only the fields that were given.
        Assert.Equal({"Yurt İçi Alıcılar", "0"}, {CStr(t(0)(1)), CStr(t(0)(2))})
        ' The rate of 120 01 is the 20 from the second write, while 320 01 was not written again
        ' and keeps its 3.25.
        Assert.Equal({20D, 3.25D}, {CDec(t(0)(3)), CDec(t(1)(4))})
        ' Three writes over two codes leave only two type-1 log rows, so rewriting an existing
        ' code adds no further row of that type.
        Assert.Equal({"120 01", "320 01"}, Kodlar("SELECT SIRLOGKYTKODU FROM SIRKETLOG WHERE SIRLOGMODUL=4 AND SIRLOGKYTTIPI=1 ORDER BY 1"))
        ' After the calls, exactly one lock row for module 4 is left in LOCKTABLE.
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=4").Rows.Count)
        ' An account without a code stops the list; the accounts before it stay written.
        Dim hata = Assert.Throws(Of Exception)(Sub() m.InsertMuhasebe(New List(Of ModelMuhasebeGrup.MUHHESAP) From {
            New ModelMuhasebeGrup.MUHHESAP With {.MUHKOD = "100"}, New ModelMuhasebeGrup.MUHHESAP With {.MUHKOD = ""}}))
        ' The failure is a plain Exception, and the test matches its message text exactly.
        Assert.Equal("Muhasebe Kodu Belirtilmemiş ...", hata.Message)
        ' "100" comes before the empty code in the list and was written before the throw, so the
        ' list is not handled as one unit.
        Assert.Equal({"100", "120 01", "320 01"}, Kodlar("SELECT MUHKOD FROM MUHHESAP ORDER BY MUHKOD"))
        ' The failed call also leaves a single lock row for the module, the same as a successful
        ' call does.
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=4").Rows.Count)
        ' A code is stored as cleaned, so "320-01" replaces the card "320 01".
        m.InsertMuhasebe(New List(Of ModelMuhasebeGrup.MUHHESAP) From {New ModelMuhasebeGrup.MUHHESAP With {.MUHKOD = "320-01", .MUHADI1 = "Satıcılar"}})
        ' There are still three cards, because the cleaned code matched 320 01 and replaced it
        ' instead of adding a fourth card.
        Assert.Equal({"100", "120 01", "320 01"}, Kodlar("SELECT MUHKOD FROM MUHHESAP ORDER BY MUHKOD"))
    End Sub

    ''' <summary>
    ''' Seeds what a voucher save reads: local voucher type 1 pointing to document series 3, general
    ''' type 1 in the master database with record order 2 and special flag 1, and the module 4
    ''' counter for series 3 with prefix "M", next number 5 and width 4.
    ''' </summary>
    Private Sub FisTipi()
        db.Yaz("INSERT INTO MUHFISTIP(MUHFTNO, MUHFTKOD, MUHFTEVRAKNO) VALUES (@0, @1, @2)", 1, "MAH", 3)
        ' db.Master & "..MUHGENFISTIP" forms a SQL Server database..table name, so this row goes
        ' into the master database and not the company one.
        db.Yaz("INSERT INTO " & db.Master & "..MUHGENFISTIP(MUHGENFTNO, MUHGENFTTIP, MUHGENFTKAYONC, MUHGENFTOZELFIS) VALUES (@0, @1, @2, @3)", 1, 1, 2, 1)
        db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (@0, @1, @2, @3, @4)", 4, 3, "M", 5, 4)
    End Sub

    ''' <summary>
    ''' Builds one voucher line. ba is the line type: the totals below count 1 as debit, 2 as credit
    ''' and 3 in neither. The account code is also used as the description.
    ''' </summary>
    Private Shared Function Satir(kod As String, ba As Integer, tutar As Decimal, Optional dov As String = "") As ModelMuhasebeGrup.MUHHAR
        Return New ModelMuhasebeGrup.MUHHAR With {.MUHHARMUHKOD = kod, .MUHHARBATIPI = ba, .MUHHARTUTAR = tutar, .MUHHARDOVKOD = dov, .MUHHARACIKLAMA = kod}
    End Function

    <Fact>
    Public Sub InsertMuhasebeFis_NumaralarSatirlarVeToplamlar()
        ' The seeds must exist before the save, because both the document number and the line
        ' flags are read from them.
        FisTipi()
        Dim m As New ManageMuhasebe(db.Command, db.Master, "AYSE", db.Sirket)
        ' The 999 given for MUHFISBORCTOP does not survive; the stored 100 shows that local totals
        ' are recomputed from the lines.
        Dim fis As New ModelMuhasebeGrup.MUHFIS With {.MUHFISTAR = #5/20/2024#, .MUHFISCINSI = 1, .MUHFISKAYNAK = Moduller.Fatura, .MUHFISKAYITONC = 9,
            .MUHFISDOVKOD = "USD", .MUHFISMASMER = "MM1", .MUHFISDOVBORCTOP = 5, .MUHFISBORCTOP = 999,
            .MUHHARLIST = New List(Of ModelMuhasebeGrup.MUHHAR) From {Satir("120 01", 1, 100), Satir("600 01", 2, 40, "EUR"), Satir("391 01", 2, 60), Satir("900", 3, 7)}}
        ' One voucher goes in, and Single fails the test unless exactly one result comes back.
        Dim sonuc = m.InsertMuhasebeFis(New List(Of ModelMuhasebeGrup.MUHFIS) From {fis}).Single()
        ' The document number is the prefix plus the counter padded to the width: "M" and 5 padded
        ' to 4 digits gives "M0005".
        Assert.Equal({"1", "M0005"}, {CStr(sonuc.RefNo), sonuc.EvrakNo})
        Dim f = db.Oku("SELECT * FROM MUHFIS").Rows
        Assert.Equal(1, f.Count)
        ' The header keeps the record order 9 it was given and stores the module as its number 3.
        Assert.Equal({"M0005", "1", "9", "3"}, {CStr(f(0)("MUHFISNO")), CStr(f(0)("MUHFISREFNO")), CStr(f(0)("MUHFISKAYITONC")), CStr(f(0)("MUHFISKAYNAK"))})
        ' Local totals come from the lines (type 3 counts in neither); the currency totals as given.
        Assert.Equal({100D, 100D, 5D}, {CDec(f(0)("MUHFISBORCTOP")), CDec(f(0)("MUHFISALACAKTOP")), CDec(f(0)("MUHFISDOVBORCTOP"))})
        Dim h = db.Oku("SELECT * FROM MUHHAR ORDER BY MUHHARTUTAR DESC").Rows
        ' Sorting by amount descending gives 100, 60, 40 and 7, which produces this code order.
        Assert.Equal({"120 01", "391 01", "600 01", "900"}, h.Cast(Of DataRow).Select(Function(r) CStr(r("MUHHARMUHKOD"))))
        ' Every line carries ref 1 and record order 2, which matches the general type row seeded
        ' in FisTipi rather than the header's 9. Each line also carries special flag 1, module 3,
        ' and the header's MUHFISMASMER and date.
        Assert.All(h.Cast(Of DataRow), Sub(r) Assert.Equal({"1", "2", "1", "3", "MM1", "2024-05-20"},
            {CStr(r("MUHHARREFNO")), CStr(r("MUHHARKAYITONC")), CStr(r("MUHHAROZELFLAG")), CStr(r("MUHHARKAYNAK")), CStr(r("MUHHARMASMER")), CDate(r("MUHHARTAR")).ToString("yyyy-MM-dd")}))
        ' Lines without a currency take the voucher's USD, while the 600 01 line keeps its own
        ' EUR.
        Assert.Equal({"USD", "USD", "EUR", "USD"}, h.Cast(Of DataRow).Select(Function(r) CStr(r("MUHHARDOVKOD"))))
        ' One number was drawn, so the counter moved from 5 to 6.
        Assert.Equal(6, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))
        ' The counter is set through the instance overload, which adds one more.
        Assert.Equal(3, CInt(db.Deger("SELECT HARREFDEGER FROM HARREFNO WHERE HARREFMODUL=4")))
        ' There is a single type-3 log row, keyed by the voucher's ref number 1.
        Assert.Equal({"1"}, Kodlar("SELECT SIRLOGKYTREFNO FROM SIRKETLOG WHERE SIRLOGMODUL=4 AND SIRLOGKYTTIPI=3"))
        ' Each account the lines touch gets its balance, with its parent levels.
        Dim mizan = Function() db.Oku("SELECT MUHKOD, MUHRAKTIP, MUHBORC, MUHALACAK FROM MUHMIZDEGER ORDER BY 1, 2").AsEnumerable().Select(Function(r) $"{r(0)}:{r(1)}:{CInt(r(2))}:{CInt(r(3))}").ToArray()
        ' Each line account appears together with its parent, such as 120 01 with 120. The 900
        ' account has no parent and is zero on both sides because its only line is type 3.
        Assert.Equal({"120:1:100:0", "120 01:1:100:0", "391:1:0:60", "391 01:1:0:60", "600:1:0:40", "600 01:1:0:40", "900:1:0:0"}, mizan())

        ' A given reference and document number rewrite the voucher in full.
        fis.MUHFISREFNO = 1 : fis.MUHFISNO = "EL-7"
        fis.MUHHARLIST = New List(Of ModelMuhasebeGrup.MUHHAR) From {Satir("120 01", 1, 30), Satir("600 01", 2, 30)}
        Assert.Equal("EL-7", m.InsertMuhasebeFis(New List(Of ModelMuhasebeGrup.MUHFIS) From {fis}).Single().EvrakNo)
        Assert.Equal({"EL-7"}, Kodlar("SELECT MUHFISNO FROM MUHFIS"))
        ' Only the two new lines of 30 each remain under ref 1.
        Assert.Equal({30D, 30D}, db.Oku("SELECT MUHHARTUTAR FROM MUHHAR WHERE MUHHARREFNO=1").AsEnumerable().Select(Function(r) CDec(r(0))))
        ' The four old lines are gone, so the table holds only the new pair.
        Assert.Equal(2, db.Oku("SELECT * FROM MUHHAR").Rows.Count)
        ' The counter is still 6, because a given document number draws nothing.
        Assert.Equal(6, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))
        ' The credit total is recomputed from the new lines and comes to 30.
        Assert.Equal(30D, CDec(db.Deger("SELECT MUHFISALACAKTOP FROM MUHFIS")))
        ' The accounts of the old lines are refreshed too.
        Assert.Equal({"120:1:30:0", "120 01:1:30:0", "600:1:0:30", "600 01:1:0:30"}, mizan())

        ' Deleting by ref number removes the header and its lines, and the empty balance list
        ' shows that the balance rows are removed rather than left at zero.
        m.DeleteMuhasebeFis(1)
        Assert.Equal(0, db.Oku("SELECT * FROM MUHFIS").Rows.Count + db.Oku("SELECT * FROM MUHHAR").Rows.Count)
        Assert.Empty(mizan())
    End Sub

    <Fact>
    Public Sub InsertMuhasebeFis_TipVeModulZorunlu()
        ' The same seeds supply voucher type 1, which both vouchers below use.
        FisTipi()
        ' This overload takes no company argument.
        Dim m As New ManageMuhasebe(db.Command, db.Master, "AYSE")
        ' bos has a type and a module but no lines, so it passes both checks and is written with
        ' zero totals.
        Dim bos As New ModelMuhasebeGrup.MUHFIS With {.MUHFISCINSI = 1, .MUHFISKAYNAK = Moduller.Muhasebe, .MUHFISNO = "B1", .MUHHARLIST = New List(Of ModelMuhasebeGrup.MUHHAR)}
        ' Each round pairs bos with a voucher that lacks exactly one of the two: the type or the
        ' module.
        For Each eksik In {New ModelMuhasebeGrup.MUHFIS With {.MUHFISKAYNAK = Moduller.Muhasebe}, New ModelMuhasebeGrup.MUHFIS With {.MUHFISCINSI = 1}}
            ' bos comes first in the list, so it is written before the check on the second voucher
            ' throws.
            Dim hata = Assert.Throws(Of Exception)(Sub() m.InsertMuhasebeFis(New List(Of ModelMuhasebeGrup.MUHFIS) From {bos, eksik}))
            ' A voucher without a type gets the type message; the module message appears only when
            ' the type is present.
            Assert.Equal(If(eksik.MUHFISCINSI = 0, "Fiş Tipi Belirtilmemiş ...", "Lütfen Modül Belirtiniz ..."), hata.Message)
        Next
        ' A voucher before the faulty one stays written, with no lines and zero totals.
        Dim f = db.Oku("SELECT MUHFISREFNO, MUHFISBORCTOP, MUHFISALACAKTOP FROM MUHFIS ORDER BY 1").Rows
        ' Refs 1 and 3 remain, so the number between them was drawn in the first round without a
        ' voucher being kept under it.
        Assert.Equal({"1:0:0", "3:0:0"}, f.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{CInt(r(1))}:{CInt(r(2))}"))
        Assert.Equal(0, db.Oku("SELECT * FROM MUHHAR").Rows.Count)
        ' Two failed calls still leave a single lock row for the module.
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=4").Rows.Count)
    End Sub

    <Fact>
    Public Sub BelgeTur_IslemTipiFisTipiVarsayilan()
        ' Document-kind rows go into the master database, each tied to module 3 and a voucher
        ' type.
        Dim sql = "INSERT INTO " & db.Master & "..MUHBELTURU(MUHBELKOD, MUHBELMODULNO, MUHBELFISTIP) VALUES (@0, @1, @2)"
        ' In module 3, transaction type 5 maps to the document kind FATURA.
        db.Yaz("INSERT INTO " & db.Master & "..MUHBELISLEMTIP(MBITBELGETURU, MBITMODULNO, MBITISLEMTIP) VALUES (@0, @1, @2)", "FATURA", 3, 5)
        db.Yaz(sql, "MAKBUZ", 3, 2)
        db.Yaz(sql, "DIGER", 3, 0)
        Dim m As New ManageMuhasebe(db.Command, db.Master, "AYSE")
        ' Transaction type 5 finds FATURA. Type 6 has no mapping, so voucher type 2 gives MAKBUZ.
        ' The unknown voucher type 9 falls back to the type-0 row DIGER. The same inputs under
        ' another module give an empty string.
        Assert.Equal({"FATURA", "MAKBUZ", "DIGER", ""}, {m.BelgeTur(5, 2, Moduller.Fatura), m.BelgeTur(6, 2, Moduller.Fatura), m.BelgeTur(6, 9, Moduller.Fatura), m.BelgeTur(5, 2, Moduller.Kasa)})
        ' A failing query is shown, not thrown, and gives Nothing.
        Islemler.ApplicationServerPath = GeciciKlasor()
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        Assert.Null(New ManageMuhasebe(db.Command, "YOKMASTER", "AYSE").BelgeTur(5, 2, Moduller.Fatura))
        ' The failure shows exactly one message text, which is collected in metinler.
        Assert.Single(metinler)
    End Sub

    <Fact>
    Public Sub DeleteMuhasebe_YalnizHareketsizAltHesap()
        ' Seeds a parent 120, its child 120 01, and a standalone 320 01, all with MUHCALFLAG 0.
        For Each kod In {"120", "120 01", "320 01"}
            db.Yaz("INSERT INTO MUHHESAP(MUHKOD, MUHCALFLAG) VALUES (@0, 0)", kod)
        Next
        ' A single line on 120 01 gives that account movement.
        db.Yaz("INSERT INTO MUHHAR(MUHHARREFNO, MUHHARMUHKOD) VALUES (@0, @1)", 1, "120 01")
        Dim m As New ManageMuhasebe(db.Command, db.Master, "AYSE")
        Dim metinler As New List(Of String)
        For Each kod In {"120", "120 01"}
            ' Each refused delete shows one message, so an answer is set up before every call.
            Cevapla(MesajKutusu(DialogResult.OK, metinler))
            m.DeleteMuhasebe(kod)
        Next
        ' 120 is refused because it has a sub-level, and 120 01 because it has movement. The
        ' messages are collected in call order.
        Assert.Equal({"Belirtmiş Olduğunuz Muhasebe Hesabı Alt Seviyesi Mevcut ...", "Hareket Görmüş Muhasebe Hesabı Üzerinde Silme İşlemi Yapılamaz ..."}, metinler)
        ' An unknown code is passed without any exception.
        m.DeleteMuhasebe("999")
        m.DeleteMuhasebe("320 01")
        ' Only 320 01 is removed; it is a leaf with no lines.
        Assert.Equal({"120", "120 01"}, Kodlar("SELECT MUHKOD FROM MUHHESAP ORDER BY MUHKOD"))
    End Sub

    <Fact>
    Public Sub ParamFisTip_StokVeSiparisTipiIleGenelTipi()
        ' Stock voucher types 5 and 6 go into the company database, and their general rows go into
        ' the master database below.
        Dim stk = "INSERT INTO STKFISTIP(STKFTNO, STKFTKOD, STKFTONAY, STKFTEVRAKNO, STKFTFIYTIP, STKFTMUHFTNO, STKFTMUHGRUP) VALUES (@0, @1, @2, @3, @4, @5, @6)"
        db.Yaz(stk, 5, "GIR", 1, 2, "A", 7, "G1")
        db.Yaz(stk, 6, "CIK", 1, 4, "B", 8, "G2")
        Dim gen = "INSERT INTO " & db.Master & "..STKGENFISTIP(STKGENFTNO, STKGENFTKOD, STKGENFTKAYONC, STKGENFTDEPO, STKGENFTTIP, STKGENFTMUH) VALUES (@0, @1, @2, @3, @4, @5)"
        db.Yaz(gen, 5, "GENGIR", 1, 1, 1, 1)
        db.Yaz(gen, 6, "GENCIK", 0, 0, 2, 0)
        db.Yaz("INSERT INTO SIPFISTIP(SIPFTNO, SIPFTKOD, SIPFTEVRAKNO, SIPFTIRSFTNO, SIPFTFATFTNO, SIPFTKESINSIP, SIPFTEEVRAKNO) VALUES (@0, @1, @2, @3, @4, @5, @6)", 202, "SAT", 9, 3, 4, 1, 8)
        db.Yaz("INSERT INTO " & db.Master & "..SIPGENFISTIP(SIPGENFTNO, SIPGENFTKOD, SIPGENFTTIP, SIPGENFTACKAPA, SIPGENFTKAYONC) VALUES (@0, @1, @2, @3, @4)", 202, "GENSAT", 2, 1, 1)

        ' Reading type 5 for the stock module fills the stock part and the general stock part from
        ' the rows numbered 5.
        Dim p = New ManageFisTip(db.Command, 5, Moduller.Stok, db.Master).ParamFisTip
        Assert.Equal({"5", "GIR", "1", "2", "A", "7", "G1"}, {CStr(p.Stok.STKFTNO), p.Stok.STKFTKOD, CStr(p.Stok.STKFTONAY), CStr(p.Stok.STKFTEVRAKNO), p.Stok.STKFTFIYTIP, CStr(p.Stok.STKFTMUHFTNO), p.Stok.STKFTMUHGRUP})
        Assert.Equal({"5", "GENGIR", "1", "1", "1", "1"}, {CStr(p.StokGenel.STKGENFTNO), p.StokGenel.STKGENFTKOD, CStr(p.StokGenel.STKGENFTKAYONC), CStr(p.StokGenel.STKGENFTDEPO), CStr(p.StokGenel.STKGENFTTIP), CStr(p.StokGenel.STKGENFTMUH)})
        ' A stock read leaves the order part at its default of 0.
        Assert.Equal(0, p.Siparis.SIPFTNO)

        ' A company name given is used for this read only.
        Islemler.SirketName = "YOKSIRKET"
        Dim s = New ManageFisTip(db.Command, 202, Moduller.Siparis, db.Master, db.Sirket).ParamFisTip
        ' Even though the company was given, the global name is unchanged after the read, and the
        ' rows still came from db.Sirket.
        Assert.Equal("YOKSIRKET", Islemler.SirketName)
        Assert.Equal({"202", "SAT", "9", "3", "4", "1", "8"}, {CStr(s.Siparis.SIPFTNO), s.Siparis.SIPFTKOD, CStr(s.Siparis.SIPFTEVRAKNO), CStr(s.Siparis.SIPFTIRSFTNO), CStr(s.Siparis.SIPFTFATFTNO), CStr(s.Siparis.SIPFTKESINSIP), CStr(s.Siparis.SIPFTEEVRAKNO)})
        Assert.Equal({"202", "GENSAT", "2", "1", "1"}, {CStr(s.SiparisGenel.SIPGENFTNO), s.SiparisGenel.SIPGENFTKOD, CStr(s.SiparisGenel.SIPGENFTTIP), CStr(s.SiparisGenel.SIPGENFTACKAPA), CStr(s.SiparisGenel.SIPGENFTKAYONC)})
        ' An order read leaves the general stock part at its empty default.
        Assert.Equal("", s.StokGenel.STKGENFTKOD)

        ' An unknown type leaves both at their defaults; a module without voucher types throws.
        Dim yok = New ManageFisTip(db.Command, 99, Moduller.Stok, db.Master, db.Sirket).ParamFisTip
        ' Type 99 matches no row, so both parts stay empty and nothing is raised.
        Assert.Equal({"", ""}, {yok.Stok.STKFTKOD, yok.StokGenel.STKGENFTKOD})
        ' The constructor itself throws here, so ParamFisTip is never reached.
        Assert.Equal("Depo Modülü İçin Fiş Tipi Okunamaz ...", Assert.Throws(Of Exception)(Function() New ManageFisTip(db.Command, 1, Moduller.Depo, db.Master, db.Sirket)).Message)
        ' No parameters remain on the shared command after the throw.
        Assert.Empty(db.Command.Parameters)
    End Sub

End Class
