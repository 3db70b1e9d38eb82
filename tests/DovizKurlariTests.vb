Imports ElleVel.Obredex.Views

Public Class DovizKurlariTests

    Public Sub New()
        TurkceKultur()
        ' Points the rate source at a local XML file, so each test reads fixed rates. It runs
        ' before every test.
        ElleVel.Obredex.My.MySettings.Default.DovizKurlariAdresi = System.IO.Path.Combine(KokKlasor(), "stubs", "tcmb", "today.xml")
    End Sub

    <Fact>
    Public Sub List_DosyadakiHerKur()
        Dim dt = New DovizKurlari().List()
        ' List gives one row per currency in the file, and the rates come back as text with a
        ' comma decimal.
        Assert.Equal(21, dt.Rows.Count)
        Assert.Equal("ABD DOLARI", dt.Rows(0)("Cinsi"))
        Assert.Equal("USD", dt.Rows(0)("Kisaltma"))
        Assert.Equal("42,4810", dt.Rows(0)("Alis"))
        Assert.Equal("42,6075", dt.Rows(0)("Efektif Satis"))
    End Sub

    <Fact>
    Public Sub Detay_DolarVeEuro()
        Dim r = New DovizKurlari().Detay()
        Assert.Equal(42.481D, r.UsdAlis)
        Assert.Equal(42.5576D, r.UsdSatis)
        Assert.Equal(49.8812D, r.EuroAlis)
        Assert.Equal(49.9711D, r.EuroSatis)
        ' The file's dot is the decimal mark whatever the culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Dim usd = New DovizKurlari().Detay().UsdAlis
        ' The culture is restored before the assertion, so a failing check leaves no en-US culture
        ' for later tests.
        TurkceKultur()
        Assert.Equal(42.481D, usd)
    End Sub

    <Fact>
    Public Sub Adres_YoksaHataVerir()
        ElleVel.Obredex.My.MySettings.Default.DovizKurlariAdresi = System.IO.Path.Combine(KokKlasor(), "stubs", "tcmb", "yok.xml")
        ' The file is read during construction, so a missing file makes New itself fail.
        Assert.ThrowsAny(Of Exception)(Function() New DovizKurlari())
    End Sub

End Class
