Imports ElleVel.Obredex.Data.Eta
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Enums.Eta

''' <summary>
''' Covers Genel's shared and instance helpers on a fresh db: reference numbers, document numbers,
''' locks, the company log, pictures and VAT rates.
''' </summary>
Public Class GenelTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    <Fact>
    Public Sub RefNo_MaxArtiBirVeyaAyrilan_AyrilanBirKezKullanilir()
        ' With an empty STKFIS, max + 1 gives 1.
        Assert.Equal(1, Genel.GetEtaRefNo(Moduller.Stok, db.Command))
        db.Yaz("INSERT INTO STKFIS(STKFISREFNO) VALUES (41)")
        Assert.Equal(42, Genel.GetEtaRefNo(Moduller.Stok, db.Command))
        ' The reserved number is passed as the string "50". The next Get returns it instead of max
        ' + 1, and the Get after that is back to 42, since nothing was inserted.
        Genel.SetEtaRefNo(Moduller.Stok, db.Command, "50")
        Assert.Equal(50, Genel.GetEtaRefNo(Moduller.Stok, db.Command))
        ' The company-name overload reads the same company's STKFIS.
        Assert.Equal(42, Genel.GetEtaRefNo(Moduller.Stok, db.Command, db.Sirket))
        ' The instance overload stores one more than it is given.
        Dim g As New Genel(db.Command)
        ' Given 60, the instance overload stores 61, which is used once before max + 1 (42)
        ' returns.
        g.SetEtaRefNo(Moduller.Stok, 60)
        Assert.Equal(61, g.GetEtaRefNo(Moduller.Stok))
        Assert.Equal(42, g.GetEtaRefNo(Moduller.Stok))
    End Sub

    <Fact>
    Public Sub EvrakNo_OnEkVeSifirliSayac()
        ' Series 2 of module 3, which is Fatura, has prefix A, counter 42 and a width of 6.
        db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (3, 2, 'A', 42, 6)")
        ' The result is the prefix plus the counter padded to 6 digits, so A and 000042. Each read
        ' advances the stored counter, so three reads leave 45.
        Assert.Equal("A000042", Genel.GetEtaEvrakNo(Moduller.Fatura, 2, db.Command))
        Assert.Equal("A000043", Genel.GetEtaEvrakNo(Moduller.Fatura, 2, db.Command, db.Sirket))
        Assert.Equal("A000044", New Genel(db.Command).GetEtaEvrakNo(Moduller.Fatura, 2))
        Assert.Equal(45, db.Deger("SELECT EVRNO FROM EVRAKNO"))
        ' No series row: "1".
        Assert.Equal("1", Genel.GetEtaEvrakNo(Moduller.Fatura, 9, db.Command))
    End Sub

    <Fact>
    Public Sub Kilit_KonurVeKaldirilir()
        ' SetLockTable adds a LOCKTABLE row for Fatura's module 3, and GetLockTable removes it.
        Genel.SetLockTable(Moduller.Fatura, db.Command)
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=3").Rows.Count)
        Genel.GetLockTable(Moduller.Fatura, db.Command)
        Assert.Equal(0, db.Oku("SELECT * FROM LOCKTABLE").Rows.Count)
        Dim g As New Genel(db.Command)
        ' The Stok lock (module 1) survives the removal of the Fatura lock, because each call
        ' touches only its own module.
        g.SetLockTable(Moduller.Stok)
        g.GetLockTable(Moduller.Fatura)
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=1").Rows.Count)
    End Sub

    <Fact>
    Public Sub SirketLog_EkleGuncelleSil()
        Dim g As New Genel(db.Command)
        ' The first call creates the row with both the first and the last user code set to the
        ' same value.
        g.SetSirketLog(Moduller.Stok, "AYSE", 7, "STK01", SirlogKytTipi.Fis, SirlogKonu.Fis)
        Dim ilk = db.Oku("SELECT * FROM SIRKETLOG").Rows(0)
        Assert.Equal("AYSE", ilk("SIRLOGILKKULKOD"))
        Assert.Equal("AYSE", ilk("SIRLOGSONKULKOD"))
        ' A second call for the same record with another user updates the last user and date on
        ' that row and keeps the first user.
        g.SetSirketLog(Moduller.Stok, "MEHMET", 7, "STK01", SirlogKytTipi.Fis, SirlogKonu.Fis)
        Dim son = db.Oku("SELECT * FROM SIRKETLOG")
        Assert.Equal(1, son.Rows.Count)
        Assert.Equal("AYSE", son.Rows(0)("SIRLOGILKKULKOD"))
        Assert.Equal("MEHMET", son.Rows(0)("SIRLOGSONKULKOD"))
        Assert.Equal(Now.Date, CDate(son.Rows(0)("SIRLOGSONTAR")).Date)
        g.DeleteSirketLog(Moduller.Stok, 7, "STK01", SirlogKytTipi.Fis, SirlogKonu.Fis)
        Assert.Equal(0, db.Oku("SELECT * FROM SIRKETLOG").Rows.Count)
        ' The shared command keeps no parameters afterwards, so later calls on db.Command start
        ' clean.
        Assert.Empty(db.Command.Parameters)
    End Sub

    <Fact>
    Public Sub Resim_VeKdvOrani()
        ' A 5 x 3 PNG is stored as bytes for module 1, code STK01.
        Dim resim As New Bitmap(5, 3)
        Dim akis As New System.IO.MemoryStream
        resim.Save(akis, Imaging.ImageFormat.Png)
        db.Yaz("INSERT INTO RESIMLER(RESIMMODUL, RESIMKONU, RESIMTIP, RESIMKOD, RESIMITEMNO, RESIMDETAY) VALUES (1, 1, 1, 'STK01', 1, @0)", akis.ToArray())
        Dim g As New Genel(db.Command)
        ' A width of 5 shows that the image is decoded from the stored bytes; an unknown code
        ' gives Nothing.
        Assert.Equal(5, g.GetResim(Moduller.Stok, "STK01").Width)
        Assert.Null(g.GetResim(Moduller.Stok, "YOK"))

        ' KDVKISIM is read from the master database named in the call. Rate 3 gives 20, and the
        ' missing rate 4 gives 0 instead of an error.
        Veritabani.Calistir(db.Master, "INSERT INTO KDVKISIM(KDVKISNO, KDVKISORAN) VALUES (3, 20)")
        Assert.Equal(20D, g.GetKdvOran(3, db.Master))
        Assert.Equal(0D, g.GetKdvOran(4, db.Master))
    End Sub

    <Fact>
    Public Sub SunucuHatasi_CagiranaMesajiylaUlasir()
        ' A module without a voucher table gives a malformed query, and the server's error comes back.
        Dim hata = Assert.Throws(Of SqlClient.SqlException)(Function() Genel.GetEtaRefNo(Moduller.Crm, db.Command))
        Assert.NotEmpty(hata.Message)
        ' An unknown master name raises the server's SqlException, whose message names the
        ' database.
        Dim yok = Assert.Throws(Of SqlClient.SqlException)(Function() New Genel(db.Command).GetKdvOran(1, "YOKMASTER"))
        Assert.Contains("YOKMASTER", yok.Message)
    End Sub

End Class
