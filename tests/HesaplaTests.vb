Imports ElleVel.Obredex.Calculate
Imports DevExpress.XtraGrid.Views.Grid

Public Class HesaplaTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own Veritabani, and Dispose closes open forms before disposing it.
    ''' </summary>
    Private ReadOnly db As New Veritabani
    Private ReadOnly h As New Hesapla

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
        db.Dispose()
    End Sub

    <Fact>
    Public Sub Olculer_ElleHesaplanan()
        ' 1500 * 3000 * 4 * 7.85 / 1e6; 30 * 2000 * 7.85 / 1e6.
        Assert.Equal(141.3D, h.BrutAgirlik(1500, 3000, 4, 7.85D))
        Assert.Equal(0.471D, h.DoluDemir(30, 2000, 7.85D))
        ' Surface is the plain product 2.5 * 4, and volume is 1.5 * 2 * 3.
        Assert.Equal(10D, h.YuzeyAlani(2.5D, 4))
        Assert.Equal(9D, h.HacimAlani(1.5D, 2, 3))
        ' Plate weight needs every input above zero; the others refuse only negatives.
        Assert.Equal("Geçersiz Kalınlık Girişi..", Assert.ThrowsAny(Of Exception)(Function() h.BrutAgirlik(1, 1, 0, 1)).Message)
        ' A zero diameter yields zero rather than an error, unlike a zero plate thickness.
        Assert.Equal(0D, h.DoluDemir(0, 2000, 7.85D))
        Assert.Equal(0D, h.YuzeyAlani(0, 4))
        Assert.Equal("Geçersiz Boy Girişi...", Assert.ThrowsAny(Of Exception)(Function() h.YuzeyAlani(1, -1)).Message)
        Assert.Equal("Geçersiz Yükseklik Girişi...", Assert.ThrowsAny(Of Exception)(Function() h.HacimAlani(1, 1, -2)).Message)
    End Sub

    <Fact>
    Public Sub TcKontrol_GecerliVeGecersiz()
        ' 1,3,5,7,9th digits sum 25, 2,4,6,8th 20: (7*25-20) Mod 10 = 5; 45+5 = 50, so the last is 0.
        Assert.True(h.TcKontrol("12345678950", True))
        ' The odd-position digits sum to 2 and the even ones to 0, so the tenth digit is 7*2 Mod
        ' 10 = 4, and 1+0+...+0+1+4 = 6 gives the last digit.
        Assert.True(h.TcKontrol("10000000146", True))
        ' 7*1 - 36 = -29: the tenth digit is -29 mod 10 = 1.
        Assert.True(h.TcKontrol("19090909018", True))
        ' Each failing case breaks one rule: a wrong last digit, a wrong tenth digit, only ten
        ' digits, or a leading zero.
        Assert.False(h.TcKontrol("12345678951", True))
        Assert.False(h.TcKontrol("12345678940", True))
        Assert.False(h.TcKontrol("1234567895", True))
        Assert.False(h.TcKontrol("02345678950", True))
        ' With the flag False the text is not checked at all, and True comes back.
        Assert.True(h.TcKontrol("abc", False))
        ' A non-digit character reaches a numeric conversion and raises InvalidCastException
        ' rather than returning False.
        Assert.ThrowsAny(Of InvalidCastException)(Function() h.TcKontrol("1234567895x", True))
    End Sub

    <Fact>
    Public Sub MiktarConvert_KartinBirimKatsayilariyla()
        db.Yaz("INSERT INTO STKKART(STKKOD, STKBRM2CAR, STKBRM2BOL, STKBRM3CAR, STKBRM3BOL, STKBRM4CAR, STKBRM4BOL, STKBRM5CAR, STKBRM5BOL) VALUES ('K1', 12, 2, 0, 0, 0, 0, 0, 0)")
        db.Yaz("INSERT INTO STKKART(STKKOD, STKBRM2CAR) VALUES ('K2', 1)")
        ' The command gets its own connection, still closed. MiktarConvert leaves it open and with
        ' no parameters, so the test closes it at the end.
        Dim k As New SqlClient.SqlCommand With {.Connection = New SqlClient.SqlConnection(db.Command.Connection.ConnectionString)}
        ' 30 * 2 / 12 = 5 in the second unit, and back: 5 * 12 / 2 = 30.
        Dim m = h.MiktarConvert(Hesapla.MiktarType.Miktar, 30, "K1", k)
        Assert.Equal({30D, 5D}, {m.Miktar, m.Miktar2})
        Assert.Equal(ConnectionState.Open, k.Connection.State)
        Assert.Empty(k.Parameters)
        m = h.MiktarConvert(Hesapla.MiktarType.Miktar2, 5, "K1", k)
        Assert.Equal({30D, 5D}, {m.Miktar, m.Miktar2})
        ' K1's third unit has zero factors, so converting from it gives zero for every quantity,
        ' the input included.
        m = h.MiktarConvert(Hesapla.MiktarType.Miktar3, 5, "K1", k)
        Assert.Equal({0D, 0D, 0D}, {m.Miktar, m.Miktar2, m.Miktar3})
        Assert.Equal("Belirtmiş Olduğunuz Ürün Tabloda Bulunamadı ...", Assert.ThrowsAny(Of Exception)(Function() h.MiktarConvert(Hesapla.MiktarType.Miktar, 1, "YOK", k)).Message)
        k.Connection.Close()
    End Sub

    <Fact>
    Public Sub MiktarHesap_SifirKatsayiYokSayilir()
        ' The result is quantity * second / first, with a zero factor skipped: 10 / 2 = 5, 10 * 3
        ' = 30, and 10 * 3 / 4 = 7.5.
        Assert.Equal(5D, h.MiktarHesap(2, 0, 10))
        Assert.Equal(30D, h.MiktarHesap(0, 3, 10))
        Assert.Equal(0D, h.MiktarHesap(0, 0, 10))
        Assert.Equal(7.5D, h.MiktarHesap(4, 3, 10))
    End Sub

    <Fact>
    Public Sub HesaplaYantopla_HucreDegisinceSatiraDokunmaz()
        Dim veri = OrnekVeri.Tablo()
        ' The sample columns are renamed to stock card field names before the grid is built from
        ' the table.
        veri.Columns("KOD").ColumnName = "STKKOD"
        veri.Columns("ADI").ColumnName = "STKCINSI"
        Dim view As New GridView
        OrnekVeri.Izgara(view, veri)
        Dim yan As New Global.ElleVel.HesaplaYantopla(view)
        Dim degisen As New List(Of String)
        ' Each CellValueChanged is logged as Field=Value, so any cell written by HesaplaYantopla
        ' would show up here.
        AddHandler view.CellValueChanged, Sub(s, e) degisen.Add(e.Column.FieldName & "=" & e.Value.ToString())
        view.SetRowCellValue(0, "STKKOD", "S9")
        ' Its handler waits (nothing is looked up): only the edited cell changed.
        Assert.Equal({"STKKOD=S9"}, degisen)
        ' The name and the third column of the edited row keep their sample values.
        Assert.Equal({"S9", "Civata", "Ege"}, veri.Rows(0).ItemArray.Take(3).Select(Function(x) x.ToString()))
    End Sub

End Class
