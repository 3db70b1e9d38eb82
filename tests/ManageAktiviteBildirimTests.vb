Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.MdlAktivite
Imports ElleVel.Obredex.Enums

Public Class ManageAktiviteBildirimTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani
    Private ReadOnly akt As New ManageAktivite(db.Command, db.Sirket)
    ''' <summary>
    ''' The global notification path is saved here so Dispose can put it back after the notification
    ''' tests change it.
    ''' </summary>
    Private ReadOnly eskiBildirimPath As String = Islemler.Path.BildirimPath

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are closed and the path is restored before the database is disposed.
        AcikFormlariKapat()
        Islemler.Path.BildirimPath = eskiBildirimPath
        db.Dispose()
    End Sub

    Private Function Satirlar(sql As String, ParamArray degerler As Object()) As String()
        ' Each row becomes its values joined by "|", and the values bind to @0, @1, ... in order.
        Return db.Oku(sql, degerler).AsEnumerable().Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    <Fact>
    Public Sub InsertAktivite_SiraNoVerirIlgilileriYazarSelectOkur()
        Dim a As New Aktivite With {.TEKAKTREFNO = 5, .TEKAKTKOD = "C1", .TEKAKTMODUL = Moduller.Cari, .TEKAKTTAR = #2024-03-04 10:30#,
            .TEKAKTNOT = "Arandı", .TEKAKTHATIRLAT = True, .TEKAKTHATTAR = #2024-03-08#, .TEKAKTEKLEYEN = "K1", .TEKAKTDURUMU = "Açık", .TEKAKTNEDEN = 3, .TEKAKTENLEM = "38.4"}
        ' An activity with no related list still gets one related row for its adder K1, marked
        ' done, under its own sequence number. Cari is stored as module 2.
        akt.InsertAktivite(a)
        Assert.Equal(1, a.TEKAKTSIRANO)
        Dim b As New Aktivite With {.TEKAKTREFNO = 5, .TEKAKTKOD = "C1", .TEKAKTMODUL = Moduller.Cari, .LISTILGILI = New List(Of Ilgili) From {
            New Ilgili With {.TEKAKTILGSATKOD = "K2", .TEKAKTILGREFNO = 5, .TEKAKTILGSIRANO = 2, .TEKAKTILGKOD = "C1", .TEKAKTILGMODUL = Moduller.Cari},
            New Ilgili With {.TEKAKTILGSATKOD = "K3", .TEKAKTILGREFNO = 5, .TEKAKTILGSIRANO = 2, .TEKAKTILGKOD = "C1", .TEKAKTILGMODUL = Moduller.Cari, .TEKAKTILGTAMAM = True}}}
        ' Both related rows carry sequence 2 as given, and only K3's is marked done.
        akt.InsertAktivite(b)
        ' The next number counts within REFNO, KOD and MODUL; an empty list writes no related row.
        Dim c As New Aktivite With {.TEKAKTREFNO = 5, .TEKAKTKOD = "C1", .TEKAKTMODUL = Moduller.Crm, .LISTILGILI = New List(Of Ilgili)}
        akt.InsertAktivite(c)
        Assert.Equal({2, 1}, {b.TEKAKTSIRANO, c.TEKAKTSIRANO})
        Assert.Equal({"K1|5|1|True|C1|2", "K2|5|2|False|C1|2", "K3|5|2|True|C1|2"}, Satirlar("SELECT * FROM TEKAKTILG ORDER BY TEKAKTILGSATKOD"))

        Dim s = akt.SelectAktivite("C1", 1, 5, Moduller.Cari)
        ' TEKAKTTAMAM was never set, so it reads back False.
        Assert.Equal((5, "C1", 1, Moduller.Cari, False, #2024-03-04 10:30#, "Arandı", True, #2024-03-08#, "K1", "Açık", 3),
                     (s.TEKAKTREFNO, s.TEKAKTKOD, s.TEKAKTSIRANO, s.TEKAKTMODUL, s.TEKAKTTAMAM, s.TEKAKTTAR, s.TEKAKTNOT, s.TEKAKTHATIRLAT, s.TEKAKTHATTAR, s.TEKAKTEKLEYEN, s.TEKAKTDURUMU, s.TEKAKTNEDEN))
        Assert.Equal("K1", s.LISTILGILI.Single().TEKAKTILGSATKOD)
        Assert.True(s.LISTILGILI.Single().TEKAKTILGTAMAM)
        ' TEKAKTENLEM is checked straight from the table, using module 2 for Cari.
        Assert.Equal("38.4", db.Deger("SELECT TEKAKTENLEM FROM TEKAKT WHERE TEKAKTSIRANO=@0 AND TEKAKTMODUL=@1", 1, 2))
        ' Sequence 2 returns the related rows written with b, K2 and then K3.
        Assert.Equal({"K2", "K3"}, akt.SelectAktivite("C1", 2, 5, Moduller.Cari).LISTILGILI.Select(Function(i) i.TEKAKTILGSATKOD).ToArray())
        ' No activity row: an empty activity without related rows.
        Dim yok = akt.SelectAktivite("C1", 9, 5, Moduller.Cari)
        Assert.Equal(("", 0), (yok.TEKAKTKOD, yok.TEKAKTSIRANO))
        Assert.Null(yok.LISTILGILI)
    End Sub

    <Fact>
    Public Sub DeleteAktivite_SiraNoSifirTumSiralariSiler()
        For Each a In {(5, "C1", Moduller.Cari), (5, "C1", Moduller.Cari), (5, "C1", Moduller.Crm), (5, "C2", Moduller.Cari)}
            ' The inserts get these sequence numbers: C1 Cari 1 and 2, C1 Crm 1, and C2 Cari 1.
            ' Each insert also writes its adder's related row.
            akt.InsertAktivite(New Aktivite With {.TEKAKTREFNO = a.Item1, .TEKAKTKOD = a.Item2, .TEKAKTMODUL = a.Item3, .TEKAKTEKLEYEN = "K1"})
        Next
        ' A nonzero sequence number removes just that activity and its related row. Crm is stored
        ' as module 103.
        akt.DeleteAktivite(Moduller.Cari, "C1", 5, 2)
        Assert.Equal({"C1|1|2", "C1|1|103", "C2|1|2"}, Satirlar("SELECT TEKAKTKOD, TEKAKTSIRANO, TEKAKTMODUL FROM TEKAKT ORDER BY TEKAKTKOD, TEKAKTMODUL"))
        Assert.Equal({"C1|1", "C1|1", "C2|1"}, Satirlar("SELECT TEKAKTILGKOD, TEKAKTILGSIRANO FROM TEKAKTILG ORDER BY TEKAKTILGKOD"))
        ' Deleting the related rows leaves the activity in place.
        akt.DeleteAktiviteIlgili(Moduller.Cari, "C2", 5, 0)
        Assert.Equal(1, db.Deger("SELECT COUNT(*) FROM TEKAKT WHERE TEKAKTKOD=@0", "C2"))
        Assert.Equal(0, db.Deger("SELECT COUNT(*) FROM TEKAKTILG WHERE TEKAKTILGKOD=@0", "C2"))
        ' Zero takes every sequence number of RefNo and Kod in the module; another module's stay.
        akt.DeleteAktivite(Moduller.Cari, "C1", 5, 0)
        Assert.Equal({"C1|103", "C2|2"}, Satirlar("SELECT TEKAKTKOD, TEKAKTMODUL FROM TEKAKT ORDER BY TEKAKTKOD"))
        ' C2 had no related rows left, so only the Crm one remains in TEKAKTILG.
        Assert.Equal({"C1|103"}, Satirlar("SELECT TEKAKTILGKOD, TEKAKTILGMODUL FROM TEKAKTILG"))
    End Sub

    <Fact>
    Public Sub InsertAktiviteAciklama_EklerGunceller()
        Dim komut As New SqlCommand With {.Connection = New SqlConnection(Veritabani.Sunucu & ";Initial Catalog=" & db.Sirket)}
        komut.Connection.Open()
        ' Id 0 inserts a row: the text is trimmed, the codes are passed as text, and the
        ' first-entry date is set to now.
        akt.InsertAktiviteAciklama(komut, 0, "  İlk not ", "C1", "5", "1", 2, db.Sirket, "K1")
        ' The command's connection is closed after the call, although it was opened before it.
        Assert.Equal(ConnectionState.Closed, komut.Connection.State)
        Dim ilk = db.Oku("SELECT * FROM TEKAKTACIK").Rows(0)
        Assert.Equal({"1", "K1", "İlk not", "C1", "5", "1", "2"}, {"TEKACIKID", "TEKACIKKULKOD", "TEKACIKACIKLAMA", "TEKACIKKOD", "TEKACIKREFNO", "TEKACIKSIRANO", "TEKACIKMODUL"}.Select(Function(k) ilk(k).ToString()).ToArray())
        Assert.True(Math.Abs((CDate(ilk("TEKACIKILKTAR")) - Now).TotalMinutes) < 1)
        ' Both dates are set back so the update can be told apart from the insert.
        db.Yaz("UPDATE TEKAKTACIK SET TEKACIKILKTAR=@0, TEKACIKSONTAR=@0", #2020-01-01#)
        ' Id 1 updates that row: the user and text change, the first date stays, and the last date
        ' is set to now.
        akt.InsertAktiviteAciklama(komut, 1, "Düzeltildi", "C1", "5", "1", 2, db.Sirket, "K2")
        Dim son = db.Oku("SELECT * FROM TEKAKTACIK").Rows(0)
        Assert.Equal(("K2", "Düzeltildi", #2020-01-01#), (son("TEKACIKKULKOD").ToString(), son("TEKACIKACIKLAMA").ToString(), CDate(son("TEKACIKILKTAR"))))
        Assert.Equal(Now.Year, CDate(son("TEKACIKSONTAR")).Year)
    End Sub

    <Fact>
    Public Sub AktiviteTip_AktiflerVeResimHucreyeCizilir()
        Dim kirmizi = RepositoryTests.Resim(Color.Red)
        ' There are three types: "Toplantı " with a trailing space, a picture and active; "Eski"
        ' with a picture but inactive; and "Not", active with no picture (@4 is 1, @5 is 0).
        db.Yaz("INSERT INTO TTANAKTTIP(ACIKLAMA, RESIM, AKTIF) VALUES (@0, @1, @4), (@2, @1, @5), (@3, NULL, @4)", "Toplantı ", kirmizi, "Eski", "Not", 1, 0)
        Dim tipler = akt.GetAktiviteTip()
        ' Only active types come back, IDs 1 and 3, with the description trimmed.
        Assert.Equal({"1|Toplantı|True", "3|Not|False"}, tipler.Select(Function(t) t.ID & "|" & t.ACIKLAMA & "|" & (t.RESIM IsNot Nothing)).ToArray())
        Assert.Equal(kirmizi, tipler(0).RESIM)
        Assert.Equal(kirmizi, akt.GetAktiviteTipResim("Toplantı"))
        ' Looking up a picture by name gives Nothing both for an inactive type and for one without
        ' a picture.
        Assert.Null(akt.GetAktiviteTipResim("Eski"))
        Assert.Null(akt.GetAktiviteTipResim("Not"))

        Dim veri As New DataTable
        veri.Columns.Add("AKTTIP", GetType(String))
        veri.Rows.Add("Toplantı")
        veri.Rows.Add("Eski")
        Dim view As New DevExpress.XtraGrid.Views.Grid.GridView
        Dim grid = Izgara(view, veri)
        Dim hucreler As New List(Of Rectangle)
        ' The handler draws through DrawAktiviteTipImage, suppresses default drawing and records
        ' each cell's bounds.
        AddHandler view.CustomDrawCell, Sub(s, e)
                                            akt.DrawAktiviteTipImage(e)
                                            e.Handled = True
                                            hucreler.Add(e.Bounds)
                                        End Sub
        grid.Refresh()
        ' One cell is drawn per row.
        Assert.Equal(2, hucreler.Count)
        Using b As New Bitmap(grid.Width, grid.Height)
            grid.DrawToBitmap(b, New Rectangle(0, 0, b.Width, b.Height))
            ' h1 is the active type's cell and h2 is the inactive type's cell.
            Dim h1 = hucreler(hucreler.Count - 2).Location, h2 = hucreler.Last().Location
            ' The picture, scaled to 16x16, sits at the cell's top-left; the inactive type's cell stays blank.
            Assert.Equal(Color.Red.ToArgb(), b.GetPixel(h1.X + 8, h1.Y + 8).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), b.GetPixel(h1.X + 15, h1.Y + 15).ToArgb())
            Assert.NotEqual(Color.Red.ToArgb(), b.GetPixel(h1.X + 17, h1.Y + 8).ToArgb())
            Assert.NotEqual(Color.Red.ToArgb(), b.GetPixel(h2.X + 8, h2.Y + 8).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub BildirimYaz_AliciBasinaKayitVeDosya()
        ' Notification files go to a fresh temporary folder.
        Islemler.Path.BildirimPath = System.IO.Path.Combine(GeciciKlasor(), "Bildirim")
        ' The subscriptions are K1 to K3 for module 1 topic 1 in this company, K4 for topic 2, and
        ' K5 in another company.
        For Each t In {("K1", db.Sirket, 1, 1), ("K2", db.Sirket, 1, 1), ("K3", db.Sirket, 1, 1), ("K4", db.Sirket, 1, 2), ("K5", "BASKA", 1, 1)}
            db.Yaz("INSERT INTO " & db.Master & "..TTANBILDIRIM(KULKOD, SIRKETNAME, MODUL, KONU) VALUES (@0, @1, @2, @3)", t.Item1, t.Item2, t.Item3, t.Item4)
        Next
        Dim m As New ManageBildirim(db.Command, db.Master, "K1", "Zehra", db.Sirket)
        ' Stok is module 1 here, and the sender K1 is named Zehra in the text.
        m.BildirimYaz(Moduller.Stok, StokLogKonu.StokKartiOlusturuldu, 1, "STK01", 7)
        ' The row's OLUSTURAN is TEST while the file names K1, so the two take the creator from
        ' different places.
        Assert.Equal({"1|1|1|Zehra Tarafından Stok Kartı Oluşturuldu|STK01|7|TEST|Ürün|Stok Kartı Oluşturuldu"},
                     Satirlar("SELECT MODUL, KONU, TIPI, ACIKLAMA, KYTKOD, KYTREFNO, OLUSTURAN, MODULACIKLAMA, KONUACIKLAMA FROM TBILDIRIM"))
        ' Only K2 and K3 get rows: K1 is the sender, K4 is subscribed to another topic, and K5
        ' belongs to another company.
        Assert.Equal({"1|1|K2|0", "2|1|K3|0"}, Satirlar("SELECT ID, BILDIRIMID, KULKOD, OKUNDU FROM TBILDIRIMAKT ORDER BY ID"))
        Dim dosyalar = Function() System.IO.Directory.GetFiles(Islemler.Path.BildirimPath).Select(Function(f) System.IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
        ' File names join the user, module, topic, type, record code and the recipient row's id,
        ' and that id also appears inside as BİLDİRİM ID.
        Assert.Equal({"K2_1_1_1_STK01_1.obredex", "K3_1_1_1_STK01_2.obredex"}, dosyalar())
        Dim satir = System.IO.File.ReadAllText(System.IO.Path.Combine(Islemler.Path.BildirimPath, "K3_1_1_1_STK01_2.obredex")).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal({"BAŞLIK: Stok Kartı Oluşturuldu", "KOD: STK01", "BİLDİRİM ID: 2", "REFNO: 7", "AÇIKLAMA: Zehra Tarafından Stok Kartı Oluşturuldu", "OLUŞTURAN: K1"}, satir.Take(6))
        ' The seventh line starts with today's date in short form.
        Assert.StartsWith("TARİH: " & Today.ToShortDateString(), satir(6))

        ' A message replaces the text, type 2 names the file by RefNo, and a blank caller code is written as TFONTECH.
        Islemler.KulKod = " "
        ' No one subscribes to Uretim yet, so this writes the row but no file. The subscription
        ' for module 7 topic 3 is added afterwards.
        m.BildirimYaz(Moduller.Uretim, UrtLogKonu.UretimEmriSilindi, 2, "URT", 9, "Elle yazıldı")
        db.Yaz("INSERT INTO " & db.Master & "..TTANBILDIRIM(KULKOD, SIRKETNAME, MODUL, KONU) VALUES (@0, @1, @2, @3)", "K9", db.Sirket, 7, 3)
        Assert.Equal({"Elle yazıldı|TFONTECH|Üretim Emri Silindi"}, Satirlar("SELECT ACIKLAMA, OLUSTURAN, KONUACIKLAMA FROM TBILDIRIM WHERE ID=@0", 2))
        Assert.Equal(2, dosyalar().Length)
        m.BildirimYaz(Moduller.Uretim, UrtLogKonu.UretimEmriSilindi, 2, "URT", 9)
        ' With K9 subscribed, type 2 puts RefNo 9 where the code would go, and 3 is K9's recipient
        ' row id.
        Assert.Contains("K9_7_3_2_9_3.obredex", dosyalar())

        ' To a list of users: every one gets a row and a file, the sender included.
        m.BildirimYaz("Toplantı", "Saat 10'da", New List(Of String) From {"K1", "K7"})
        ' Ids 1 to 3 went to the earlier notifications. The list form writes module, topic and
        ' type as zero, and K1 as creator even though Islemler.KulKod is blank.
        Assert.Equal({"0|0|0|Saat 10'da||0|K1"}, Satirlar("SELECT MODUL, KONU, TIPI, ACIKLAMA, KYTKOD, KYTREFNO, OLUSTURAN FROM TBILDIRIM WHERE ID=@0", 4))
        ' Recipient row ids 4 and 5 continue after those of K2, K3 and K9.
        Assert.Equal({"K1_0_0_0_0_4.obredex", "K7_0_0_0_0_5.obredex"}, dosyalar().Where(Function(f) f.Contains("_0_0_0_0_")).ToArray())
        Assert.Equal({"BAŞLIK: Toplantı", "KOD: ", "BİLDİRİM ID: 5", "REFNO: 0", "AÇIKLAMA: Saat 10'da", "OLUŞTURAN: K1"},
                     System.IO.File.ReadAllLines(System.IO.Path.Combine(Islemler.Path.BildirimPath, "K7_0_0_0_0_5.obredex")).Take(6))

        ' A module without its own topics is written with an empty topic text.
        m.BildirimYaz(Moduller.Cari, 1, 1, "C1", 3)
        ' Cari is module 2, and the description stops after the sender's name.
        Assert.Equal({"2|1||Zehra Tarafından "}, Satirlar("SELECT MODUL, KONU, KONUACIKLAMA, ACIKLAMA FROM TBILDIRIM WHERE MODUL=@0", 2))
    End Sub

    <Fact>
    Public Sub BildirimYazAkt_CariVePotansiyelHatirlatma()
        Islemler.Path.BildirimPath = GeciciKlasor()
        db.Yaz("INSERT INTO CARKART(CARKOD, CARUNVAN) VALUES (@0, @1)", "C1", "Ege Ltd")
        db.Yaz("INSERT INTO SATKART(SATKOD, SATUNVAN) VALUES (@0, @1)", "P1", "Aday AŞ")
        For Each t In {("K1", 2), ("K2", 2), ("K3", 2), ("K4", 3)}
            ' The subscriptions are for module 103: K1 to K3 with topic 2, and K4 with topic 3.
            db.Yaz("INSERT INTO " & db.Master & "..TTANBILDIRIM(KULKOD, SIRKETNAME, MODUL, KONU) VALUES (@0, @1, @2, @3)", t.Item1, db.Sirket, 103, t.Item2)
        Next
        Dim m As New ManageBildirim(db.Command, db.Master, "K1", "Zehra", db.Sirket)
        ' The arguments map to topic 1, type 2, code C1, RefNo 5, sequence 3 and activity module
        ' 2, and the recipients come as a quoted SQL list.
        m.BildirimYazAkt(1, 2, "C1", 5, 3, 2, #2024-03-04 10:30#, "'K1','K2','K4'", False, "Ara")
        Assert.Equal({"103|1|2|Zehra Tarafından Ege Ltd Adlı Cari İçin Aktivite Oluşturuldu.|Ara|C1|5|3|K1"},
                     Satirlar("SELECT MODUL, KONU, TIPI, ACIKLAMA, ICERIK, KYTKOD, KYTREFNO, KYTSIRANO, OLUSTURAN FROM TBILDIRIM"))
        Dim dosya = Function(ad As String) System.IO.File.ReadAllLines(System.IO.Path.Combine(Islemler.Path.BildirimPath, ad))
        ' Only K2 gets a file: K1 is the sender, K3 is not listed, and K4's subscription row has
        ' topic 3.
        Assert.Equal({"K2_103_1_2_C1_1.obredex"}, System.IO.Directory.GetFiles(Islemler.Path.BildirimPath).Select(Function(f) System.IO.Path.GetFileName(f)))
        ' The date line carries the activity's date, not today's.
        Assert.Equal({"BAŞLIK: Zehra Tarafından Aktivite Oluşturuldu.", "KOD: C1", "BİLDİRİM ID: 1", "AÇIKLAMA: Zehra Tarafından Ege Ltd Adlı Cari İçin Aktivite Oluşturuldu.",
                      "OLUŞTURAN: K1", "AKTİVİTE MODUL: 2", "AKTİVİTE SIRA NO: 3", "AKTİVİTE REF NO: 5", "TARİH: " & #2024-03-04 10:30#}, dosya("K2_103_1_2_C1_1.obredex"))
        ' A reminder reaches the sender too; a code missing from CARKART is named from SATKART.
        m.BildirimYazAkt(2, 2, "P1", 6, 1, 43, #2024-03-05#, "'K1','K2'", True, "Yarın ara")
        ' P1 is not in CARKART, so its name comes from SATKART and the text says Potansiyel Cari.
        Assert.Equal("Zehra Tarafından Aday AŞ Adlı Potansiyel Cari İçin Aktivite Oluşturuldu.", db.Deger("SELECT ACIKLAMA FROM TBILDIRIM WHERE ID=@0", 2))
        Assert.Equal({"BAŞLIK: Zehra Tarafından Aday AŞ Adlı Cari İçin Oluşturulan Hatırlatma !", "AÇIKLAMA: Yarın ara", "AKTİVİTE MODUL: 43"},
                     dosya("K1_103_2_2_6_2.obredex").Where(Function(s) s.StartsWith("BAŞLIK") OrElse s.StartsWith("AÇIKLAMA") OrElse s.StartsWith("AKTİVİTE MODUL")))
        ' K2 still gets its file, with the next recipient row id, 3.
        Assert.True(System.IO.File.Exists(System.IO.Path.Combine(Islemler.Path.BildirimPath, "K2_103_2_2_6_3.obredex")))

        Dim g = m.BildirimAciklamaGetir(Moduller.Kalite, KaliteLogKonu.KaliteKontrolKabul, "Ali")
        ' BildirimAciklamaGetir returns the topic's title, and a description made of that title
        ' prefixed by the user's name and Tarafından.
        Assert.Equal(("Kalite Kontrol Kabul Yapıldı", "Ali Tarafından Kalite Kontrol Kabul Yapıldı"), (g.mesajBaslik, g.Aciklama))
        Assert.Equal("Talep Oluşturuldu", m.BildirimAciklamaGetir(Moduller.SatinAlma, SatinalmaLogKonu.TalepOlusturuldu, "Ali").mesajBaslik)
        g = m.BildirimAciklamaGetir(Moduller.Cari, 1, "Ali")
        ' Cari has no topic titles, so the title is Nothing and the description ends after
        ' Tarafından.
        Assert.Null(g.mesajBaslik)
        Assert.Equal("Ali Tarafından ", g.Aciklama)
    End Sub

End Class
