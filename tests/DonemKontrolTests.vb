Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Params

''' <summary>
''' The period dates and flags in ParamList.Cari are shared static state. The constructor sets 2026
''' as the period before each test, and Dispose sets both dates back to 1900.
''' </summary>
Public Class DonemKontrolTests
    Implements IDisposable

    Public Sub New()
        TurkceKultur()
        ParamList.Cari.GDonemBasTar = New Date(2026, 1, 1)
        ParamList.Cari.GDonemBitTar = New Date(2026, 12, 31)
        ' With flag 0 on both ends, a date outside the period is refused and a message box is
        ' shown.
        ParamList.Cari.GDonemBasFlag = 0
        ParamList.Cari.GDonemBitFlag = 0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
        ParamList.Cari.GDonemBasTar = New Date(1900, 1, 1)
        ParamList.Cari.GDonemBitTar = New Date(1900, 1, 1)
    End Sub

    <Fact>
    Public Sub DonemIcindekiTarihGecer()
        ' A date inside the period returns True and opens no box.
        Assert.True(Controls.DonemKontrol(New Date(2026, 6, 15), Moduller.Cari))
        Assert.Empty(Application.OpenForms.OfType(Of DevExpress.XtraEditors.XtraMessageBoxForm))
    End Sub

    <Fact>
    Public Sub BaslangictanOnce_EngelVeyaSoru()
        Dim metinler As New List(Of String)
        ' The answer is queued before the call because the box is modal and the call waits on it.
        ' The answered texts collect in order, so index 0 holds this block message.
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        Assert.False(Controls.DonemKontrol(New Date(2025, 12, 31), Moduller.Cari))
        Assert.StartsWith("Dönem Başlangıç Tarihinden (" & New Date(2026, 1, 1).ToShortDateString() & ") Önceye Fiş Kayıt Edilemez", metinler(0))

        ' Flag 2 turns the block into a question: OK lets the date through and Cancel refuses it.
        ' Indexes 1 and 2 hold those two questions.
        ParamList.Cari.GDonemBasFlag = 2
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        Assert.True(Controls.DonemKontrol(New Date(2025, 12, 31), Moduller.Cari))
        Cevapla(MesajKutusu(DialogResult.Cancel, metinler))
        Assert.False(Controls.DonemKontrol(New Date(2025, 12, 31), Moduller.Cari))
        Assert.Contains("Önceye Fiş Kayıt Etmek İstediğinizde Emin Misiniz", metinler(2))
        ' Any other flag lets the date through without a question.
        ParamList.Cari.GDonemBasFlag = 1
        Assert.True(Controls.DonemKontrol(New Date(2025, 12, 31), Moduller.Cari))
    End Sub

    <Fact>
    Public Sub BitistenSonra_EngelVeyaSoru()
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        ' The end of the period follows the same rule: 2027-01-05 is after 2026-12-31, so flag 0
        ' blocks it.
        Assert.False(Controls.DonemKontrol(New Date(2027, 1, 5), Moduller.Cari))
        Assert.StartsWith("Dönem Bitiş Tarihinden (" & New Date(2026, 12, 31).ToShortDateString() & ") Sonraya Fiş Kayıt Edilemez", metinler(0))
        ParamList.Cari.GDonemBitFlag = 2
        ' With flag 2, a Cancel answer still refuses the date.
        Cevapla(MesajKutusu(DialogResult.Cancel, metinler))
        Assert.False(Controls.DonemKontrol(New Date(2027, 1, 5), Moduller.Cari))
        Assert.Contains("Sonraya Fiş Kayıt Etmek", metinler(1))
    End Sub

    <Fact>
    Public Sub BitisKontrolu_BaslangicAcikkenDeCalisir()
        ' A period with no start (1900) but an end still blocks dates after the end.
        ParamList.Cari.GDonemBasTar = New Date(1900, 1, 1)
        ' OK answers the end-side block box, which still opens.
        Cevapla(MesajKutusu(DialogResult.OK))
        Assert.False(Controls.DonemKontrol(New Date(2027, 1, 5), Moduller.Cari))
        ' With no end (1900) either, every date passes.
        ParamList.Cari.GDonemBitTar = New Date(1900, 1, 1)
        Assert.True(Controls.DonemKontrol(New Date(2027, 1, 5), Moduller.Cari))
    End Sub

End Class
