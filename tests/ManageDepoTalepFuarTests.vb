Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Params

Public Class ManageDepoTalepFuarTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
        ' The first test sets this shared setting from Takip; putting it back to 0 stops a later
        ' test from starting with the value 3.
        ParamList.Depo.GDepoTalepTakipNo = 0
        db.Dispose()
    End Sub

    ''' <summary>
    ''' The line's own date (2020-01-01) and source (Stok) are overwritten on save: the stored rows
    ''' show 20240315 and 17, which come from the slip. Reference 9 and depots D2/D1 are stored as
    ''' given.
    ''' </summary>
    Private Shared Function Satir(kod As String, miktar As Decimal, Optional takip As String = "") As ModelDepoTalep.TDEPTALHAR
        Return New ModelDepoTalep.TDEPTALHAR With {.TALHARSTKKOD = kod, .TALHARSTKCINS = kod & " cins", .TALHARSTKBRM = "AD", .TALHARSTKMIKTAR = miktar,
            .TALHARTAKIPNO = takip, .TALHARTALTAR = #1/1/2020#, .TALHARKAYNAK = Moduller.Stok, .TALHARKAYNAKREF = 9, .TALHARDEPO = "D2", .TALHARONDEPO = "D1"}
    End Function

    ''' <summary>
    ''' Each TDEPTALHAR row, in id order, becomes "slip tracking code quantity yyyyMMdd source ref
    ''' depot fromdepot". The quantity passes through CDbl, so the expected "2,5" assumes a comma
    ''' decimal separator.
    ''' </summary>
    Private Function Satirlar() As String()
        Return db.Oku("SELECT * FROM TDEPTALHAR ORDER BY TALHARID").AsEnumerable().Select(Function(r) $"{r("TALHARFISID")} {r("TALHARTAKIPNO")} {r("TALHARSTKKOD")} {CDbl(r("TALHARSTKMIKTAR"))} {CDate(r("TALHARTALTAR")):yyyyMMdd} {r("TALHARKAYNAK")} {r("TALHARKAYNAKREF")} {r("TALHARDEPO")} {r("TALHARONDEPO")}").ToArray()
    End Function

    <Fact>
    Public Sub DepoTalep_SatirlarTakipNoGuncelleSil()
        ' The tracking-number series is the setting Takip reads (module Depo, topic GDepoTalepTakipNo).
        db.Yaz("INSERT INTO TSABITLER(SABITMODUL, SABITKONU, SABITINT) VALUES (@0, @1, @2)", 15, 27, 3)
        ' This is series 3 of module 15, the same 3 that the setting above holds. It has prefix
        ' DT, next number 41 and width 5, so the first blank tracking number becomes "DT00041",
        ' then "DT00042".
        db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (@0, @1, @2, @3, @4)", 15, 3, "DT", 41, 5)
        Dim m As New ManageDepoTalep(db.Command, "AYSE", 7)
        ' Takip returns the SABITINT 3 inserted above. It is stored in the shared setting before
        ' CreateDepoTalep runs.
        ParamList.Depo.GDepoTalepTakipNo = m.Takip(db.Command)
        Assert.Equal(3, ParamList.Depo.GDepoTalepTakipNo)
        ' The source is Siparis, which is stored as 17 on the slip and on every line. The second
        ' line's own tracking number "OZEL" is kept, not replaced from the series.
        Dim f As New ModelDepoTalep.TDEPTALFIS With {.TALFISTAR = #3/15/2024#, .TALFISEVRNO = "E1", .TALFISCARKOD = "C1", .TALFISCARUNVAN = "Bir",
            .TALFISKAYNAK = Moduller.Siparis, .TALFISSEVNO = "7", .TALFISDEPO = "D1",
            .HAREKET = New List(Of ModelDepoTalep.TDEPTALHAR) From {Satir("S1", 2.5D), Satir("S2", 1, "OZEL"), Satir("S3", 4)}}
        ' The ids come back as a list and are also written into f.TALFISID. The update below
        ' relies on that.
        Assert.Equal({1}, m.CreateDepoTalep(New List(Of ModelDepoTalep.TDEPTALFIS) From {f}))
        Assert.Equal(1, f.TALFISID)
        Dim h = db.Oku("SELECT * FROM TDEPTALFIS").Rows(0)
        ' On a first save, both the first-user and last-user columns take the manager's user,
        ' "AYSE".
        Assert.Equal({"E1", "C1", "Bir", "17", "7", "D1", "AYSE", "AYSE"}, {"TALFISEVRNO", "TALFISCARKOD", "TALFISCARUNVAN", "TALFISKAYNAK", "TALFISSEVNO", "TALFISDEPO", "TALFISILKKULKOD", "TALFISSONKULKOD"}.Select(Function(c) CStr(h(c))))
        Assert.Equal(#3/15/2024#, CDate(h("TALFISTAR")))
        ' On a first save, the creation and last-change timestamps are equal.
        Assert.Equal(CDate(h("TALFISILKTAR")), CDate(h("TALFISSONTAR")))
        ' Blank tracking numbers take the next numbers of the series; date and source come from the slip.
        Assert.Equal({"1 DT00041 S1 2,5 20240315 17 9 D2 D1", "1 OZEL S2 1 20240315 17 9 D2 D1", "1 DT00042 S3 4 20240315 17 9 D2 D1"}, Satirlar())
        ' The two blank lines used 41 and 42, so the series counter now stands at 43.
        Assert.Equal(43, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))

        ' A stored id updates the slip (first user kept) and replaces its lines; a new slip in the same list is added.
        Dim m2 As New ManageDepoTalep(db.Command, "MEHMET", 7)
        ' f still has TALFISID 1, so this save updates row 1. AYSE stays as first user, MEHMET
        ' becomes last user, and the three old lines are replaced by the single S9 line.
        f.TALFISEVRNO = "E2"
        f.HAREKET = New List(Of ModelDepoTalep.TDEPTALHAR) From {Satir("S9", 3, "X1")}
        ' g has no id, so it is inserted as slip 2. Its blank line takes DT00043. It has no source
        ' set, so its line is stored with source 0.
        Dim g As New ModelDepoTalep.TDEPTALFIS With {.TALFISTAR = #3/16/2024#, .HAREKET = New List(Of ModelDepoTalep.TDEPTALHAR) From {Satir("S5", 1)}}
        Assert.Equal({1, 2}, m2.CreateDepoTalep(New List(Of ModelDepoTalep.TDEPTALFIS) From {f, g}))
        ' The double space in "2  MEHMET" is g's empty document number.
        Assert.Equal({"1 E2 AYSE MEHMET", "2  MEHMET MEHMET"}, db.Oku("SELECT * FROM TDEPTALFIS ORDER BY TALFISID").AsEnumerable().Select(Function(r) $"{r("TALFISID")} {r("TALFISEVRNO")} {r("TALFISILKKULKOD")} {r("TALFISSONKULKOD")}"))
        Assert.Equal({"1 X1 S9 3 20240315 17 9 D2 D1", "2 DT00043 S5 1 20240316 0 9 D2 D1"}, Satirlar())

        ' Only the lines of slip 2 go; its header row stays, which is why two slips remain.
        m2.DeleteDepoTalepHareket(2)
        Assert.Equal({"1 X1 S9 3 20240315 17 9 D2 D1"}, Satirlar())
        Assert.Equal(2, db.Oku("SELECT * FROM TDEPTALFIS").Rows.Count)
        ' Deleting slip 1 also removes its remaining X1 line, so no lines are left and only slip 2
        ' stays.
        m2.DeleteDepoTalep(1)
        Assert.Empty(Satirlar())
        Assert.Equal(2, CInt(db.Deger("SELECT TALFISID FROM TDEPTALFIS")))
    End Sub

    <Fact>
    Public Sub DepoTalep_TakipAyariSiraylaOkunurSatirHatasiGosterilir()
        ' Takip opens a closed connection; 0 with no setting, TSABITLER when SABITLER has none, SABITLER first.
        Dim k As New SqlCommand With {.Connection = New SqlConnection(Veritabani.Sunucu & ";Initial Catalog=" & db.Sirket)}
        Dim m As New ManageDepoTalep(db.Command, "AYSE", 7)
        ' With neither settings table holding module 15, topic 27, the result is 0.
        Assert.Equal(0, m.Takip(k))
        db.Yaz("INSERT INTO TSABITLER(SABITMODUL, SABITKONU, SABITINT) VALUES (@0, @1, @2)", 15, 27, 4)
        ' The SABITLER row has topic 26, not 27, so it does not count and the TSABITLER value 4 is
        ' still returned.
        db.Yaz("INSERT INTO SABITLER(SABITMODUL, SABITKONU, SABITINT) VALUES (@0, @1, @2)", 15, 26, 8)
        Assert.Equal(4, m.Takip(k))
        ' Once SABITLER holds topic 27, its 6 is returned instead of TSABITLER's 4.
        db.Yaz("INSERT INTO SABITLER(SABITMODUL, SABITKONU, SABITINT) VALUES (@0, @1, @2)", 15, 27, 6)
        Assert.Equal(6, m.Takip(k))
        k.Connection.Close()

        ' A slip without a line list: the error is shown and no id is returned; the slip stays written.
        Dim metinler As New List(Of String)
        ' metinler collects the text of the message CreateDepoTalep shows, and the test answers
        ' that message with OK.
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        ' The new slip has HAREKET left as Nothing. The header is written before the lines fail,
        ' so one TDEPTALFIS row exists although Nothing is returned.
        Assert.Null(m.CreateDepoTalep(New List(Of ModelDepoTalep.TDEPTALFIS) From {New ModelDepoTalep.TDEPTALFIS}))
        Assert.StartsWith("Boş (null)", metinler.Single())
        Assert.Equal(1, db.Oku("SELECT * FROM TDEPTALFIS").Rows.Count)
    End Sub

    ''' <summary>
    ''' Encodes a blank bitmap of the given size as base64 PNG, the form the card fields take. The
    ''' sizes 3x2 and 4x1 tell front and back apart when the files are read back.
    ''' </summary>
    Private Shared Function Png(en As Integer, boy As Integer) As String
        Using b As New Bitmap(en, boy), s As New System.IO.MemoryStream
            b.Save(s, Imaging.ImageFormat.Png)
            Return System.Convert.ToBase64String(s.ToArray())
        End Using
    End Function

    <Fact>
    Public Sub Fuar_KayitSatirlarKartvizitGuncelleSil()
        Dim klasor = GeciciKlasor()
        ' The cards are written under this shared path, which points into the test's own folder;
        ' the folder is removed at the end.
        Islemler.Path.FuarDocumentPath = klasor & "\Fuar\"
        Dim m As New ManageFuar(db.Command, db.Sirket)
        Dim onYuz = Png(3, 2)
        ' The "/" in "Acme/Ltd" cannot appear in a file name, so the files use "Acme_Ltd".
        Dim f As New ModelFuar.TFUARFIS With {.FUARADI = "Fuar", .GORUSMEYAPAN = "AYSE", .TARIH = #3/15/2024 10:30:00 AM#, .FIRMAADI = "Acme/Ltd", .ULKE = "TR",
            .ADSOYAD = "Ali Can", .MAIL = "a@b.c", .ONERIKOD = "O1", .DIL = "EN", .ONCELIK = "Yüksek", .NOTLAR = "not", .WEB = "w",
            .KARTVIZITON = onYuz, .KARTVIZITARKA = Png(4, 1), .KARTVIZITPATH = Islemler.Path.FuarDocumentPath,
            .TFUARHAREKET = New List(Of ModelFuar.TFUARHAR) From {New ModelFuar.TFUARHAR With {.ANABASLIKID = 1, .ALTBASLIKID = 2, .DEGER = "Evet"},
                                                                New ModelFuar.TFUARHAR With {.ANABASLIKID = 1, .ALTBASLIKID = 3, .DEGER = "5"}}}
        Assert.Equal(1, m.FuarKayitOlustur(New List(Of ModelFuar.TFUARFIS) From {f}).Single().RefNo)
        Dim r = db.Oku("SELECT * FROM TFUARFIS").Rows(0)
        Assert.Equal({"Fuar", "AYSE", "Acme/Ltd", "TR", "Ali Can", "a@b.c", "O1", "EN", "Yüksek", "not", "w"}, {"FUARADI", "GORUSMEYAPAN", "FIRMAADI", "ULKE", "ADSOYAD", "MAIL", "ONERIKOD", "DIL", "ONCELIK", "NOTLAR", "WEB"}.Select(Function(c) CStr(r(c))))
        Assert.Equal(#3/15/2024 10:30:00 AM#, CDate(r("TARIH")))
        ' The lambda re-reads the answers on each call, so it reflects the later replacement and
        ' delete.
        Dim Cevaplar = Function() db.Oku("SELECT * FROM TFUARHAR ORDER BY ID").AsEnumerable().Select(Function(x) $"{x("FISID")} {x("ANABASLIKID")} {x("ALTBASLIKID")} {x("DEGER")}").ToArray()
        Assert.Equal({"1 1 2 Evet", "1 1 3 5"}, Cevaplar())
        ' The cards land as PNG files in <path>/<id>/, named after the firm with the characters a file name cannot hold replaced.
        Dim kart = System.IO.Path.Combine(klasor, "Fuar", "1")
        ' The names are sorted ordinally, so the assertion does not depend on the order GetFiles
        ' returns.
        Assert.Equal({"Acme_Ltd-1-arka.png", "Acme_Ltd-1-on.png"}, System.IO.Directory.GetFiles(kart).Select(Function(d) System.IO.Path.GetFileName(d)).OrderBy(Function(d) d, StringComparer.Ordinal))
        Using on1 = Image.FromFile(System.IO.Path.Combine(kart, "Acme_Ltd-1-on.png")), arka = Image.FromFile(System.IO.Path.Combine(kart, "Acme_Ltd-1-arka.png"))
            Assert.Equal({New Size(3, 2), New Size(4, 1)}, {on1.Size, arka.Size})
            Assert.Equal(Imaging.ImageFormat.Png.Guid, on1.RawFormat.Guid)
        End Using

        ' The id updates the record and replaces its answers; a card already on disk is kept, not overwritten.
        f.ID = 1 : f.ULKE = "DE" : f.KARTVIZITON = Png(5, 5) : f.KARTVIZITARKA = ""
        f.TFUARHAREKET = New List(Of ModelFuar.TFUARHAR) From {New ModelFuar.TFUARHAR With {.ANABASLIKID = 2, .ALTBASLIKID = 7, .DEGER = "Hayır"}}
        Assert.Equal(1, m.FuarKayitOlustur(New List(Of ModelFuar.TFUARFIS) From {f}).Single().RefNo)
        Assert.Equal("DE", db.Deger("SELECT ULKE FROM TFUARFIS"))
        Assert.Equal(1, db.Oku("SELECT * FROM TFUARFIS").Rows.Count)
        Assert.Equal({"1 2 7 Hayır"}, Cevaplar())
        ' The front file still holds the first 3x2 PNG bytes, not the 5x5 one.
        Assert.Equal(System.Convert.FromBase64String(onYuz), System.IO.File.ReadAllBytes(System.IO.Path.Combine(kart, "Acme_Ltd-1-on.png")))

        ' Removes record 1's answers only; the record itself stays until DeleteFuarFis.
        m.DeleteFuarHar(1)
        Assert.Empty(Cevaplar())
        Assert.Equal(1, db.Oku("SELECT * FROM TFUARFIS").Rows.Count)
        m.DeleteFuarFis(1)
        Assert.Equal(0, db.Oku("SELECT * FROM TFUARFIS").Rows.Count)
        System.IO.Directory.Delete(klasor, True)
    End Sub

End Class
