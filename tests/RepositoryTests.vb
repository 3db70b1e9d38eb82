Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports ElleVel.Obredex.Data.PrileZo
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports Durum = ElleVel.Obredex.Data.PrileZo.Repository.Durum

''' <summary>
''' Each test builds fresh databases through Veritabani, because xUnit creates a new instance of the
''' class for every test, and Dispose closes that instance's connection.
''' </summary>
Public Class RepositoryTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani
    ''' <summary>
    ''' Used for PlasiyerData, PersonelVeKullaniciData and AktiviteTipleriniYukle, which are
    ''' instance methods; the other editors and lookups are nested types or shared members.
    ''' </summary>
    Private ReadOnly rep As New Repository

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>One column of the rows an editor lists, in its order.</summary>
    Private Shared Function Liste(p As RepositoryItemLookUpEdit, alan As String) As String()
        ' Reads the editor's own data source row by row, so the array keeps the order the editor
        ' holds, which is what the sorting asserts compare.
        Return Enumerable.Range(0, p.GetDataSourceRowCount()).Select(Function(i) p.GetDataSourceValue(alan, i).ToString()).ToArray()
    End Function

    ''' <summary>
    ''' Four users in the master database, two per department, with flags 1, 0, 1 and NULL, so
    ''' Aktif, Pasif and Tumu each pick a different set; Nothing goes to Yaz, which stores it as
    ''' NULL.
    ''' </summary>
    Private Sub Kullanicilar()
        Dim satirlar As (String, String, String, Object)() = {("K1", "Zehra", "Satış", 1), ("K2", "Ahmet", "Satış", 0), ("K3", "Burak", "Depo", 1), ("K4", "Nurcan", "Depo", Nothing)}
        For Each k In satirlar
            db.Yaz("INSERT INTO " & db.Master & "..TKULDETAY(KULKOD, KULADI, KULDEPARTMAN, KULFLAG) VALUES (@0, @1, @2, @3)", k.Item1, k.Item2, k.Item3, k.Item4)
        Next
    End Sub

    <Fact>
    Public Sub OperatorVeKullaniciEditorleri_DurumaGoreListeler()
        ' O3's NULL status is the row that makes Tumu differ from reading every operator.
        Dim oprlar As (String, String, Object)() = {("O1", "Veli", 1), ("O2", "Ayşe", 0), ("O3", "Cem", Nothing)}
        For Each o In oprlar
            db.Yaz("INSERT INTO TOPERATOR(OPRKOD, OPRADISOYADI, OPRDURUM) VALUES (@0, @1, @2)", o.Item1, o.Item2, o.Item3)
        Next
        Kullanicilar()
        Dim opr As New Repository.OperatorLook(db.Command, Durum.Aktif)
        ' Aktif keeps only the status-1 operator.
        Assert.Equal({"O1"}, Liste(opr.Properties, "OPRKOD"))
        opr.EditValue = "O1"
        Assert.Equal("Veli", opr.Text)
        ' Tumu compares the status with itself: a NULL status is left out.
        Assert.Equal({"Ayşe", "Veli"}, Liste(New Repository.OperatorGrid(db.Command, Durum.Tumu), "OPRADISOYADI"))
        ' Pasif keeps only the status-0 operator.
        Assert.Equal({"O2"}, Liste(New Repository.OperatorGrid(db.Command, Durum.Pasif), "OPRKOD"))

        ' KullaniciLook and KullaniciDurumLook set up the editor passed in.
        Dim kul As New LookUpEdit
        Dim unused As Object = New Repository.KullaniciLook(db.Command, kul)
        ' KullaniciLook takes no status, so all four users are listed, including K4 with its NULL
        ' flag, ordered by name.
        Assert.Equal({"Ahmet", "Burak", "Nurcan", "Zehra"}, Liste(kul.Properties, "KULADI"))
        kul.EditValue = "K3"
        Assert.Equal("Burak", kul.Text)
        ' Codes K2, K3, K4, K1 follow the names Ahmet, Burak, Nurcan, Zehra, so the grid is
        ' ordered by name, not by code.
        Assert.Equal({"K2", "K3", "K4", "K1"}, Liste(New Repository.KullaniciGrid(db.Command), "KULKOD"))
        ' Each case pairs a status with the expected codes, checked against both the Look and the
        ' Grid; Tumu leaves out K4, whose flag is NULL, just as operator statuses do.
        For Each d In {(Durum.Aktif, {"K3", "K1"}), (Durum.Pasif, {"K2"}), (Durum.Tumu, {"K2", "K3", "K1"})}
            Dim e As New LookUpEdit
            unused = New Repository.KullaniciDurumLook(db.Command, e, d.Item1)
            Assert.Equal(d.Item2, Liste(e.Properties, "KULKOD"))
            Assert.Equal(d.Item2, Liste(New Repository.KullaniciDurumGrid(db.Command, d.Item1), "KULKOD"))
        Next
    End Sub

    <Fact>
    Public Sub DepartmanMakineVePlasiyer_SiraliVeTekil()
        ' "Satış" is inserted twice to show that the department list holds each name once.
        For Each d In {"Satış", "Depo", "Satış"}
            db.Yaz("INSERT INTO " & db.Master & "..TKULDEPARTMAN(DEPADI) VALUES (@0)", d)
        Next
        Dim dep As New LookUpEdit
        Dim unused As Object = New Repository.DepartmanLook(db.Command, dep)
        ' Depo comes before Satış: the names are sorted and the duplicate is removed.
        Assert.Equal({"Depo", "Satış"}, Liste(dep.Properties, "DEPADI"))
        dep.EditValue = "Satış"
        Assert.Equal("Satış", dep.Text)
        Assert.Equal({"Depo", "Satış"}, Liste(New Repository.DepartmanGrid(db.Command), "DEPADI"))

        ' Only type 1 exists, while M2 points at type 9, which has no row.
        db.Yaz("INSERT INTO MAKTIP(MAKTIPID) VALUES (@0)", 1)
        db.Yaz("INSERT INTO TMAKINE(MAKKOD, MAKADI, MAKMT, MAKKW, MAKTIPI) VALUES (@0, @1, @2, @3, @4), (@5, @6, @7, @8, @9)", "M1", "Torna", 3, 7.5D, 1, "M2", "Freze", 2, 11, 9)
        ' Makine reads the machine whose type is missing too, and clears the columns it set before.
        Dim mak As New LookUpEdit
        unused = New Repository.Makine(db.Command, mak, db.Sirket)
        ' The second call on the same editor is what the column count below checks: four columns,
        ' not eight.
        unused = New Repository.Makine(db.Command, mak, db.Sirket)
        ' M2 (Freze) comes before M1 (Torna), so the order is by name, and the machine with the
        ' missing type is still listed.
        Assert.Equal({"M2", "M1"}, Liste(mak.Properties, "MAKKOD"))
        Assert.Equal(4, mak.Properties.Columns.Count)
        ' Row 1 is M1, and its kW value 7.5 is read back as a decimal.
        Assert.Equal(7.5D, CDec(mak.Properties.GetDataSourceValue("MAKKW", 1)))
        mak.EditValue = "M1"
        Assert.Equal("Torna", mak.Text)
        Assert.Equal({"Freze", "Torna"}, Liste(New Repository.MakineGrid(db.Command, db.Sirket), "MAKADI"))

        db.Yaz("INSERT INTO SATPLSKART(SATPLSKOD, SATPLSUNVAN) VALUES (@0, @1), (@2, @3)", "P1", "Yılmaz", "P2", "Arslan")
        Dim pls = rep.PlasiyerData(db.Command)
        ' P2 (Arslan) comes before P1 (Yılmaz), so the salespeople are ordered by title.
        Assert.Equal({"P2", "P1"}, pls.AsEnumerable().Select(Function(r) r("SATPLSKOD").ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub TeslimatTip_TabloyuKurarBosSatirlaListeler()
        Dim yok As New LookUpEdit
        Dim unused As Object = New Repository.TeslimatTip(db.Command, yok)
        ' Run against a database with no delivery table, this count shows that TeslimatTip creates
        ' TTANTESLIMAT.
        Assert.Equal(1L, CLng(db.Deger("SELECT COUNT(*) FROM sys.tables WHERE name=@0", "TTANTESLIMAT")))
        ' Even with no rows, one entry with TESLIMID 0 is listed.
        Assert.Equal({"0"}, Liste(yok.Properties, "TESLIMID"))
        ' K is inserted before A, so Kargo gets TESLIMID 1 and Ambar 2, as the later asserts show.
        db.Yaz("INSERT INTO TTANTESLIMAT(TESLIMATKOD, TESLIMATACIKLAMA) VALUES (@0, @1), (@2, @3)", "K", "Kargo", "A", "Ambar")
        Dim look As New LookUpEdit
        unused = New Repository.TeslimatTip(db.Command, look)
        ' The blank entry comes first, then the descriptions in order.
        Assert.Equal({"", "Ambar", "Kargo"}, Liste(look.Properties, "TESLIMATACIKLAMA"))
        ' The edit value is the TESLIMID, and the displayed text is its description.
        look.EditValue = 1
        Assert.Equal("Kargo", look.Text)
        Dim hucre As New RepositoryItemLookUpEdit
        unused = New Repository.TeslimatTip(db.Command, hucre)
        ' The grid-cell form lists the same rows: 0 first, then Ambar (2), then Kargo (1).
        Assert.Equal({"0", "2", "1"}, Liste(hucre, "TESLIMID"))
        Dim grid As New Repository.TeslimatTipGrid(db.Command)
        ' The grid form has no blank row and is ordered by code, and display text maps ID 2 to
        ' Ambar.
        Assert.Equal({"A", "K"}, Liste(grid, "TESLIMATKOD"))
        Assert.Equal("Ambar", grid.GetDisplayText(2))
    End Sub

    <Fact>
    Public Sub PersonelVeKullanici_OperatorOnceGelirDurumSuzulur()
        Kullanicilar()
        ' K1 also becomes an operator, with status 0 and a different name, and O5 is an operator
        ' only.
        For Each o In {("K1", "Zehra Op", 0), ("O5", "Deniz", 1)}
            db.Yaz("INSERT INTO TOPERATOR(OPRKOD, OPRADISOYADI, OPRDURUM) VALUES (@0, @1, @2)", o.Item1, o.Item2, o.Item3)
        Next
        Dim tumu = rep.PersonelVeKullaniciData(db.Command, Durum.Tumu)
        ' K1 appears once, as OPERATOR, with the operator name and an empty department, so the
        ' operator row wins; K4 shows up here despite its NULL flag, and rows are ordered by name.
        Assert.Equal({"K2|Ahmet|Satış|0|KULLANICI", "K3|Burak|Depo|1|KULLANICI", "O5|Deniz||1|OPERATOR",
                      "K4|Nurcan|Depo||KULLANICI", "K1|Zehra Op||0|OPERATOR"},
                     tumu.AsEnumerable().Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
        ' Filtered by status, K1 is an operator only when the operator row passes the filter.
        Dim aktif = rep.PersonelVeKullaniciData(db.Command, Durum.Aktif)
        Assert.Equal({"K3|KULLANICI", "O5|OPERATOR", "K1|KULLANICI"}, aktif.AsEnumerable().Select(Function(r) r("KOD") & "|" & r("KAYNAK")).ToArray())
    End Sub

    <Fact>
    Public Sub KullaniciBilgileri_TekKullaniciBosSayilarSifir()
        ' K1 fills every column the model reads, while K2 gets only a code and a name, to show how
        ' NULL columns come back.
        db.Yaz("INSERT INTO " & db.Master & "..TKULDETAY(KULKOD, KULADI, KULSEVNO, KULDEPARTMAN, KULFLAG, KULOZELKOD3, KULACIKLAMA5, KULGECTAR, KULMAILPORT, KULMAILSSL, KULYONETICIFLAG, KULYETKIKOD, KULKISITKOD, KULADMINFLAG, KULGOREV) " &
               "VALUES (@0, @1, @2, @3, @4, @5, @6, @7, @8, @9, @10, @11, @12, @13, @14)", "K1", "Zehra", 3, "Satış", 1, "OZ3", "AC5", New Date(2024, 5, 6), "587", 1, 1, 7, "KS", 0, "Şef")
        db.Yaz("INSERT INTO " & db.Master & "..TKULDETAY(KULKOD, KULADI) VALUES (@0, @1)", "K2", "Ahmet")
        ' Single also asserts that exactly one record comes back for the code.
        Dim k = Repository.KullaniciBilgileriniDoldur("K1", db.Command).Single()
        Assert.Equal({"K1", "Zehra", "Satış", "OZ3", "AC5", "587", "KS", "Şef"}, {k.KULKOD, k.KULADI, k.KULDEPARTMAN, k.KULOZELKOD3, k.KULACIKLAMA5, k.KULMAILPORT, k.KULKISITKOD, k.KULGOREV})
        Assert.Equal({3, 1, 1, 1, 7, 0}, {k.KULSEVNO, k.KULFLAG, k.KULMAILSSL, k.KULYONETICIFLAG, k.KULYETKIKOD, k.KULADMINFLAG})
        Assert.Equal(New Date(2024, 5, 6), k.KULGECTAR)
        ' For K2, NULL numbers become 0 and a NULL date becomes Date.MinValue.
        Dim bos = Repository.KullaniciBilgileriniDoldur("K2", db.Command).Single()
        Assert.Equal({0, 0, 0}, {bos.KULSEVNO, bos.KULFLAG, bos.KULYETKIKOD})
        Assert.Equal(Date.MinValue, bos.KULGECTAR)
        ' An unknown code and Nothing both return an empty result rather than throwing.
        Assert.Empty(Repository.KullaniciBilgileriniDoldur("YOK", db.Command))
        Assert.Empty(Repository.KullaniciBilgileriniDoldur(Nothing, db.Command))
    End Sub

    <Fact>
    Public Sub FirmaVeSirketBilgileri_ModellereYazilirBosTabloDegistirmez()
        ' Mutabakat and SIRKETMAIL hold shared state that outlives the test, so they are preset to
        ' detect whether a call writes them; the assembly turns off parallel tests.
        Mutabakat.FIRMAUNVAN = "eski"
        SIRKETMAIL.SIRKETUNVAN = "eski"
        ' With both tables empty, the calls leave the fields as they were.
        Repository.Mutabakat.FirmaData(db.Command)
        Repository.Sirket.SirketData(db.Command)
        Assert.Equal("eski", Mutabakat.FIRMAUNVAN)
        Assert.Equal("eski", SIRKETMAIL.SIRKETUNVAN)
        ' The title has surrounding spaces to check trimming, and the port and SSL numbers are
        ' read back as strings; no phone is given, so FIRMATEL comes back empty.
        db.Yaz("INSERT INTO TEFIRMA(MUTFIRKOD, MUTFIRUNVAN, MUTFIREPOSTA, MUTFIREPOSTAPORT, MUTFIREPOSTASSL, MUTFIRVERHESNO, MUTFIRWEBADRES) VALUES (@0, @1, @2, @3, @4, @5, @6)",
               "F1", " Ege Makine ", "info@ege.com", 587, 1, "123", "ege.com")
        db.Yaz("INSERT INTO " & db.Master & "..TSIRKETMAIL(SIRKETKOD, SIRKETUNVAN, SIRKETADRADRES, SIRKETEPOSTAHOST, SIRKETEPOSTAPORT, SIRKETEPOSTAKONU) VALUES (@0, @1, @2, @3, @4, @5)",
               "S1", "Ana Şirket", "Merkez", "smtp.ana.com", 25, "Mutabakat")
        Repository.Mutabakat.FirmaData(db.Command)
        Repository.Sirket.SirketData(db.Command)
        Assert.Equal({"F1", "Ege Makine", "info@ege.com", "587", "1", "123", "ege.com", ""},
                     {Mutabakat.FIRMAKOD, Mutabakat.FIRMAUNVAN, Mutabakat.FIRMAEPOSTA, Mutabakat.FIRMAEPOSTAPORT, Mutabakat.FIRMAEPOSTASSL, Mutabakat.FIRMAVERNO, Mutabakat.FIRMAWEBADRES, Mutabakat.FIRMATEL})
        Assert.Equal({"S1", "Ana Şirket", "Merkez", "smtp.ana.com", "25", "Mutabakat"},
                     {SIRKETMAIL.SIRKETKOD, SIRKETMAIL.SIRKETUNVAN, SIRKETMAIL.SIRKETDRES, SIRKETMAIL.SIRKETEPOSTAHOST, SIRKETMAIL.SIRKETEPOSTAPORT, SIRKETMAIL.SIRKETKONU})
    End Sub

    <Fact>
    Public Sub AktiviteTipleri_SabitlerVeTablodakiResimler()
        ' @6 is 1 and @7 is 0, so Toplantı (red PNG), " Not " (no picture) and Bozuk (three bytes
        ' that are not an image) are active, and Eski Tip is inactive.
        db.Yaz("INSERT INTO TTANAKTTIP(ACIKLAMA, RESIM, AKTIF) VALUES (@0, @1, @6), (@2, NULL, @6), (@3, @1, @7), (@4, @5, @6)",
               "Toplantı", Resim(Color.Red), " Not ", "Eski Tip", "Bozuk", New Byte() {1, 2, 3}, 1, 0)
        Dim cb As New ImageComboBoxEdit
        Dim resimler = rep.AktiviteTipleriniYukle(cb)
        ' The returned collection is the one the editor uses for its icons.
        Assert.Same(resimler, cb.Properties.SmallImages)
        ' The eight fixed icons, then one for the row with a readable picture; "Not" is skipped as a fixed item.
        Assert.Equal(9, resimler.Images.Count)
        ' Index 8 is the first slot after the eight fixed icons; a red pixel shows the row's PNG
        ' was decoded.
        Assert.Equal(Color.Red.ToArgb(), CType(resimler.Images(8), Bitmap).GetPixel(5, 5).ToArgb())
        ' An empty item with no icon comes first, and incoming and outgoing items share icons; "
        ' Not " matches the fixed "Not" after trimming, Eski Tip is dropped as inactive, and Bozuk
        ' gets -1 because its bytes cannot be read.
        Assert.Equal({"|-1", "E-Posta (Gelen)|6", "E-Posta (Giden)|7", "Telefon Görüşmesi (Gelen)|0", "Telefon Görüşmesi (Giden)|0",
                      "Ziyaret (Gelen)|1", "Ziyaret (Giden)|1", "Not|2", "Toplantı|8", "Bozuk|-1"},
                     cb.Properties.Items.Cast(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem).Select(Function(i) i.Value & "|" & i.ImageIndex).ToArray())
        ' Without the fixed items, and with inactive rows, into a collection given.
        Dim cb2 As New ImageComboBoxEdit
        Dim verilen As New DevExpress.Utils.ImageCollection
        ' With these arguments there are no fixed or empty items, Eski Tip is included, and
        ' pictures are numbered from 0 in the given collection: Toplantı 0, Eski Tip 1.
        rep.AktiviteTipleriniYukle(cb2, verilen, False, False)
        Assert.Equal({"Toplantı|0", "Not|-1", "Eski Tip|1", "Bozuk|-1"},
                     cb2.Properties.Items.Cast(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem).Select(Function(i) i.Value & "|" & i.ImageIndex).ToArray())
    End Sub

    ''' <summary>
    ''' Produces the PNG bytes of a 24×24 image in one colour for the RESIM column; ToArray copies
    ''' the stream before Using disposes it.
    ''' </summary>
    Friend Shared Function Resim(renk As Color) As Byte()
        Using b As New Bitmap(24, 24), g = Graphics.FromImage(b), ms As New System.IO.MemoryStream
            g.Clear(renk)
            b.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

End Class
