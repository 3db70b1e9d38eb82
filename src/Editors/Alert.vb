' Pops up a DevExpress alert in the bottom right corner. The alert's tag carries a reference
' string from the caller, and clicking the alert parses that string and closes the popup.
Imports DevExpress.XtraBars.Alerter

Namespace Editors
Public Class Alert

    Sub New()

    End Sub
    Sub alert(ByVal baslik As String, ByVal metin As String, ByVal resim As Image, ByVal RefNo As String, ByVal Form As Object)
        Try
            ' The third argument is the hot-tracked link text, and RefNo becomes the alert's Tag,
            ' which AlertClick later splits.
            Dim alertInfo As New AlertInfo(baslik, metin, "Detaylı Bilgi İçin Tıklayınız ...", resim, RefNo)
            Dim MyAlerter As New AlertControl

            MyAlerter.AppearanceText.Options.UseBackColor = False

            MyAlerter.FormShowingEffect = DevExpress.XtraBars.Alerter.AlertFormShowingEffect.MoveVertical
            ' The delay is in milliseconds, so 300000 keeps the popup on screen for about five
            ' minutes unless it is pinned.
            MyAlerter.AutoFormDelay = 300000
            MyAlerter.AllowHtmlText = False
            MyAlerter.AutoHeight = True
            MyAlerter.FormLocation = AlertFormLocation.BottomRight
            MyAlerter.LookAndFeel.UseDefaultLookAndFeel = False
            MyAlerter.ShowPinButton = True
            AddHandler MyAlerter.AlertClick, AddressOf AlertClick
            MyAlerter.Show(Form, alertInfo)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub AlertClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Alerter.AlertClickEventArgs)

        Try
            ' The tag needs at least five '*'-separated parts, with parts 0, 1, 3 and 4 numeric.
            ' If it has fewer parts or a non-numeric one, the error is swallowed and the alert
            ' stays open.
            Dim p_Array() As String = e.Info.Tag.ToString.Split("*")
            Dim P1 As Integer = p_Array(0).ToString
            Dim P2 As Integer = p_Array(1).ToString
            Dim P3 As String = p_Array(2).ToString
            Dim P4 As Integer = p_Array(3).ToString
            Dim P5 As Integer = p_Array(4).ToString
            e.AlertForm.Close()
        Catch
        End Try
    End Sub
End Class
End Namespace
