Imports ElleVel.Obredex.Enums

''' <summary>
''' Each test gets a fresh instance and so its own Veritabani; Dispose then resets the static state
''' the tests change, so the next test starts with no open forms and a non-admin user.
''' </summary>
Public Class YetkiKisitPathTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
        ' Yetki_VerilenReddedilenVeYonetici sets KULADMIN to 1. Left at 1, the permission checks
        ' in later tests would pass whatever rows they insert.
        Islemler.KulInfo.KULADMIN = 0
        db.Dispose()
    End Sub

    <Fact>
    Public Sub Yetki_VerilenReddedilenVeYonetici()
        ' The company code must equal YETBAGSIRKOD so that user group 5 binds to restriction group
        ' 50. That group grants module 17 topic 1 (value 1) and denies topic 3 (value 0).
        Islemler.SirketKodu = "01"
        Veritabani.Calistir(db.Master, "INSERT INTO TYETKIBAG(YETBAGRUPID, YETBAGKISIT, YETBAGSIRKOD) VALUES (5, 50, '01')")
        Veritabani.Calistir(db.Master, "INSERT INTO TYETKI(YETGRUPID, YETMODUL, YETKONU, YETDEGER) VALUES (50, 17, 1, 1)")
        Veritabani.Calistir(db.Master, "INSERT INTO TYETKI(YETGRUPID, YETMODUL, YETKONU, YETDEGER) VALUES (50, 17, 3, 0)")
        Dim y As New Yetki.Controls(5, db.Command, db.Master)
        Assert.True(y.Siparis(Yetki.Siparis.YeniSiparis, True))
        Dim metinler As New List(Of String)
        ' Arranges an OK reply for the box that the denied call raises. Its text is collected into
        ' metinler and compared below.
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        Assert.False(y.Siparis(Yetki.Siparis.SiparisSil, True))
        Assert.Equal({"Kullanıcı Yetki Hatası ..."}, metinler)
        ' A right with no row is denied too; with Mesaj False no box is shown.
        Assert.False(y.Stok(Yetki.Stok.StokYonetimi, False))
        ' As admin, both the explicitly denied right and the right with no row pass, so the admin
        ' flag overrides the rows.
        Islemler.KulInfo.KULADMIN = 1
        Assert.True(y.Siparis(Yetki.Siparis.SiparisSil, True))
        Assert.True(y.Stok(Yetki.Stok.StokYonetimi, False))
    End Sub

    <Fact>
    Public Sub Yetki_SirketKoduTutmazsaSirketAdiyla()
        ' No bind row matches "99"; the row is stored under db.Sirket, and the check still passes
        ' through that value.
        Islemler.SirketKodu = "99"
        Veritabani.Calistir(db.Master, "INSERT INTO TYETKIBAG(YETBAGRUPID, YETBAGKISIT, YETBAGSIRKOD) VALUES (6, 60, '" & db.Sirket & "')")
        Veritabani.Calistir(db.Master, "INSERT INTO TYETKI(YETGRUPID, YETMODUL, YETKONU, YETDEGER) VALUES (60, 1, 0, 1)")
        Assert.True(New Yetki.Controls(6, db.Command, db.Master).Stok(Yetki.Stok.StokYonetimi, False))
    End Sub

    <Fact>
    Public Sub Kisit_ModulVeKonuParcasi()
        ' The doubled quotes in the SQL literal store the fragment CARKOD LIKE '120%'.
        Veritabani.Calistir(db.Master, "INSERT INTO TKISIT(TGRUPKODU, TMODUL, TKONU, TSORGU) VALUES ('G1', 2, 4, 'CARKOD LIKE ''120%''')")
        Dim k As New Kisit.Controls("G1", db.Command, db.Master)
        ' Module 2 of the row matches Moduller.Cari. A matching module and topic returns the
        ' fragment prefixed with "AND ", ready to append to a WHERE clause. Another topic gives an
        ' empty string.
        Assert.Equal("AND CARKOD LIKE '120%'", k.ModulKontrol(Moduller.Cari, 4))
        Assert.Equal("", k.ModulKontrol(Moduller.Cari, 5))
        ' Group G2 has no rows, and this constructor form without db.Master also yields an empty
        ' string.
        Assert.Equal("", New Kisit.Controls("G2", db.Command).ModulKontrol(Moduller.Cari, 4))
    End Sub

    <Fact>
    Public Sub PathControls_HaneBoyVeKlasorler()
        Dim kok = GeciciKlasor()
        Islemler.ApplicationServerPath = kok
        Islemler.IKName = "IK"
        ' HANEDOVKUR is empty here, and the asserts below expect it to become n5.
        Veritabani.Calistir(db.Master, "INSERT INTO THANEBOY(HANESIRKOD, HANEMIKTAR, HANEFIYAT, HANETUTAR, HANEDOVFIYAT, HANEDOVKUR, HANEDOVTUTAR) VALUES ('01', 'n3', '', 'n2', 'n4', '', 'n6')")
        Dim ozel = GeciciKlasor()
        ' Only module 2 topic 0 gets its own root, so the Cari path starts at ozel while Crm stays
        ' under kok.
        db.Yaz("INSERT INTO TPATH(PATHMODUL, PATHKONU, PATH) VALUES (2, 0, @0)", ozel)
        ' The constructor fills the static Islemler.HaneBoy and Islemler.Path and creates the
        ' folders. The layout is root\company\year\module\, for example kok\01\2026\Crm\.
        Dim p As New Obredex.Path.PathControls(db.Command, "01", "2026", db.Sirket, db.Master)
        Assert.Equal("n3", Islemler.HaneBoy.Miktar)
        Assert.Equal("n2", Islemler.HaneBoy.Fiyat)
        Assert.Equal("n5", Islemler.HaneBoy.DovizKur)
        Assert.Equal("n6", Islemler.HaneBoy.DovizTutar)
        Assert.Equal(kok & "\01\2026\Crm\", Islemler.Path.CrmDocumentPath)
        Assert.Equal(ozel & "\01\2026\Cari\", Islemler.Path.CariDocumentPath)
        ' The hiring path skips company and year and uses IKName under the root.
        Assert.Equal(kok & "\IK\Ise Alim\", Islemler.Path.IseAlimPath)
        Assert.True(My.Computer.FileSystem.DirectoryExists(Islemler.Path.CrmDocumentPath))
        Assert.True(My.Computer.FileSystem.DirectoryExists(Islemler.Path.CariDocumentPath))
        ' A company without a THANEBOY row gets n5 everywhere.
        Dim ikinci As New Obredex.Path.PathControls(db.Command, "02", "2026", db.Sirket, db.Master)
        Assert.Equal("n5", Islemler.HaneBoy.Miktar)
    End Sub

    <Fact>
    Public Sub GetFiyatCaption_BaslikVeGorunurluk()
        ' The rows caption price columns 1 to 3 of module 106 topic 1. BASTANINT goes to the
        ' column Tag, and column 2 (value 0) is expected to be hidden.
        db.Yaz("INSERT INTO BASLIKTANIM(BASTANMODUL, BASTANKONU, BASTANKULKOD, BASTANITEMNO, BASTANSTR, BASTANINT) VALUES (106, 1, '', 1, 'Liste', 4)")
        db.Yaz("INSERT INTO BASLIKTANIM(BASTANMODUL, BASTANKONU, BASTANKULKOD, BASTANITEMNO, BASTANSTR, BASTANINT) VALUES (106, 1, '', 2, 'Fiyat 2', 0)")
        db.Yaz("INSERT INTO BASLIKTANIM(BASTANMODUL, BASTANKONU, BASTANKULKOD, BASTANITEMNO, BASTANSTR, BASTANINT) VALUES (106, 1, '', 3, 'İskontolu', 7)")
        Dim t As New DataTable
        ' Range(2, 9) gives 2 to 10, so there are ten columns: SATTEKHARFIYAT plus SATTEKHARFIYAT2
        ' to SATTEKHARFIYAT10.
        For Each ad In {"SATTEKHARFIYAT"}.Concat(Enumerable.Range(2, 9).Select(Function(i) "SATTEKHARFIYAT" & i))
            t.Columns.Add(ad, GetType(Decimal))
        Next
        Dim v As New DevExpress.XtraGrid.Views.Grid.GridView
        Izgara(v, t)
        Dim look As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
        Satinalma.ISatinAlma.GetFiyatCaption(v, look, db.Command)
        Assert.Equal("Liste", v.Columns("SATTEKHARFIYAT").Caption)
        Assert.Equal(4, v.Columns("SATTEKHARFIYAT").Tag)
        Assert.False(v.Columns("SATTEKHARFIYAT2").Visible)
        Assert.True(v.Columns("SATTEKHARFIYAT3").Visible)
        ' Column 10 has no BASLIKTANIM row and is expected to be hidden.
        Assert.False(v.Columns("SATTEKHARFIYAT10").Visible)
        Assert.Equal("İskontolu", look.GetDisplayText(3))
        ' The lookup is filled from the same three rows, keyed by item number.
        Assert.Equal(3, look.GetDataSourceRowCount())
        AcikFormlariKapat()
    End Sub

    <Fact>
    Public Sub BildirimAlert_OkunduIsaretler()
        ' The notification starts unread; its ID is read back and given to the alert.
        db.Yaz("INSERT INTO TBILDIRIMAKT(BILDIRIMID, KULKOD, OKUNDU) VALUES (9, 'TEST', 0)")
        Dim id = CInt(db.Deger("SELECT ID FROM TBILDIRIMAKT"))
        Call New Editors.Messages("Obredex").BildirimAlert("Hatırlatma", "Toplantı", Editors.Messages.BildirimTipi.Hatirlatma, "R1", id)
        Bekle(200)
        Dim alert = AcikForm(Of DevExpress.XtraBars.Alerter.AlertForm)()
        Dim dugme = Tum(alert).OfType(Of Label).First(Function(l) l.Text = "Okundu Olarak İşaretle")
        ' OnClick is non-public, so reflection simulates the click without mouse input.
        dugme.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dugme, {EventArgs.Empty})
        Bekle(100)
        Assert.True(alert.IsDisposed)
        ' The click must mark the row read, stamp today's date in OKUNMATARIHI and close the
        ' alert.
        Dim satir = db.Oku("SELECT * FROM TBILDIRIMAKT").Rows(0)
        Assert.Equal(1, CInt(satir("OKUNDU")))
        Assert.Equal(Now.Date, CDate(satir("OKUNMATARIHI")).Date)
    End Sub

End Class
