Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Enums.Eta
Imports ElleVel.Obredex.Enums.Invoice

''' <summary>
''' Tests lookups and inserts of ManageIslemler and ManageEIslemler, each against a fresh
''' Veritabani.
''' </summary>
Public Class ManageIslemlerTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    <Fact>
    Public Sub OzelKodKontrol_ModulKonuVeKod()
        ' Stores one special code for module 2, topic 4. Moduller.Cari finds it, and each False
        ' below changes exactly one of module, topic or code.
        db.Yaz("INSERT INTO OZELKOD(OZKODMODUL, OZKODKONU, OZKODKODU) VALUES (@0, @1, @2)", 2, 4, "BOLGE1")
        Dim m As New ManageIslemler(db.Sirket, db.Command, db.Master, "AYSE")
        Assert.True(m.OzelKodKontrol(Moduller.Cari, 4, "BOLGE1"))
        Assert.False(m.OzelKodKontrol(Moduller.Cari, 5, "BOLGE1"))
        Assert.False(m.OzelKodKontrol(Moduller.Stok, 4, "BOLGE1"))
        Assert.False(m.OzelKodKontrol(Moduller.Cari, 4, "BOLGE2"))
        ' A failing query is passed on, not read as not found.
        Assert.Contains("YOKSIRKET", Assert.Throws(Of Exception)(Function() New ManageIslemler("YOKSIRKET", db.Command, db.Master, "AYSE").OzelKodKontrol(Moduller.Cari, 4, "BOLGE1")).Message)
    End Sub

    <Fact>
    Public Sub InsertAciklamaVeSirket()
        ' This overload takes no company name.
        Dim m As New ManageIslemler(db.Command, db.Master, "AYSE")
        ' The 7 passed last becomes ACIKREFNO of every row, overriding the 99 on the first.
        m.InsertAciklama(New List(Of ModelAciklamalarGrup.ACIKLAMALAR) From {
            New ModelAciklamalarGrup.ACIKLAMALAR With {.ACIKMODUL = 17, .ACIKKONU = 1, .ACIKTIP = 2, .ACIKKOD = "SIP1", .ACIKREFNO = 99, .ACIKITEMNO = 1, .ACIKDETAY = "Birinci"},
            New ModelAciklamalarGrup.ACIKLAMALAR With {.ACIKMODUL = 17, .ACIKKONU = 1, .ACIKTIP = 2, .ACIKKOD = "SIP1", .ACIKITEMNO = 2, .ACIKDETAY = Nothing}}, 7)
        Dim a = db.Oku("SELECT ACIKMODUL, ACIKTIP, ACIKKOD, ACIKREFNO, ACIKITEMNO, ACIKDETAY FROM ACIKLAMALAR ORDER BY ACIKITEMNO")
        Assert.Equal({7, 7}, a.AsEnumerable().Select(Function(r) CInt(r("ACIKREFNO"))))
        ' A detail of Nothing is stored as an empty string.
        Assert.Equal({"Birinci", ""}, a.AsEnumerable().Select(Function(r) CStr(r("ACIKDETAY"))))
        Assert.Equal({17, 2}, {CInt(a.Rows(1)("ACIKMODUL")), CInt(a.Rows(1)("ACIKTIP"))})

        ' Writes to the master database's SIRKET table; the unset SIREKDATE1 comes back as 1
        ' January 1900.
        m.InsertSirket(New List(Of ModelYardimciAraclarGrup.SIRKET) From {
            New ModelYardimciAraclarGrup.SIRKET With {.SIRKOD = "01", .SIRDONEM = 2024, .SIRKISAADI = "Acme", .SIRDBNAME = db.Sirket, .SIRDONBASTAR = #1/1/2024#, .SIRDONSONTAR = #12/31/2024#, .SIRCALFLAG = 1, .SIREKDBL1 = 2.5D}})
        Dim s = db.Oku("SELECT * FROM " & db.Master & "..SIRKET").Rows
        Assert.Equal(1, s.Count)
        Assert.Equal({"01", "2024", "Acme", db.Sirket}, {CStr(s(0)("SIRKOD")), CStr(s(0)("SIRDONEM")), CStr(s(0)("SIRKISAADI")), CStr(s(0)("SIRDBNAME"))})
        Assert.Equal({#1/1/2024#, #12/31/2024#, #1/1/1900#}, {CDate(s(0)("SIRDONBASTAR")), CDate(s(0)("SIRDONSONTAR")), CDate(s(0)("SIREKDATE1"))})
        Assert.Equal(2.5D, CDec(s(0)("SIREKDBL1")))
        ' A failure comes back as a plain Exception carrying the server's message.
        Dim hata = Assert.Throws(Of Exception)(Sub() Call New ManageIslemler(db.Command, "YOKMASTER", "AYSE").InsertSirket(New List(Of ModelYardimciAraclarGrup.SIRKET) From {New ModelYardimciAraclarGrup.SIRKET}))
        ' With master YOKMASTER the insert fails, and the message that comes through names the
        ' table.
        Assert.Contains("SIRKET", hata.Message)
    End Sub

    <Fact>
    Public Sub GetStokOzellikler_FisModulVeStok()
        Dim sql = "INSERT INTO TSTKHAROZELLIK(STKFISID, STKMODUL, STKHAROZSTKKOD, STKHAROZELLIK, STKHARDEGER, STKHARDEGER2) VALUES (@0, @1, @2, @3, @4, @5)"
        ' Only the first two rows match fiş 12, module 17 and stock S1; each later row differs in
        ' exactly one of the three.
        db.Yaz(sql, 12, 17, "S1", "Renk", "Mavi", "Koyu")
        ' This row's second value, written as Nothing, comes back as "" below.
        db.Yaz(sql, 12, 17, "S1", "Boy", "40", Nothing)
        db.Yaz(sql, 13, 17, "S1", "Renk", "Kırmızı", "")
        db.Yaz(sql, 12, 1, "S1", "Renk", "Yeşil", "")
        db.Yaz(sql, 12, 17, "S2", "Renk", "Sarı", "")
        ' Moduller.Siparis selects the module 17 rows here. The result is sorted so the checks do
        ' not depend on read order.
        Dim l = New ManageIslemler(db.Command, db.Master, "AYSE").GetStokOzellikler(Moduller.Siparis, "S1", 12).OrderBy(Function(o) o.STKHAROZELLIK).ToList()
        Assert.Equal({"Boy=40", "Renk=Mavi"}, l.Select(Function(o) o.STKHAROZELLIK & "=" & o.STKHARDEGER))
        Assert.Equal({"", "Koyu"}, l.Select(Function(o) o.STKHARDEGER2))
        Assert.Equal({12, 17, 12, 17}, {l(0).STKFISID, l(0).STKMODUL, l(1).STKFISID, l(1).STKMODUL})
        ' The call leaves no parameters on the shared command, so the next user of db.Command
        ' starts clean.
        Assert.Empty(db.Command.Parameters)
    End Sub

    <Fact>
    Public Sub SelectIsletmeBilgileri_HerKonuKendiAlanina()
        ' Each topic's row holds the name of the field it fills (the two identity types are numbers).
        Dim adlar As New Dictionary(Of String, String) From {{"TcKimlikNo", "TcNo"}, {"FaaliyetKonusu", "FAKonusu"}, {"MerkezIsyeri", "MerkezIsyeriKodu"}, {"EImza_VKNo", "EImzaVergiHesNo"}}
        ' Maps each field name to the string stored under its topic.
        Dim beklenen As New Dictionary(Of String, String)
        Dim sql = "INSERT INTO TSABITLER(SABITMODUL, SABITKONU, SABITSTR, SABITKULKOD) VALUES (@0, @1, @2, @3)"
        For Each ad In [Enum].GetNames(GetType(SabitKonuTip))
            ' Names not found in adlar lose their underscores to give the field name.
            Dim alan = If(adlar.ContainsKey(ad), adlar(ad), ad.Replace("_", ""))
            ' The two identity-type fields need numbers, so they get "1" and "2". Every other
            ' field stores its own name, which shows it was filled from its own topic.
            beklenen(alan) = If(alan = "KimlikTuru", "1", If(alan = "EImzaKimlikTuru", "2", alan))
            db.Yaz(sql, 25, CInt([Enum].Parse(GetType(SabitKonuTip), ad)), beklenen(alan), "")
        Next
        ' A user's own row, another module and an unknown topic are left out.
        db.Yaz(sql, 25, CInt(SabitKonuTip.Unvan), "Kullanıcı", "AYSE")
        db.Yaz(sql, 24, CInt(SabitKonuTip.Sehir), "Başka", "")
        db.Yaz(sql, 25, 99, "Bilinmeyen", "")
        Dim e As New ManageEIslemler(db.Command, db.Master, "AYSE")
        Dim sonuc = e.SelectIsletmeBilgileri()
        ' There are 44 distinct fields, so no two topics map to the same field.
        Assert.Equal(44, beklenen.Count)
        For Each b In beklenen
            ' CallByName reads each property by name, and CStr turns the numeric identity types
            ' back into "1" and "2".
            Assert.Equal(b.Key & "=" & b.Value, b.Key & "=" & CStr(CallByName(sonuc, b.Key, CallType.Get)))
        Next
        ' DigerUnvan has no topic row here and stays empty.
        Assert.Equal("", sonuc.DigerUnvan)
        ' An identity type that is not a number throws.
        db.Yaz("UPDATE TSABITLER SET SABITSTR=@0 WHERE SABITKONU=@1", "TC", CInt(SabitKonuTip.KimlikTuru))
        ' "TC" cannot be converted to a number, so the whole read fails.
        Assert.Throws(Of InvalidCastException)(Sub() e.SelectIsletmeBilgileri())
    End Sub

    <Fact>
    Public Sub BirimVeDovizDonusum_IkiYonVeVarsayilanlar()
        Dim sql = "INSERT INTO " & db.Master & "..TSTKBIRIMDON(STKBRMKOD, STKBRMDONKOD) VALUES (@0, @1)"
        db.Yaz(sql, "KG", "KGM")
        db.Yaz(sql, "PAKET", "")
        db.Yaz("INSERT INTO " & db.Master & "..TDOVBIRIMDON(DOVBRMKOD, DOVBRMDONKOD) VALUES (@0, @1)", "EURO", "EUR")
        Dim e As New ManageEIslemler(db.Command, db.Master, "AYSE")
        ' Lookups ignore case ("kg" still finds KG). Unknown units give C62 toward GIB and ADET
        ' from it, and an empty target (PAKET) or Nothing also gives C62.
        Assert.Equal({"KGM", "KG", "C62", "ADET", "C62", "C62"}, {
            e.BirimDonusum("kg", BirimTip.ObredexToGib), e.BirimDonusum("KGM", BirimTip.GibToObredex),
            e.BirimDonusum("LT", BirimTip.ObredexToGib), e.BirimDonusum("XYZ", BirimTip.GibToObredex),
            e.BirimDonusum("PAKET", BirimTip.ObredexToGib), e.BirimDonusum(Nothing, BirimTip.ObredexToGib)})
        ' "euro" still finds EURO, and an unknown currency gives TRY toward GIB and TL from it.
        Assert.Equal({"EUR", "EURO", "TRY", "TL"}, {
            e.DovizDonusum("euro", BirimTip.ObredexToGib), e.DovizDonusum("EUR", BirimTip.GibToObredex),
            e.DovizDonusum("GBP", BirimTip.ObredexToGib), e.DovizDonusum("GBP", BirimTip.GibToObredex)})
        ' Neither converter leaves parameters on the shared command.
        Assert.Empty(db.Command.Parameters)
    End Sub

End Class
