Imports ElleVel.Obredex.Editors
Imports DevExpress.XtraBars.Alerter

Public Class AlertTests
    Implements IDisposable

    ''' <summary>
    ''' Runs after each test and closes the owner and alert forms the test left open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
    End Sub

    ''' <summary>
    ''' Shows an alert tied to a freshly shown owner form and pumps messages so the alert opens. It
    ''' checks the caption, text and tag, then raises the text label's protected OnClick by
    ''' reflection, as a click would. The caller checks IsDisposed.
    ''' </summary>
    Private Shared Function GosterVeTikla(refNo As String) As AlertForm
        Dim sahip As New Form
        sahip.Show()
        Call New Alert().alert("Yeni Sipariş", "S-12 onay bekliyor", New Bitmap(8, 8), refNo, sahip)
        Bekle(200)
        Dim f = AcikForm(Of AlertForm)()
        Assert.Equal("Yeni Sipariş", f.Info.Caption)
        Assert.Equal("S-12 onay bekliyor", f.Info.Text)
        Assert.Equal(refNo, f.Info.Tag)
        Assert.Contains(Tum(f).OfType(Of Label), Function(l) l.Text = "S-12 onay bekliyor")
        Dim metin = Tum(f).OfType(Of Label).First(Function(l) l.Text = "S-12 onay bekliyor")
        metin.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(metin, {EventArgs.Empty})
        Bekle(100)
        Return f
    End Function

    <Fact>
    Public Sub Alert_BaslikVeMetinGosterir_TiklayincaKapanir()
        ' A tag of five '*'-separated parts lets the click close the alert.
        Assert.True(GosterVeTikla("1*2*S-12*4*5").IsDisposed)
    End Sub

    <Fact>
    Public Sub Alert_EtiketBozuksaAcikKalir()
        ' A tag with no separators leaves the alert open after the click.
        Assert.False(GosterVeTikla("S-12").IsDisposed)
    End Sub

End Class
