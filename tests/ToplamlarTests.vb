Imports ElleVel.Obredex.Calculate

Public Class ToplamlarTests
    ''' <summary>
    ''' One calculator serves each test, and the constructor sets the Turkish culture the calling
    ''' programs run under.
    ''' </summary>
    Private ReadOnly t As New Toplamlar

    Public Sub New()
        TurkceKultur()
    End Sub

    <Fact>
    Public Sub Calculate_BesIskontoVeKdv()
        ' IskYuz fields are percentages and IskTut fields are amounts, and slot 4 is left empty.
        Dim v As New Toplamlar.Values With {.Miktar = 10, .Fiyat = 100, .IskYuz1 = 10, .IskTut2 = 90, .IskYuz3 = 10, .IskYuz5 = 50, .KdvYuz = 20}
        Dim r = t.Calculate(v)
        Assert.Equal(1000D, r.Tutar)
        ' 1000 -10% = 900, -90 = 810, -10% = 729, -50% = 364.5: each discount on what the ones before left.
        Assert.Equal(100D, r.IskontoTutari1)
        Assert.Equal(90D, r.IskontoTutari2)
        ' The 90 amount is given back as a percentage of the 900 it was taken from: 10.
        Assert.Equal(10D, r.IskontoYuz2)
        Assert.Equal(81D, r.IskontoTutari3)
        Assert.Equal(0D, r.IskontoTutari4)
        Assert.Equal(364.5D, r.IskontoTutari5)
        Assert.Equal(635.5D, r.ToplamIskonto)
        Assert.Equal(364.5D, r.KdvMatrahi)
        ' VAT is 20% of 364.5, which is 72.9, and the net price is 364.5 / 10 = 36.45.
        Assert.Equal(72.9D, r.KdvTutari)
        Assert.Equal(437.4D, r.ToplamTutar)
        Assert.Equal(364.5D, r.NetTutar)
        Assert.Equal(36.45D, r.NetFiyat)
    End Sub

    <Fact>
    Public Sub Calculate_DovizliTutarIskontosuKurlaCevrilir()
        ' DovFiyat is set, so Fiyat 999 is ignored: 10 × 5 × 30 = 1500.
        Dim v As New Toplamlar.Values With {.Miktar = 10, .DovFiyat = 5, .Fiyat = 999, .DovKur = 30, .IskTut1 = 5, .KdvYuz = 20}
        Dim r = t.Calculate(v)
        Assert.Equal(1500D, r.Tutar)
        ' The discount of 5 is in the currency, so it becomes 5 × 30 = 150, which is 10% of 1500.
        Assert.Equal(5D, r.IskontoTutari1)
        Assert.Equal(10D, r.IskontoYuz1)
        Assert.Equal(150D, r.ToplamIskonto)
        Assert.Equal(1350D, r.KdvMatrahi)
        Assert.Equal(270D, r.KdvTutari)
        Assert.Equal(1620D, r.ToplamTutar)
        Assert.Equal(135D, r.NetFiyat)
        Assert.Equal(1350D, r.OtvMatrahi)
    End Sub

    <Fact>
    Public Sub Calculate_GenelIskontoKdvsizVeSifirMiktar()
        Dim r = t.Calculate(New Toplamlar.Values With {.Miktar = 4, .Fiyat = 50, .GenIskYuz1 = 10})
        ' 10% of 4 × 50 = 200 is 20, leaving 180, and 180 / 4 = 45 as the net price.
        Assert.Equal(20D, r.GenelIskTutari1)
        Assert.Equal(180D, r.KdvMatrahi)
        Assert.Equal(180D, r.NetTutar)
        Assert.Equal(45D, r.NetFiyat)
        Assert.Equal(0D, r.KdvTutari)
        ' VAT is taken after the general discount, and the total carries both.
        Dim k = t.Calculate(New Toplamlar.Values With {.Miktar = 4, .Fiyat = 50, .GenIskYuz1 = 10, .KdvYuz = 20})
        Assert.Equal({180D, 36D, 216D}, {k.KdvMatrahi, k.KdvTutari, k.ToplamTutar})
        k = t.Calculate(New Toplamlar.Values With {.Miktar = 4, .DovFiyat = 5, .DovKur = 30, .GenIskYuz1 = 10, .KdvYuz = 20})
        ' 4 × 5 × 30 = 600, minus 10% is 540, VAT is 108, and the total is 648.
        Assert.Equal({540D, 108D, 648D}, {k.KdvMatrahi, k.KdvTutari, k.ToplamTutar})
        ' A zero quantity gives the net amount as the price instead of dividing by zero.
        Dim s = t.Calculate(New Toplamlar.Values With {.Miktar = 0, .Fiyat = 50, .KdvYuz = 20})
        Assert.Equal(0D, s.NetFiyat)
        Assert.Equal(0D, s.ToplamTutar)
    End Sub

    <Fact>
    Public Sub CalculateDoviz_KodVeKuraGoreToplar()
        Dim satirlar As New List(Of Toplamlar.DovValues) From {
            New Toplamlar.DovValues With {.DovKod = "USD", .DovKur = 30, .Miktar = 2, .DovFiyat = 10},
            New Toplamlar.DovValues With {.DovKod = "EUR", .DovKur = 35, .Miktar = 1, .DovFiyat = 7},
            New Toplamlar.DovValues With {.DovKod = "USD", .DovKur = 30, .Miktar = 3, .DovFiyat = 5},
            New Toplamlar.DovValues With {.DovKod = "USD", .DovKur = 31, .Miktar = 1, .DovFiyat = 4},
            New Toplamlar.DovValues With {.DovKod = "", .DovKur = 30, .Miktar = 9, .DovFiyat = 9}}
        ' Rows are summed by code and rate: USD at 30 gives 2 × 10 + 3 × 5 = 35, EUR gives 7, USD
        ' at 31 gives 4, and the row with an empty code is left out, giving three rows in
        ' first-seen order.
        Dim dt = t.CalculateDoviz(satirlar, New Toplamlar.DovFieldName With {.DovKodFielName = "KOD", .DovKurFielName = "KUR", .DovTutarFielName = "TUTAR"})
        Assert.Equal(3, dt.Rows.Count)
        Assert.Equal("USD", dt.Rows(0)("KOD"))
        Assert.Equal(35D, dt.Rows(0)("TUTAR"))
        Assert.Equal(7D, dt.Rows(1)("TUTAR"))
        Assert.Equal(31D, dt.Rows(2)("KUR"))
        Assert.Equal(4D, dt.Rows(2)("TUTAR"))
    End Sub

End Class
