Imports ElleVel.Obredex
Imports ElleVel.Obredex.Enums.Eta

Public Class ConvertTests
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own converter.
    ''' </summary>
    Private ReadOnly co As New Obredex.Convert

    Public Sub New()
        TurkceKultur()
    End Sub

    <Fact>
    Public Sub DecimalToSting_VirgulNoktaOlur_BosSifir()
        ' A comma decimal comes back with a dot, and both empty text and Nothing give "0".
        Assert.Equal("12.5", co.DecimalToSting("12,5"))
        Assert.Equal("0", co.DecimalToSting(""))
        Assert.Equal("0", co.DecimalToSting(Nothing))
    End Sub

    <Fact>
    Public Sub DateToSting_KisaVeUzunBicim()
        ' With no flag, or with False, only yyyyMMdd is written; True appends HH:mm:ss.
        Assert.Equal("20261215", co.DateToSting("15.12.2026 14:30:05"))
        Assert.Equal("20261215 14:30:05", co.DateToSting("15.12.2026 14:30:05", True))
        Assert.Equal("20261215", co.DateToSting("15.12.2026 14:30:05", False))
        ' Year 1, the default date, is written as 1900-01-01; empty means today.
        Assert.Equal("19000101 00:00:00", co.DateToSting(New Date().ToString(), True))
        Assert.Equal(Now.ToString("yyyyMMdd"), co.DateToSting(""))
    End Sub

    <Fact>
    Public Sub StringDonusumleri_GecerliVeBosGirdi()
        Assert.Equal(12.5D, co.StringToDecimal("12,5"))
        Assert.Equal(0D, co.StringToDecimal(Nothing))
        Assert.Equal(42, co.StringToInteger("42"))
        ' Halves round to the even integer: "2,5" gives 2 and "3,5" gives 4.
        Assert.Equal(2, co.StringToInteger("2,5"))
        Assert.Equal(4, co.StringToInteger("3,5"))
        ' Empty input gives a default instead of throwing: 0 for numbers and 1900-01-01 for dates.
        Assert.Equal(0, co.StringToInteger(""))
        Assert.Equal(New Date(2026, 12, 15), co.StringToDate("15.12.2026"))
        Assert.Equal(New Date(1900, 1, 1), co.StringToDate(""))
    End Sub

    <Fact>
    Public Sub StringDonusumleri_BozukGirdiHataVerir()
        ' Only text that cannot be parsed raises InvalidCastException.
        Assert.Throws(Of InvalidCastException)(Function() co.StringToDecimal("on iki"))
        Assert.Throws(Of InvalidCastException)(Function() co.StringToInteger("x"))
        Assert.Throws(Of InvalidCastException)(Function() co.StringToDate("32.13.2026"))
        Assert.Throws(Of InvalidCastException)(Function() co.BooleanToInteger("belki"))
        Assert.Throws(Of InvalidCastException)(Function() co.IntegerToBoolean("evet"))
    End Sub

    <Fact>
    Public Sub BooleanVeIntegerDonusumleri()
        ' A Boolean True gives -1, but text gives 1 or 0, and both "5" and empty text give 1.
        ' IntegerToBoolean reads "0" and empty as False and any other number as True.
        Assert.Equal(-1, co.BooleanToInteger(True))
        Assert.Equal(0, co.BooleanToInteger(False))
        Assert.Equal(1, co.BooleanToInteger("True"))
        Assert.Equal(0, co.BooleanToInteger("false"))
        Assert.Equal(1, co.BooleanToInteger("5"))
        Assert.Equal(1, co.BooleanToInteger(""))
        Assert.True(co.IntegerToBoolean("1"))
        Assert.False(co.IntegerToBoolean("0"))
        Assert.False(co.IntegerToBoolean(""))
        Assert.True(co.IntegerToBoolean("7"))
    End Sub

    <Fact>
    Public Sub OzelKarakterToString_BoslukaCevirir()
        ' Each of / ' . ( % ) becomes one space, so "(%)" turns into three spaces.
        Assert.Equal("A B C D   E", co.OzelKarakterToString("A/B'C.D(%)E"))
    End Sub

    <Fact>
    Public Sub TrYaziyaCevir_TutarYaziyla()
        ' Number words run together without spaces. The lira and kuruş parts are joined by " TL ",
        ' and the result ends in " Kr.".
        Assert.Equal("BİNİKİYÜZOTUZDÖRT TL ELLİ Kr.", co.TrYaziyaCevir(1234.5D))
        ' A zero lira part is dropped entirely, leaving only the kuruş words, while zero kuruş is
        ' still spelled SIFIR.
        Assert.Equal("SIFIR Kr.", co.TrYaziyaCevir(0D))
        Assert.Equal("BEŞ TL SIFIR Kr.", co.TrYaziyaCevir(5D))
    End Sub

    <Fact>
    Public Sub TrYaziyaCevir_BinlerYuzlerVeKurus()
        ' A thousand is BİN, not BİRBİN, and group words chain directly: 2300000 gives İKİMİLYON
        ' followed by ÜÇYÜZBİN.
        Assert.Equal("BİN TL SIFIR Kr.", co.TrYaziyaCevir(1000D))
        Assert.Equal("YİRMİBİRBİN TL SIFIR Kr.", co.TrYaziyaCevir(21000D))
        Assert.Equal("YÜZBİN TL SIFIR Kr.", co.TrYaziyaCevir(100000D))
        Assert.Equal("İKİMİLYONÜÇYÜZBİN TL SIFIR Kr.", co.TrYaziyaCevir(2300000D))
        Assert.Equal("BEŞ Kr.", co.TrYaziyaCevir(0.05D))
        ' 10.989 rounds to 10.99, so the kuruş part reads DOKSANDOKUZ, which is 99.
        Assert.Equal("ON TL DOKSANDOKUZ Kr.", co.TrYaziyaCevir(10.989D))
    End Sub

    <Fact>
    Public Sub EnumDonusumleri_AciklamaVeTablo()
        ' The description is prefixed with the numeric value and "- ".
        Assert.Equal("2- Sor", co.EnumToDescriptionStr(EvetHayirSor.Sor))
        Dim dt = co.EnumToDatatable(GetType(EvetHayirSor))
        Assert.Equal(3, dt.Rows.Count)
        ' Row index 1 holds value 1 with its prefixed description in NAME.
        Assert.Equal(1, dt.Rows(1)("ID"))
        Assert.Equal("1- Evet", dt.Rows(1)("NAME"))
    End Sub

    <Fact>
    Public Sub ListToDatatable_OzelliklerSutunOlur()
        Dim liste As New List(Of Calculate.Toplamlar.DovValues) From {
            New Calculate.Toplamlar.DovValues With {.DovKod = "USD", .DovKur = 42.5D, .Miktar = 2, .DovFiyat = 10}}
        Dim dt = co.ListToDatatable(liste)
        ' Columns follow the type's property order, not the order the initializer sets them. An
        ' empty list still gives a table, with no rows.
        Assert.Equal(New String() {"Miktar", "DovFiyat", "DovKur", "DovKod"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal("USD", dt.Rows(0)("DovKod"))
        Assert.Equal(0, co.ListToDatatable(New List(Of Calculate.Toplamlar.DovValues)).Rows.Count)
    End Sub

    <Fact>
    Public Sub ImageToData_DosyaninBaytlari()
        Dim dosya = System.IO.Path.Combine(GeciciKlasor(), "resim.png")
        Dim baytlar As Byte() = {137, 80, 78, 71, 1, 2, 3}
        System.IO.File.WriteAllBytes(dosya, baytlar)
        ' ImageToData returns the file's bytes unchanged, as a Byte array.
        Assert.Equal(baytlar, CType(co.ImageToData(dosya), Byte()))
    End Sub

End Class
