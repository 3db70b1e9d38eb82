Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models

''' <summary>
''' Tests ManageIseAlim, which stores an applicant and eight child lists in the db.IK database, and
''' the leave records of ManagePersonel. Each test gets its own Veritabani.
''' </summary>
Public Class ManageIseAlimPersonelTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    ''' <summary>
    ''' Releases this test's database.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Fills all eight lists, with two experience rows so that removing one can be checked.
    ''' ADAYCINSIYET and ADAYTECILTAR are left unset to expose their stored defaults.
    ''' </summary>
    Private Shared Function Aday() As ModelIseAlimGrup
        Dim g As New ModelIseAlimGrup
        g.Aday = New ModelIseAlimGrup.TIK_ISEALIMADAY With {.ADAYTCFLAG = 1, .ADAYADI = "Ayşe", .ADAYSOYAD = "Kaya", .ADAYTCNO = "123", .ADAYBASVURTAR = #3/15/2024#,
            .ADAYDOGTAR = #5/6/1990#, .ADAYCOCUKSAY = 2, .ADAYUCRETBEKLENTI = 45000.5D, .ADAYBASVURUDEP = 3, .ADAYBASVURUPOZISYON = 4, .ADAYKANGRUBU = "0+", .ADAYACIK5 = "son"}
        g.Sertifikalar.Add(New ModelIseAlimGrup.TIK_ISEALIMSERTIFIKA With {.SRTKURSAD = "Kaynak", .SRTVERENFIRMA = "F", .SRTTAR = #1/2/2020#, .SRTSURE = "40 saat", .SRTAD = "S1"})
        g.Baglantilar.Add(New ModelIseAlimGrup.TIK_ISEALIMBAGLANTI With {.BGLTUR = "Web", .BGLADRES = "w"})
        g.Referanslar.Add(New ModelIseAlimGrup.TIK_ISEALIMREFERANS With {.REFADSOYAD = "Ref", .REFFIRMA = "RF", .REFPOZISYON = "Şef", .REFTELNO = "555"})
        g.Tecrubeler.Add(New ModelIseAlimGrup.TIK_ISEALIMTECRUBE With {.TECFIRMA = "T1", .TECGOREV = "Usta", .TECGIRTAR = #1/1/2015#, .TECCIKTAR = #1/1/2020#, .TECTOPLAMCALISMA = "5 yıl"})
        g.Tecrubeler.Add(New ModelIseAlimGrup.TIK_ISEALIMTECRUBE With {.TECFIRMA = "T2"})
        g.Hobiler.Add(New ModelIseAlimGrup.TIK_ISEALIMHOBI With {.HOBIACIK = "Satranç"})
        g.Ogrenim.Add(New ModelIseAlimGrup.TIK_ISEALIMOGRENIM With {.OGROKUL = "Lise", .OGRIL = "İzmir", .OGRBASTAR = #9/1/2005#, .OGRBITTAR = #6/1/2009#, .OGRNOTORT = 82.75D})
        g.Diller.Add(New ModelIseAlimGrup.TIK_ISEALIMDIL With {.DILAD = "EN", .DILOKUMA = 3, .DILYAZMA = 2, .DILKONUSMA = 1})
        g.Beceriler.Add(New ModelIseAlimGrup.TIK_ISEALIMBECERI With {.BECERITIP = 1, .BECERIADI = "Excel", .BECERIDERECE = 4, .BECERIACIK = "iyi"})
        Return g
    End Function

    ''' <summary>Each list table's rows as "ADAYID first-column", in insert order.</summary>
    Private Function Listeler() As String()
        ' r(0) and r(1) are the first two columns of each row, so BECERI shows 1 from its type
        ' column, not its name. Tables follow this array's order.
        Return {"SERTIFIKA", "BAGLANTI", "REFERANS", "TECRUBE", "HOBI", "OGRENIM", "DIL", "BECERI"}.SelectMany(
            Function(t) db.Oku($"SELECT * FROM {db.IK}..TIK_ISEALIM{t}").AsEnumerable().Select(Function(r) $"{t} {r(0)} {r(1)}")).ToArray()
    End Function

    <Fact>
    Public Sub IseAlim_AdayVeSekizListeEklenirGuncellenir()
        ' The company name given here is also expected in Islemler.SirketName at the end of the
        ' test.
        Dim m As New ManageIseAlim(db.Command, db.Master, "AYSE", "Ayşe", db.Sirket, db.IK)
        Dim g = Aday()
        ' A new applicant gets id 1, which InsertIseAlim returns and also leaves in the model for
        ' the later update.
        Assert.Equal(1, m.InsertIseAlim(g).AdayId)
        Dim a = db.Oku($"SELECT * FROM {db.IK}..TIK_ISEALIMADAY").Rows(0)
        ' The unset ADAYCINSIYET comes back as an empty string.
        Assert.Equal({"1", "1", "Ayşe", "Kaya", "123", "2", "3", "4", "0+", "son", ""}, {"ADAYID", "ADAYTCFLAG", "ADAYADI", "ADAYSOYAD", "ADAYTCNO", "ADAYCOCUKSAY", "ADAYBASVURUDEP", "ADAYBASVURUPOZISYON", "ADAYKANGRUBU", "ADAYACIK5", "ADAYCINSIYET"}.Select(Function(c) CStr(a(c))))
        ' The unset ADAYTECILTAR is stored as 1 January 1900.
        Assert.Equal({#3/15/2024#, #5/6/1990#, #1/1/1900#}, {CDate(a("ADAYBASVURTAR")), CDate(a("ADAYDOGTAR")), CDate(a("ADAYTECILTAR"))})
        Assert.Equal(45000.5D, CDec(a("ADAYUCRETBEKLENTI")))
        ' Every list row carries applicant id 1, and both experience rows are kept in insert
        ' order.
        Assert.Equal({"SERTIFIKA 1 Kaynak", "BAGLANTI 1 Web", "REFERANS 1 Ref", "TECRUBE 1 T1", "TECRUBE 1 T2", "HOBI 1 Satranç", "OGRENIM 1 Lise", "DIL 1 EN", "BECERI 1 1"}, Listeler())
        Dim o = db.Oku($"SELECT * FROM {db.IK}..TIK_ISEALIMOGRENIM").Rows(0)
        ' "82,75" here, like "1,5" and "12,25" in the leave tests, is formatted with the current
        ' culture, so these expectations need a comma as decimal separator.
        Assert.Equal({"İzmir", "20050901", "20090601", "82,75"}, {CStr(o("OGRIL")), CDate(o("OGRBASTAR")).ToString("yyyyMMdd"), CDate(o("OGRBITTAR")).ToString("yyyyMMdd"), CDec(o("OGRNOTORT")).ToString("0.##")})
        Assert.Equal({"3 2 1", "4 iyi"}, {String.Join(" ", db.Oku($"SELECT DILOKUMA, DILYAZMA, DILKONUSMA FROM {db.IK}..TIK_ISEALIMDIL").Rows(0).ItemArray), String.Join(" ", db.Oku($"SELECT BECERIDERECE, BECERIACIK FROM {db.IK}..TIK_ISEALIMBECERI").Rows(0).ItemArray)})

        ' The id now in the model updates the applicant; every list replaces the stored rows.
        g.Aday.ADAYADI = "Ayşen"
        ' The second save must now drop T1, remove the only hobby and add DE after EN.
        g.Tecrubeler.RemoveAt(0)
        g.Hobiler.Clear()
        g.Diller.Add(New ModelIseAlimGrup.TIK_ISEALIMDIL With {.DILAD = "DE"})
        ' The same id 1 comes back because the applicant row is updated, not added.
        Assert.Equal(1, m.InsertIseAlim(g).AdayId)
        Assert.Equal({"1 Ayşen"}, db.Oku($"SELECT ADAYID, ADAYADI FROM {db.IK}..TIK_ISEALIMADAY").AsEnumerable().Select(Function(r) $"{r(0)} {r(1)}"))
        ' The stored lists match the model exactly: T1 and the hobby are gone, and DE follows EN.
        Assert.Equal({"SERTIFIKA 1 Kaynak", "BAGLANTI 1 Web", "REFERANS 1 Ref", "TECRUBE 1 T2", "OGRENIM 1 Lise", "DIL 1 EN", "DIL 1 DE", "BECERI 1 1"}, Listeler())
        ' Islemler.SirketName is shared state and holds the company given to ManageIseAlim.
        Assert.Equal(db.Sirket, Islemler.SirketName)
    End Sub

    <Fact>
    Public Sub IseAlim_EksikListeHataVerirHicbirSeyYazilmaz()
        Dim m As New ManageIseAlim(db.Command, db.Master, "AYSE", "Ayşe", db.Sirket, db.IK)
        Dim g = Aday()
        ' The first save stores the applicant and all lists, as in the test above.
        m.InsertIseAlim(g)
        Dim ilk = Listeler()
        ' A list left Nothing: the applicant and every list are rolled back to what was stored.
        g.Aday.ADAYADI = "Yeni"
        ' An emptied list is valid; the list set to Nothing is what makes the save fail.
        g.Sertifikalar.Clear()
        g.Referanslar = Nothing
        ' The failure is rethrown as a plain Exception whose message starts with "Hata oluştu: ".
        Dim ex = Assert.Throws(Of Exception)(Sub() m.InsertIseAlim(g))
        Assert.StartsWith("Hata oluştu: ", ex.Message)
        ' The name change is undone, and every list, including the cleared certificates, matches
        ' the snapshot.
        Assert.Equal("Ayşe", db.Deger($"SELECT ADAYADI FROM {db.IK}..TIK_ISEALIMADAY"))
        Assert.Equal(ilk, Listeler())
        ' A new applicant is not left behind, and keeps id 0 for the next try.
        Dim yeni = Aday()
        yeni.Referanslar = Nothing
        Assert.Throws(Of Exception)(Sub() m.InsertIseAlim(yeni))
        ' No id is left in the failed model, so a retry inserts again instead of updating a row
        ' that does not exist.
        Assert.Equal(0, yeni.Aday.ADAYID)
        Assert.Equal(1, CInt(db.Deger($"SELECT COUNT(*) FROM {db.IK}..TIK_ISEALIMADAY")))
    End Sub

    ''' <summary>
    ''' Id 0 means a new leave. The bas parameter lets a test move the start, for example to 17
    ''' March, after the fixed end of 16 March 17:30.
    ''' </summary>
    Private Shared Function Izin(Optional id As Integer = 0, Optional bas As Date = #3/15/2024 8:30:00 AM#) As ModelPersonel.PERIZIN
        Return New ModelPersonel.PERIZIN With {.PERIZINID = id, .PERIZINTAR = #3/10/2024#, .PERIZINTUR = 2, .PERIZINTURTIPI = True, .PERIZINBASTAR = bas,
            .PERIZINBITTAR = #3/16/2024 5:30:00 PM#, .PERIZINTOPSUREGUN = 1.5D, .PERIZINTOPSURESAAT = 12.25D, .PERIZINTEL1 = "555", .PERIZINAMIR = "O'Neil", .PERIZINSEBEP = "Tatil"}
    End Function

    Private Function Izinler() As String()
        ' Produces one string per leave, ordered by id, with times in 24-hour form and decimals in
        ' the current culture, so 1.5D prints as 1,5.
        Return db.Oku($"SELECT * FROM {db.IK}..TIK_PERIZIN ORDER BY PERIZINID").AsEnumerable().Select(Function(r) $"{r("PERIZINID")} {r("PERIZINPERID")} {CDate(r("PERIZINTAR")):yyyyMMdd} {r("PERIZINTUR")} {r("PERIZINTURTIPI")} {CDate(r("PERIZINBASTAR")):yyyyMMdd HH:mm} {CDate(r("PERIZINBITTAR")):yyyyMMdd HH:mm} {CDec(r("PERIZINTOPSUREGUN")):0.##} {CDec(r("PERIZINTOPSURESAAT")):0.##} {r("PERIZINAMIR")} {r("PERIZINSEBEP")}").ToArray()
    End Function

    <Fact>
    Public Sub PerIzin_EkleGuncelleSil()
        ' Leaves written through p are stored under person 5, whatever PERIZINPERID the model
        ' holds.
        Dim p As New ManagePersonel(db.Command, 5, db.IK, "AYSE")
        ' Returns 2 for the two new leaves, which get ids 1 and 2.
        Assert.Equal(2, p.InsertPerIzın(New List(Of ModelPersonel.PERIZIN) From {Izin(), Izin()}))
        Assert.Equal({"1 5 20240310 2 True 20240315 08:30 20240316 17:30 1,5 12,25 O'Neil Tatil", "2 5 20240310 2 True 20240315 08:30 20240316 17:30 1,5 12,25 O'Neil Tatil"}, Izinler())
        ' A stored id updates that leave; another person's manager leaves it alone.
        Dim d = Izin(1, #3/14/2024 9:00:00 AM#)
        d.PERIZINTURTIPI = False
        d.PERIZINSEBEP = "Rapor"
        ' Id 1 is an update: leave 1 changes in place and no third row appears.
        Assert.Equal(1, p.InsertPerIzın(New List(Of ModelPersonel.PERIZIN) From {d}))
        Dim baska As New ManagePersonel(db.Command, 6, db.IK, "AYSE")
        d.PERIZINSEBEP = "X"
        Assert.Equal(1, baska.PerIzinUpdate(d))
        ' A new leave through person 6's manager gets id 3 and person 6.
        baska.InsertPerIzın(New List(Of ModelPersonel.PERIZIN) From {Izin()})
        Assert.Equal({"1 5 20240310 2 False 20240314 09:00 20240316 17:30 1,5 12,25 O'Neil Rapor", "2 5 20240310 2 True 20240315 08:30 20240316 17:30 1,5 12,25 O'Neil Tatil", "3 6 20240310 2 True 20240315 08:30 20240316 17:30 1,5 12,25 O'Neil Tatil"}, Izinler())
        ' No person, or an end before the start, is refused before anything is written.
        Assert.Equal("Lütfen Personel Seçiniz ...", Assert.Throws(Of Exception)(Sub() Call New ManagePersonel(db.Command, 0, db.IK, "AYSE").InsertPerIzın(New List(Of ModelPersonel.PERIZIN) From {Izin()})).Message)
        ' The start of 17 March 00:00 lies after the end of 16 March 17:30, so the save is
        ' refused.
        Assert.StartsWith("İzin Başlangıç Tarihi", Assert.Throws(Of Exception)(Sub() p.InsertPerIzın(New List(Of ModelPersonel.PERIZIN) From {Izin(0, #3/17/2024#)})).Message)
        ' Neither refused call wrote a row.
        Assert.Equal(3, Izinler().Length)
        ' Delete takes one leave of the person; id 0 takes all of the person's leaves.
        baska.PerIzinDelete(1)
        p.PerIzinDelete(2)
        Assert.Equal({1, 3}, Izinler().Select(Function(s) CInt(s.Split(" "c)(0))))
        ' Id 0 removes leave 1, person 5's last one, and keeps person 6's leave 3.
        p.PerIzinDelete(0)
        Assert.Equal({3}, Izinler().Select(Function(s) CInt(s.Split(" "c)(0))))
    End Sub

End Class
