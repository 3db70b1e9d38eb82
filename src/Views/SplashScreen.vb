' Shows a DevExpress overlay over a control supplied as Object and returns its handle. The caller
' keeps that handle and passes it to CloseProgressPanel, which ignores Nothing.
Namespace Views
Public Class SplashScreen

    Dim Obj
    Public Sub New(_obj As Object)
        Obj = _obj
    End Sub

    Public Function ShowProgressPanel() As DevExpress.XtraSplashScreen.IOverlaySplashScreenHandle
        ' CType throws here if the stored object is not a Control.
        Dim overlayHandle = DevExpress.XtraSplashScreen.SplashScreenManager.ShowOverlayForm(CType(Obj, System.Windows.Forms.Control))
        Return overlayHandle
    End Function

    ' To hide the panel
    Public Sub CloseProgressPanel(ByVal handle As DevExpress.XtraSplashScreen.IOverlaySplashScreenHandle)
        If (handle IsNot Nothing) Then
            DevExpress.XtraSplashScreen.SplashScreenManager.CloseOverlayForm(handle)
        End If
    End Sub
End Class
End Namespace
