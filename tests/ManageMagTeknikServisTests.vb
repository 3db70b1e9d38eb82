Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models.ModelMagTeknikServis

''' <summary>
''' Runs ManageMagTeknikServis against a test database, checking that a visit voucher is saved with
''' its machines and a visit activity, that a re-save only updates it, and how lists, the customer
''' template and deletes behave.
''' </summary>
Public Class ManageMagTeknikServisTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance of this class under xUnit, so every test starts from a fresh
    ''' database that Dispose then releases.
    ''' </summary>
    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Every machine gets the same ranges and readings, so the expected rows differ only in code
    ''' and product; a machine built with an empty code is expected not to be stored at all.
    ''' </summary>
    Private Shared Function Makine(kod As String, Optional urun As String = "U1") As TMAGTEKSERHAR
        Return New TMAGTEKSERHAR With {.MAKINEKODU = kod, .MAKINEADI = kod & " adı", .KULLANILANURUN = urun, .REFRAKTOMETREDEGERBAS = 1.5D, .REFRAKTOMETREDEGERBIT = 2.5D,
            .IDEALKONSANTRASYONBAS = 5, .IDEALKONSANTRASYONBIT = 8, .IDEALPHBAS = 8.5D, .IDEALPHBIT = 9.2D, .ILETKENLIKDEGERIMAX = 1200,
            .REFRAKTOMETREDEGERI = 2.1D, .IDEALKONSANTRASYONDEGERI = 6.3D, .PHDEGERI = 8.9D, .ILETKENLIKDEGERI = 950, .KAPALIMAKINE = 1, .TEMIZLIK = 1, .ACIKLAMA1 = "n"}
    End Function

    ''' <summary>
    ''' Fixed header values let the tests check them column by column; ENLEM reappears at the end of
    ''' each activity row.
    ''' </summary>
    Private Shared Function Fis(ParamArray makineler As TMAGTEKSERHAR()) As TMAGTEKSERFIS
        Return New TMAGTEKSERFIS With {.TARIH = #3/15/2024#, .CARIKODU = "C1", .CARIUNVAN = "Bir", .YETKILI = "Ali", .ACIKLAMA1 = "a1", .ENLEM = "38.42", .BOYLAM = "27.14",
            .TEKNIKSERVISHAREKET = makineler.ToList()}
    End Function

    ''' <summary>
    ''' Rows are ordered by ID and decimals are formatted with "0.##", so 9.20 becomes "9,2"; the
    ''' expected strings use a comma, so they assume a culture whose decimal separator is a comma.
    ''' </summary>
    Private Function Makineler() As String()
        Return db.Oku("SELECT * FROM TMAGTEKSERHAR ORDER BY ID").AsEnumerable().Select(Function(r) $"{r("FISID")} {r("MAKINEKODU")} {r("KULLANILANURUN")} {CDec(r("IDEALPHBIT")):0.##} {CDec(r("PHDEGERI")):0.##} {CDec(r("ILETKENLIKDEGERI")):0.##} {r("KAPALIMAKINE")} {r("ACIKLAMA1")}").ToArray()
    End Function

    <Fact>
    Public Sub Fis_MakinelerAktiviteVeGuncelleme()
        Dim m As New ManageMagTeknikServis(db.Command, db.Master, "AYSE", "Ayşe", db.Sirket)
        Dim f = Fis(Makine("M1"), Makine(""), Makine("M2", "U2"))
        ' The result holds the new ID 1, which is also written back to f.ID, and that ID decides
        ' that the later save is an update.
        Assert.Equal({1}, m.InsertMAGTeknikServisFis(New List(Of TMAGTEKSERFIS) From {f}).Select(Function(r) r.Id))
        Assert.Equal(1, f.ID)
        Dim h = db.Oku("SELECT * FROM TMAGTEKSERFIS").Rows(0)
        Assert.Equal({"C1", "Bir", "Ali", "a1", "38.42", "27.14", "AYSE", "AYSE"}, {"CARIKODU", "CARIUNVAN", "YETKILI", "ACIKLAMA1", "ENLEM", "BOYLAM", "EKLEYEN", "GUNCELLEYEN"}.Select(Function(c) CStr(h(c))))
        Assert.Equal(#3/15/2024#, CDate(h("TARIH")))
        ' Only the date part is compared, because the insert stamps the current time.
        Assert.Equal(Date.Today, CDate(h("EKLEMETAR")).Date)
        ' A machine without a code is skipped.
        Assert.Equal({"1 M1 U1 9,2 8,9 950 1 n", "1 M2 U2 9,2 8,9 950 1 n"}, Makineler())
        ' Each save records a completed visit activity on the customer, with the user as the related person.
        Dim Aktiviteler = Function() db.Oku("SELECT * FROM TEKAKT ORDER BY TEKAKTSIRANO").AsEnumerable().Select(Function(r) $"{r("TEKAKTREFNO")} {r("TEKAKTKOD")} {r("TEKAKTSIRANO")} {r("TEKAKTMODUL")} {r("TEKAKTTAMAM")} {r("TEKAKTDURUMU")} {r("TEKAKTNOT")} {r("TEKAKTEKLEYEN")} {r("TEKAKTENLEM")}").ToArray()
        ' The activity is linked to voucher 1 and customer C1, with module 2 and the completed
        ' flag set.
        Assert.Equal({"1 C1 1 2 True Teknik Servis Teknik Servis İçin Ziyaret Edildi AYSE 38.42"}, Aktiviteler())
        ' The related-person row ties user AYSE to the same customer, reference number, line
        ' number and module as the activity.
        Assert.Equal("AYSE C1 1 1 2", String.Join(" ", db.Oku("SELECT TEKAKTILGSATKOD, TEKAKTILGKOD, TEKAKTILGREFNO, TEKAKTILGSIRANO, TEKAKTILGMODUL FROM TEKAKTILG").Rows(0).ItemArray))

        ' An update changes only the notes and updater, rebuilds the machines and adds nothing to the result.
        Dim m2 As New ManageMagTeknikServis(db.Command, db.Master, "MEHMET", "Mehmet", db.Sirket)
        ' The title and date are changed too, to show that an update ignores them.
        f.ACIKLAMA1 = "yeni" : f.CARIUNVAN = "Değişmez" : f.TARIH = #4/1/2024#
        f.TEKNIKSERVISHAREKET = New List(Of TMAGTEKSERHAR) From {Makine("M3")}
        ' The result is empty because f already carries ID 1, so this save updates rather than
        ' inserts.
        Assert.Empty(m2.InsertMAGTeknikServisFis(New List(Of TMAGTEKSERFIS) From {f}))
        h = db.Oku("SELECT * FROM TMAGTEKSERFIS").Rows(0)
        ' The day is still 15 and the inserter is still AYSE, so only the notes and the updater
        ' changed.
        Assert.Equal({"yeni", "Bir", "AYSE", "MEHMET", "15"}, {CStr(h("ACIKLAMA1")), CStr(h("CARIUNVAN")), CStr(h("EKLEYEN")), CStr(h("GUNCELLEYEN")), CStr(CDate(h("TARIH")).Day)})
        Assert.Equal({"1 M3 U1 9,2 8,9 950 1 n"}, Makineler())
        ' An update still appends one activity, now stamped with the second user.
        Assert.Equal(2, Aktiviteler().Length)
        Assert.EndsWith("MEHMET 38.42", Aktiviteler()(1))
    End Sub

    <Fact>
    Public Sub Listeler_SablonVeSilme()
        Dim m As New ManageMagTeknikServis(db.Command, db.Master, "AYSE", "Ayşe", db.Sirket)
        ' Two vouchers saved in one call take IDs 1 and 2, so the next save takes 3.
        m.InsertMAGTeknikServisFis(New List(Of TMAGTEKSERFIS) From {Fis(Makine("M1")), Fis(Makine("M2", "U2"), Makine("M3"))})
        Dim ikinci = Fis(Makine("M9"))
        ikinci.CARIKODU = "C2"
        m.InsertMAGTeknikServisFis(New List(Of TMAGTEKSERFIS) From {ikinci})
        Assert.Equal({"1 C1", "2 C1", "3 C2"}, m.GetMAGTeknikServisFisList().Select(Function(x) $"{x.ID} {x.CARIKODU}"))
        Assert.Equal({"2 M2 U2 8,5 9,2", "2 M3 U1 8,5 9,2"}, m.GetMAGTeknikServisHarList(2).Select(Function(x) $"{x.FISID} {x.MAKINEKODU} {x.KULLANILANURUN} {x.IDEALPHBAS:0.##} {x.IDEALPHBIT:0.##}"))
        ' Usable products are the stock cards marked '1' in STKACIK5.
        db.Yaz("INSERT INTO STKKART(STKKOD, STKCINSI, STKACIK5) VALUES (@0, @1, @2), (@3, @4, @5)", "U1", "Yağ", "1", "U9", "Vida", "0")
        Assert.Equal({"U1 Yağ"}, m.GetMAGTeknikServisKullanilanUrunList().Select(Function(x) $"{x.STKKOD} {x.STKCINSI}"))
        ' The template comes from the customer's latest visit: title, contact, machines and ranges, no readings.
        Dim s = m.GetMAGTeknikServisCariMakineGetir("C1")
        ' The template is built from voucher 2, the latest for C1, with ID 0, an empty customer
        ' code and every reading zero.
        Assert.Equal({"0 Bir Ali  0"}, {$"{s.ID} {s.CARIUNVAN} {s.YETKILI} {s.CARIKODU} {s.TEKNIKSERVISHAREKET.Sum(Function(x) x.PHDEGERI)}"})
        Assert.Equal({"0 M2 U2 1,5 2,5 5 8 8,5 9,2 1200", "0 M3 U1 1,5 2,5 5 8 8,5 9,2 1200"}, s.TEKNIKSERVISHAREKET.Select(Function(x) $"{x.FISID} {x.MAKINEKODU} {x.KULLANILANURUN} {x.REFRAKTOMETREDEGERBAS:0.##} {x.REFRAKTOMETREDEGERBIT:0.##} {x.IDEALKONSANTRASYONBAS:0.##} {x.IDEALKONSANTRASYONBIT:0.##} {x.IDEALPHBAS:0.##} {x.IDEALPHBIT:0.##} {x.ILETKENLIKDEGERIMAX:0.##}"))
        ' An unknown customer gives an empty template, not Nothing.
        Dim yok = m.GetMAGTeknikServisCariMakineGetir("C7")
        Assert.Equal("", yok.CARIUNVAN)
        Assert.Empty(yok.TEKNIKSERVISHAREKET)

        ' Only the lines of voucher 2 are deleted; its header stays, so three vouchers remain.
        m.DeleteTeknikServisHar(2)
        Assert.Empty(m.GetMAGTeknikServisHarList(2))
        Assert.Equal(3, m.GetMAGTeknikServisFisList().Count)
        ' Deleting voucher 1 also removes its lines, while voucher 3 keeps its single line.
        m.DeleteMAGTeknikServisFis(1)
        Assert.Equal({2, 3}, m.GetMAGTeknikServisFisList().Select(Function(x) x.ID))
        Assert.Empty(m.GetMAGTeknikServisHarList(1))
        Assert.Single(m.GetMAGTeknikServisHarList(3))
    End Sub

End Class
