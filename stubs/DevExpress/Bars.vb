' Stand-in for the DevExpress WinForms suite (DevExpress.XtraBars: bar manager, bars, items and pop-up
' menus), which can't be had here: bars are tool strips on the manager's form, a pop-up menu is a small
' form, and a click on an item raises its ItemClick.
Imports DevExpress.Utils

Namespace DevExpress.XtraBars
    Public Enum BarItemVisibility
        Always
        Never
        OnlyInCustomizing
        OnlyInRuntime
    End Enum

    Public Enum BarItemLinkAlignment
        [Default]
        Left
        Right
    End Enum

    Public Enum BarStaticItemSize
        None
        Content
        Spring
    End Enum

    Public Enum BarItemPaintStyle
        Standard
        Caption
        CaptionGlyph
        CaptionInMenu
    End Enum

    Public Enum CheckBoxVisibility
        None
        BeforeText
        AfterText
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub
    End Class
    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class BarItemImageOptions
        Public Property Image As Image
    End Class

    Public Class BarItemAppearance
        Public ReadOnly Property Normal As New AppearanceObject
    End Class

    Public MustInherit Class BarItem
        Inherits Component
        Friend ReadOnly Gorunumler As New List(Of ToolStripItem)
        Private _caption As String = ""

        Public Property Manager As BarManager
        Public Property Hint As String = ""
        Public Property Tag As Object
        ''' <summary>
        ''' Visibility is only stored in this stub: Olustur and the pop-up menu show the item
        ''' whatever its value, unlike DevExpress, where Never hides the item's links.
        ''' </summary>
        Public Property Visibility As BarItemVisibility = BarItemVisibility.Always
        Public Property Alignment As BarItemLinkAlignment = BarItemLinkAlignment.Default
        Public ReadOnly Property ImageOptions As New BarItemImageOptions
        Public ReadOnly Property ItemAppearance As New BarItemAppearance
        Public ReadOnly Property Links As New List(Of BarItemLink)
        Public Event ItemClick As ItemClickEventHandler

        Protected Sub New(manager As BarManager)
            Me.Manager = manager
            If manager IsNot Nothing Then manager.Items.Add(Me)
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                For Each g In Gorunumler
                    g.Text = _caption
                Next
            End Set
        End Property

        ''' <summary>What a click on the item does: raises ItemClick.</summary>
        Public Overridable Sub PerformClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, Links.FirstOrDefault()))
        End Sub

        Friend Overridable Function Olustur() As ToolStripItem
            Dim b As New ToolStripButton(Caption, ImageOptions.Image)
            AddHandler b.Click, Sub() PerformClick()
            Return Kaydet(b)
        End Function

        Protected Function Kaydet(g As ToolStripItem) As ToolStripItem
            ' Hint and Alignment are copied when the tool strip item is built, so later changes
            ' don't reach items already shown in this stub, unlike DevExpress, which applies them
            ' to existing links.
            g.ToolTipText = Hint
            g.Alignment = If(Alignment = BarItemLinkAlignment.Right, ToolStripItemAlignment.Right, ToolStripItemAlignment.Left)
            Gorunumler.Add(g)
            Return g
        End Function
    End Class

    Public Class BarButtonItem
        Inherits BarItem
        Public Sub New()
            MyBase.New(Nothing)
        End Sub
        Public Sub New(manager As BarManager, caption As String)
            MyBase.New(manager)
            Me.Caption = caption
        End Sub
    End Class

    ''' <summary>A check item: a click toggles Checked (a checked item stays checked when AllowAllUp is off), then raises ItemClick.</summary>
    Public Class BarCheckItem
        Inherits BarItem
        Private _checked As Boolean
        Public Property CheckBoxVisibility As CheckBoxVisibility = CheckBoxVisibility.None
        Public Property AllowAllUp As Boolean = True

        Public Sub New(manager As BarManager, checked As Boolean)
            MyBase.New(manager)
            _checked = checked
        End Sub

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                For Each g In Gorunumler.OfType(Of ToolStripButton)()
                    g.Checked = value
                Next
                For Each g In Gorunumler.OfType(Of ToolStripMenuItem)()
                    g.Checked = value
                Next
            End Set
        End Property

        Public Overrides Sub PerformClick()
            If AllowAllUp OrElse Not Checked Then Checked = Not Checked
            MyBase.PerformClick()
        End Sub

        Friend Overrides Function Olustur() As ToolStripItem
            Dim g = MyBase.Olustur()
            CType(g, ToolStripButton).Checked = Checked
            Return g
        End Function
    End Class

    ''' <summary>A drop-down item whose links are its sub-items.</summary>
    Public Class BarSubItem
        Inherits BarItem
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection(Nothing)
        Public Sub New(manager As BarManager, caption As String)
            MyBase.New(manager)
            Me.Caption = caption
        End Sub

        Public Function AddItem(item As BarItem) As BarItemLink
            Dim link = ItemLinks.Add(item)
            For Each g In Gorunumler.OfType(Of ToolStripDropDownItem)()
                g.DropDownItems.Add(item.Olustur())
            Next
            Return link
        End Function

        Friend Overrides Function Olustur() As ToolStripItem
            Dim d As New ToolStripDropDownButton(Caption, ImageOptions.Image)
            For Each l In ItemLinks
                d.DropDownItems.Add(l.Item.Olustur())
            Next
            Return Kaydet(d)
        End Function
    End Class

    Public Class BarStaticItem
        Inherits BarItem
        ''' <summary>
        ''' AutoSize is not read here: the label always sizes to its text, unlike DevExpress, where
        ''' Spring stretches the item over the bar's free space.
        ''' </summary>
        Public Property AutoSize As BarStaticItemSize = BarStaticItemSize.Content
        Public Sub New()
            MyBase.New(Nothing)
        End Sub
        Friend Overrides Function Olustur() As ToolStripItem
            Return Kaydet(New ToolStripLabel(Caption, ImageOptions.Image))
        End Function
    End Class

    Public Class BarItemLink
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Bar As Bar
        ''' <summary>
        ''' BeginGroup is only stored in this stub, which draws no separator before the link, unlike
        ''' DevExpress, which starts a new group there.
        ''' </summary>
        Public Property BeginGroup As Boolean
        Public Property UserPaintStyle As BarItemPaintStyle = BarItemPaintStyle.Standard
        Friend Sub New(item As BarItem, bar As Bar)
            Me.Item = item
            Me.Bar = bar
        End Sub
    End Class

    Public Class BarItemLinkCollection
        Inherits System.Collections.ObjectModel.Collection(Of BarItemLink)
        Private ReadOnly bar As Bar
        Public Sub New(bar As Bar)
            Me.bar = bar
        End Sub
        Public Overloads Function Add(item As BarItem) As BarItemLink
            Dim link As New BarItemLink(item, bar)
            MyBase.Add(link)
            item.Links.Add(link)
            Return link
        End Function
    End Class

    Public Class LinkPersistInfo
        Public Property Item As BarItem
        Public Property BeginGroup As Boolean
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
    End Class

    Public Class OptionsBar
        ''' <summary>
        ''' UseWholeRow is not read here: each bar's tool strip is docked to the top, so it spans
        ''' the form's width whatever the value, whereas in DevExpress only a bar with UseWholeRow
        ''' set stretches across its row.
        ''' </summary>
        Public Property UseWholeRow As Boolean
    End Class

    ''' <summary>A bar of the manager's form: a tool strip holding the bar's item links.</summary>
    Public Class Bar
        Public Property Manager As BarManager
        Public Property BarName As String = ""
        Public Property Text As String = ""
        Public ReadOnly Property ItemLinks As BarItemLinkCollection
        ''' <summary>
        ''' Entries added to LinksPersistInfo never become links or tool strip items in this stub,
        ''' while in DevExpress a bar builds its links from this list when its initialization ends.
        ''' </summary>
        Public ReadOnly Property LinksPersistInfo As New List(Of LinkPersistInfo)
        Public ReadOnly Property OptionsBar As New OptionsBar
        Friend Serit As ToolStrip

        Public Sub New()
            ItemLinks = New BarItemLinkCollection(Me)
        End Sub

        Public Sub New(manager As BarManager, name As String)
            Me.New()
            BarName = name
            Text = name
            Me.Manager = manager
            manager.Bars.Add(Me)
            manager.SeritKur(Me)
        End Sub

        Public Function AddItem(item As BarItem) As BarItemLink
            Dim link = ItemLinks.Add(item)
            If Serit IsNot Nothing Then Serit.Items.Add(item.Olustur())
            Return link
        End Function
    End Class

    Public Class BarItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of BarItem)
    End Class

    Public Class BarManager
        Inherits Component
        Private _form As Control
        Public ReadOnly Property Bars As New List(Of Bar)
        Public ReadOnly Property Items As New BarItemCollection

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>The form the bars are shown on.</summary>
        Public Property Form As Control
            Get
                Return _form
            End Get
            Set(value As Control)
                _form = value
                For Each b In Bars
                    SeritKur(b)
                Next
            End Set
        End Property

        Friend Sub SeritKur(bar As Bar)
            If _form Is Nothing OrElse bar.Serit IsNot Nothing Then Return
            bar.Serit = New ToolStrip With {.Name = bar.BarName, .Text = bar.Text, .Dock = DockStyle.Top}
            For Each l In bar.ItemLinks
                bar.Serit.Items.Add(l.Item.Olustur())
            Next
            _form.Controls.Add(bar.Serit)
        End Sub
    End Class

    ''' <summary>A context menu; ShowPopup opens it as a small form listing its items at the given screen point.</summary>
    Public Class PopupMenu
        Inherits Component
        Public Property Manager As BarManager
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection(Nothing)

        Public Sub New(manager As BarManager)
            Me.Manager = manager
        End Sub

        Public Sub ShowPopup(point As Point)
            Dim f As New PopupMenuForm(Me) With {.Location = point}
            f.Show()
        End Sub
    End Class

    Public Class PopupMenuForm
        Inherits Form
        Public ReadOnly Property Menu As PopupMenu
        Public Sub New(menu As PopupMenu)
            Me.Menu = menu
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
            TopMost = True
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim serit As New ToolStrip With {.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow, .Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden}
            For Each l In menu.ItemLinks
                Dim item = l.Item
                Dim g As New ToolStripButton(item.Caption, item.ImageOptions.Image) With {.Tag = item}
                AddHandler g.Click, Sub()
                                        Close()
                                        item.PerformClick()
                                    End Sub
                serit.Items.Add(g)
            Next
            Controls.Add(serit)
            AddHandler Deactivate, Sub() Close()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Alerter
    Public Enum AlertFormLocation
        TopLeft
        TopRight
        BottomLeft
        BottomRight
    End Enum

    Public Enum AlertFormShowingEffect
        FadeIn
        SlideVertical
        SlideHorizontal
        MoveHorizontal
        MoveVertical
    End Enum

    Public Class AlertImageOptions
        Public Property Image As Image
        Public Property SvgImage As Utils.Svg.SvgImage
    End Class

    Public Class AlertInfo
        Public Property Caption As String
        Public Property Text As String
        Public Property HotTrackedText As String = ""
        Public Property Image As Image
        Public Property Tag As Object
        Public ReadOnly Property ImageOptions As New AlertImageOptions
        Public Sub New(caption As String, text As String)
            Me.Caption = caption
            Me.Text = text
        End Sub
        Public Sub New(caption As String, text As String, hotTrackedText As String, image As Image, tag As Object)
            Me.New(caption, text)
            Me.HotTrackedText = hotTrackedText
            Me.Image = image
            Me.Tag = tag
        End Sub
    End Class

    ''' <summary>The form an alert is shown in.</summary>
    Public Class AlertForm
        Inherits XtraEditors.HtmlContentPopup
        Public ReadOnly Property Info As AlertInfo
        Public Sub New(info As AlertInfo)
            Me.Info = info
            Text = info.Caption
        End Sub
    End Class

    Public Class AlertClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Info As AlertInfo
        Public ReadOnly Property AlertForm As AlertForm
        Public Sub New(info As AlertInfo, form As AlertForm)
            Me.Info = info
            AlertForm = form
        End Sub
    End Class
    Public Delegate Sub AlertClickEventHandler(sender As Object, e As AlertClickEventArgs)

    Public Class AlertHtmlElementMouseEventArgs
        Inherits XtraEditors.HtmlElementClickEventArgs
        Public ReadOnly Property HtmlPopup As XtraEditors.HtmlContentPopup
        Public Sub New(e As XtraEditors.HtmlElementClickEventArgs, popup As XtraEditors.HtmlContentPopup)
            MyBase.New(e.ElementId, e.ParentIds)
            HtmlPopup = popup
        End Sub
    End Class
    Public Delegate Sub AlertHtmlElementMouseEventHandler(sender As Object, e As AlertHtmlElementMouseEventArgs)

    ''' <summary>
    ''' Shows alerts in the screen corner: the caption, text and image, or the HTML template when HTML text is allowed.
    ''' An alert closes after AutoFormDelay milliseconds unless pinned.
    ''' </summary>
    Public Class AlertControl
        Inherits Component
        Public ReadOnly Property AppearanceText As New AppearanceObject
        ''' <summary>
        ''' Neither FormShowingEffect nor ShowAnimationType is applied in this stub, which shows the
        ''' alert at once, unlike DevExpress, which animates it in.
        ''' </summary>
        Public Property FormShowingEffect As AlertFormShowingEffect = AlertFormShowingEffect.FadeIn
        Public Property ShowAnimationType As AlertFormShowingEffect = AlertFormShowingEffect.FadeIn
        Public Property AutoFormDelay As Integer = 7000
        Public Property AllowHtmlText As Boolean
        Public Property AutoHeight As Boolean
        Public Property FormLocation As AlertFormLocation = AlertFormLocation.BottomRight
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel
        Public Property ShowPinButton As Boolean = True
        Public Property AlwaysShowOnMainDisplay As Boolean
        Public Property ShowToolTips As Boolean = True
        Public Property HtmlImages As Object
        Public ReadOnly Property HtmlTemplate As New Utils.Html.HtmlTemplate
        Public Event AlertClick As AlertClickEventHandler
        Public Event HtmlElementMouseClick As AlertHtmlElementMouseEventHandler

        Public Sub Show(owner As Object, info As AlertInfo)
            Dim f As New AlertForm(info) With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .ShowInTaskbar = False, .TopMost = True,
                                              .StartPosition = FormStartPosition.Manual, .Size = New Size(320, 180)}
            If AllowHtmlText AndAlso HtmlTemplate.Template <> "" Then
                Dim icerik As New XtraEditors.HtmlContentControl With {.Dock = DockStyle.Fill}
                icerik.HtmlTemplate.Styles = HtmlTemplate.Styles
                icerik.HtmlTemplate.Template = HtmlTemplate.Template
                AddHandler icerik.ElementClick, Sub(s, e) RaiseEvent HtmlElementMouseClick(Me, New AlertHtmlElementMouseEventArgs(e, f))
                f.Controls.Add(icerik)
            Else
                Dim yerlesim As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
                If info.Image IsNot Nothing Then yerlesim.Controls.Add(New PictureBox With {.Image = info.Image, .SizeMode = PictureBoxSizeMode.AutoSize})
                yerlesim.Controls.Add(New Label With {.Text = info.Caption, .AutoSize = True, .Font = New Font(Control.DefaultFont, FontStyle.Bold)})
                yerlesim.Controls.Add(New Label With {.Text = info.Text, .AutoSize = True, .MaximumSize = New Size(300, 0)})
                If info.HotTrackedText <> "" Then yerlesim.Controls.Add(New LinkLabel With {.Text = info.HotTrackedText, .AutoSize = True})
                For Each c As Control In yerlesim.Controls
                    AddHandler c.Click, Sub() RaiseEvent AlertClick(Me, New AlertClickEventArgs(info, f))
                Next
                f.Controls.Add(yerlesim)
            End If
            If ShowPinButton Then
                Dim igne As New CheckBox With {.Text = "Pin", .Dock = DockStyle.Bottom}
                AddHandler igne.CheckedChanged, Sub() f.Pinned = igne.Checked
                f.Controls.Add(igne)
            End If
            Dim alan = Screen.PrimaryScreen.WorkingArea
            f.Location = New Point(If(FormLocation = AlertFormLocation.BottomRight OrElse FormLocation = AlertFormLocation.TopRight, alan.Right - f.Width, alan.Left),
                                   If(FormLocation = AlertFormLocation.BottomRight OrElse FormLocation = AlertFormLocation.BottomLeft, alan.Bottom - f.Height, alan.Top))
            Dim sayac As New Timer With {.Interval = Math.Max(1, AutoFormDelay)}
            AddHandler sayac.Tick, Sub()
                                       If f.Pinned Then Return
                                       sayac.Dispose()
                                       f.Close()
                                   End Sub
            AddHandler f.FormClosed, Sub() sayac.Dispose()
            f.Show(TryCast(owner, IWin32Window))
            sayac.Start()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.ToastNotifications
    Public Enum ToastNotificationTemplate
        ImageAndText01
        ImageAndText02
        Text01
        Text02
    End Enum

    Public Enum ToastNotificationSound
        [Default]
        IM
        SMS
        Reminder
        Mail
    End Enum

    Public Class ToastNotification
        Public Property ID As Object
        Public Property Header As String = ""
        Public Property Body As String = ""
        Public Property Template As ToastNotificationTemplate = ToastNotificationTemplate.Text01
        ''' <summary>
        ''' Sound is not read by this stub, which plays nothing, unlike DevExpress, which passes it
        ''' on to the Windows toast.
        ''' </summary>
        Public Property Sound As ToastNotificationSound = ToastNotificationSound.Default
        Public Property Image As Image
    End Class

    ''' <summary>The form a toast is shown in: header, body and, for image templates, the image.</summary>
    Public Class ToastForm
        Inherits Form
        Public ReadOnly Property Notification As ToastNotification
        Public Sub New(notification As ToastNotification, applicationName As String)
            Me.Notification = notification
            Text = applicationName
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            TopMost = True
            StartPosition = FormStartPosition.Manual
            Size = New Size(360, 120)
            Dim yerlesim As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            If notification.Image IsNot Nothing AndAlso notification.Template <= ToastNotificationTemplate.ImageAndText02 Then
                yerlesim.Controls.Add(New PictureBox With {.Image = notification.Image, .Size = New Size(48, 48), .SizeMode = PictureBoxSizeMode.Zoom})
            End If
            yerlesim.Controls.Add(New Label With {.Text = notification.Header, .AutoSize = True, .Font = New Font(Control.DefaultFont, FontStyle.Bold)})
            yerlesim.Controls.Add(New Label With {.Text = notification.Body, .AutoSize = True, .MaximumSize = New Size(280, 0)})
            Controls.Add(yerlesim)
            Dim alan = Screen.PrimaryScreen.WorkingArea
            Location = New Point(alan.Right - Width, alan.Bottom - Height)
        End Sub
    End Class

    Public Class ToastNotificationsManager
        Inherits Component
        ''' <summary>
        ''' ApplicationId is not read here: the toast is a WinForms form, whereas DevExpress hands
        ''' toasts to the Windows notification system, which needs an application ID.
        ''' </summary>
        Public Property ApplicationId As String = ""
        Public Property ApplicationName As String = ""
        Public ReadOnly Property Notifications As New List(Of ToastNotification)

        ''' <summary>Shows the toast for seven seconds.</summary>
        Public Sub ShowNotification(notification As ToastNotification)
            Dim f As New ToastForm(notification, ApplicationName)
            Dim sayac As New Timer With {.Interval = 7000}
            AddHandler sayac.Tick, Sub()
                                       sayac.Dispose()
                                       f.Close()
                                   End Sub
            f.Show()
            sayac.Start()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Docking
    Public Enum DockingStyle
        Float
        Top
        Bottom
        Left
        Right
        Fill
    End Enum

    Public Enum DockVisibility
        Visible
        Hidden
        ''' <summary>
        ''' AutoHide only hides the panel in this stub, since Visible is true just for the Visible
        ''' value, unlike DevExpress, where an auto-hidden panel collapses to a tab at the form's
        ''' edge.
        ''' </summary>
        AutoHide
    End Enum

    ''' <summary>A panel docked to a side of the manager's form.</summary>
    Public Class DockPanel
        Inherits Panel
        Friend Manager As DockManager
        Private _dock As DockingStyle
        Private _visibility As DockVisibility

        Public Shadows Property Dock As DockingStyle
            Get
                Return _dock
            End Get
            Set(value As DockingStyle)
                _dock = value
                MyBase.Dock = If(value = DockingStyle.Float, DockStyle.None, CType([Enum].Parse(GetType(DockStyle), value.ToString()), DockStyle))
                Manager?.Raise(NameOf(DockManager.EndDocking))
            End Set
        End Property

        Public Property Visibility As DockVisibility
            Get
                Return _visibility
            End Get
            Set(value As DockVisibility)
                _visibility = value
                Visible = value = DockVisibility.Visible
                ' This stub raises Expanded or Collapsed on every Visibility set, even when the
                ' value is unchanged, whereas DevExpress raises them when an auto-hidden panel
                ' slides out or back.
                Manager?.Raise(If(value = DockVisibility.Visible, NameOf(DockManager.Expanded), NameOf(DockManager.Collapsed)))
            End Set
        End Property

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            Manager?.Raise(NameOf(DockManager.EndSizing))
        End Sub
    End Class

    Public Class DockManager
        Inherits Component
        Public Property Form As ContainerControl
        Public ReadOnly Property Panels As New List(Of DockPanel)
        Public Event TabsPositionChanged As EventHandler
        Public Event Expanded As EventHandler
        Public Event EndDocking As EventHandler
        Public Event EndSizing As EventHandler
        Public Event Collapsed As EventHandler

        Public Function AddPanel(dock As DockingStyle) As DockPanel
            Dim p As New DockPanel With {.Name = "dockPanel" & (Panels.Count + 1).ToString(), .Size = New Size(200, 200)}
            p.Dock = dock
            p.Manager = Me
            Panels.Add(p)
            Form?.Controls.Add(p)
            Return p
        End Function

        Friend Sub Raise(name As String)
            Select Case name
                Case NameOf(Expanded) : RaiseEvent Expanded(Me, EventArgs.Empty)
                Case NameOf(Collapsed) : RaiseEvent Collapsed(Me, EventArgs.Empty)
                Case NameOf(EndDocking) : RaiseEvent EndDocking(Me, EventArgs.Empty)
                Case NameOf(EndSizing) : RaiseEvent EndSizing(Me, EventArgs.Empty)
            End Select
        End Sub

        ''' <summary>Writes each panel's dock side, size and visibility.</summary>
        Public Sub SaveLayoutToXml(xmlFile As String)
            Dim kok As New Xml.Linq.XElement("Layout", New Xml.Linq.XAttribute("Kind", "DockManager"),
                Panels.Select(Function(p) New Xml.Linq.XElement("Panel", New Xml.Linq.XAttribute("Name", p.Name), New Xml.Linq.XAttribute("Dock", p.Dock),
                    New Xml.Linq.XAttribute("Width", p.Width), New Xml.Linq.XAttribute("Height", p.Height), New Xml.Linq.XAttribute("Visibility", p.Visibility))))
            Using yazici As New System.IO.StreamWriter(xmlFile, False)
                yazici.Write(kok.ToString())
            End Using
        End Sub

        Public Sub RestoreLayoutFromXml(xmlFile As String)
            Dim kok As Xml.Linq.XElement
            Using okuyucu As New System.IO.StreamReader(xmlFile)
                kok = Xml.Linq.XElement.Parse(okuyucu.ReadToEnd())
            End Using
            For Each k In kok.Elements("Panel")
                Dim p = Panels.FirstOrDefault(Function(x) x.Name = CStr(k.Attribute("Name")))
                If p Is Nothing Then Continue For
                p.Dock = CType([Enum].Parse(GetType(DockingStyle), CStr(k.Attribute("Dock"))), DockingStyle)
                p.Size = New Size(CInt(k.Attribute("Width")), CInt(k.Attribute("Height")))
                p.Visibility = CType([Enum].Parse(GetType(DockVisibility), CStr(k.Attribute("Visibility"))), DockVisibility)
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraSplashScreen
    Public Interface IOverlaySplashScreenHandle
        Inherits IDisposable
        Sub Close()
    End Interface

    ''' <summary>A half-transparent form with a progress bar laid over a control while it is busy.</summary>
    Public Class OverlayForm
        Inherits Form
        Public ReadOnly Property Target As Control
        Public Sub New(target As Control)
            Me.Target = target
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
            Opacity = 0.6
            BackColor = Color.White
            ' The bounds are taken once, so the overlay stays where it was if the target moves or
            ' resizes, unlike DevExpress, whose overlay follows its target.
            Bounds = target.RectangleToScreen(target.ClientRectangle)
            Dim cubuk As New ProgressBar With {.Style = ProgressBarStyle.Marquee, .Width = Math.Min(200, Width), .Anchor = AnchorStyles.None}
            cubuk.Location = New Point((Width - cubuk.Width) \ 2, (Height - cubuk.Height) \ 2)
            Controls.Add(cubuk)
        End Sub
    End Class

    Public NotInheritable Class SplashScreenManager
        Private Class Tutamac
            Implements IOverlaySplashScreenHandle
            Private ReadOnly form As OverlayForm
            Public Sub New(form As OverlayForm)
                Me.form = form
            End Sub
            Public Sub Close() Implements IOverlaySplashScreenHandle.Close
                If Not form.IsDisposed Then form.Close()
            End Sub
            Public Sub Dispose() Implements IDisposable.Dispose
                Close()
            End Sub
        End Class

        Public Shared Function ShowOverlayForm(owner As Control) As IOverlaySplashScreenHandle
            Dim f As New OverlayForm(owner)
            f.Show(owner.FindForm())
            Return New Tutamac(f)
        End Function

        Public Shared Sub CloseOverlayForm(handle As IOverlaySplashScreenHandle)
            handle.Close()
        End Sub
    End Class
End Namespace
