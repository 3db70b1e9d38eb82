Imports ElleVel.Obredex.Views
Imports DevExpress.XtraSplashScreen

Public Class SplashScreenTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
    End Sub

    <Fact>
    Public Sub ProgressPanel_KontroluOrterVeKapanir()
        Dim f As New Form With {.Size = New Size(400, 300)}
        Dim panel As New Panel With {.Bounds = New Rectangle(20, 20, 200, 120)}
        f.Controls.Add(panel)
        f.Show()
        Dim s As New SplashScreen(panel)
        ' The returned handle is what CloseProgressPanel takes to close that overlay.
        Dim tutamac = s.ShowProgressPanel()
        Bekle(100)
        Dim ortu = AcikForm(Of OverlayForm)()
        Assert.Same(panel, ortu.Target)
        ' The overlay covers the panel's client area, in screen coordinates.
        Assert.Equal(panel.RectangleToScreen(panel.ClientRectangle), ortu.Bounds)
        s.CloseProgressPanel(tutamac)
        Bekle(100)
        Assert.True(ortu.IsDisposed)
        ' Closing again with Nothing must not throw.
        s.CloseProgressPanel(Nothing)
    End Sub

End Class
