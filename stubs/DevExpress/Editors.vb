' Stand-in for the DevExpress WinForms suite (DevExpress.XtraEditors and its Repository, Controls, Mask and
' Container namespaces), which can't be had here: real Windows Forms controls and dialogs with only the
' members the library calls.
Imports System.Text.RegularExpressions
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Class XtraForm
        Inherits Form
    End Class

    Public NotInheritable Class XtraMessageBox
        ''' <summary>Shows a modal message form and returns the button the user pressed.</summary>
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Using f As New XtraMessageBoxForm(text, caption, buttons, icon)
                Return f.ShowDialog()
            End Using
        End Function
    End Class

    ''' <summary>The form XtraMessageBox shows: the text, and one button per answer.</summary>
    Public Class XtraMessageBoxForm
        Inherits XtraForm

        Public ReadOnly Property MessageText As String
        Public ReadOnly Property MessageIcon As MessageBoxIcon

        Public Sub New(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon)
            Me.Text = If(caption, "")
            MessageText = If(text, "")
            MessageIcon = icon
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MinimizeBox = False
            MaximizeBox = False
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim yerlesim As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(12)}
            yerlesim.Controls.Add(New Label With {.Text = MessageText, .AutoSize = True, .MaximumSize = New Size(480, 0)})
            Dim dugmeler As New FlowLayoutPanel With {.AutoSize = True}
            Dim yanitlar = Cevaplar(buttons)
            For Each c In yanitlar
                dugmeler.Controls.Add(New Button With {.Text = c.ToString(), .Name = c.ToString(), .DialogResult = c})
            Next
            yerlesim.Controls.Add(dugmeler)
            Controls.Add(yerlesim)
            AcceptButton = CType(dugmeler.Controls(0), Button)
            If yanitlar.Length > 1 Then CancelButton = CType(dugmeler.Controls(yanitlar.Length - 1), Button)
        End Sub

        Private Shared Function Cevaplar(buttons As MessageBoxButtons) As DialogResult()
            Select Case buttons
                Case MessageBoxButtons.OKCancel : Return {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : Return {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.YesNoCancel : Return {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MessageBoxButtons.RetryCancel : Return {DialogResult.Retry, DialogResult.Cancel}
                Case MessageBoxButtons.AbortRetryIgnore : Return {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case Else : Return {DialogResult.OK}
            End Select
        End Function
    End Class

    Public Class HtmlElementClickEventArgs
        Inherits EventArgs
        ''' <summary>Id of the clicked element itself, or Nothing.</summary>
        Public ReadOnly Property ElementId As String
        Friend ReadOnly Property ParentIds As String()
        Public Sub New(elementId As String, parentIds As String())
            Me.ElementId = elementId
            Me.ParentIds = parentIds
        End Sub
        Public Function ParentHasId(id As String) As Boolean
            Return ParentIds.Contains(id)
        End Function
    End Class

    ''' <summary>
    ''' Shows an HTML template as a column of labels: each text run of the template is a label, an img a picture box.
    ''' A click on a label raises ElementClick with the id of its element and the ids of the elements around it.
    ''' </summary>
    Public Class HtmlContentControl
        Inherits FlowLayoutPanel
        Public ReadOnly Property HtmlTemplate As New Utils.Html.HtmlTemplate
        Public Event ElementClick As EventHandler(Of HtmlElementClickEventArgs)

        Private Shared ReadOnly parca As New Regex("<(/?)([a-zA-Z0-9]+)([^>]*?)(/?)>|([^<]+)")
        Private Shared ReadOnly kimlik As New Regex("\bid\s*=\s*['""]([^'""]*)['""]")
        Private Shared ReadOnly kaynak As New Regex("\bsrc\s*=\s*['""]([^'""]*)['""]")

        Public Sub New()
            FlowDirection = FlowDirection.TopDown
            WrapContents = False
            AutoScroll = True
            AddHandler HtmlTemplate.Changed, Sub() Ciz()
        End Sub

        Private Sub Ciz()
            Controls.Clear()
            Dim yigin As New List(Of String)
            For Each m As Match In parca.Matches(HtmlTemplate.Template)
                If m.Groups(5).Success Then
                    Dim metin = System.Net.WebUtility.HtmlDecode(m.Groups(5).Value).Trim()
                    If metin = "" Then Continue For
                    Dim etiket As New Label With {.Text = metin, .AutoSize = True, .Tag = yigin.ToArray()}
                    AddHandler etiket.Click, AddressOf EtiketTiklandi
                    Controls.Add(etiket)
                ElseIf m.Groups(2).Value.ToLowerInvariant() = "img" Then
                    Controls.Add(New PictureBox With {.Size = New Size(64, 64), .Tag = kaynak.Match(m.Groups(3).Value).Groups(1).Value})
                ElseIf m.Groups(1).Value = "/" Then
                    If yigin.Count > 0 Then yigin.RemoveAt(yigin.Count - 1)
                ElseIf m.Groups(4).Value = "" AndAlso m.Groups(2).Value.ToLowerInvariant() <> "br" Then
                    Dim id = kimlik.Match(m.Groups(3).Value)
                    yigin.Add(If(id.Success, id.Groups(1).Value, Nothing))
                End If
            Next
        End Sub

        Private Sub EtiketTiklandi(sender As Object, e As EventArgs)
            Dim ids = CType(CType(sender, Control).Tag, String())
            Dim kendi = If(ids.Length > 0, ids(ids.Length - 1), Nothing)
            RaiseEvent ElementClick(Me, New HtmlElementClickEventArgs(kendi, ids.Take(Math.Max(0, ids.Length - 1)).Where(Function(i) i IsNot Nothing).ToArray()))
        End Sub
    End Class

    ''' <summary>A pop-up form that shows HTML content; a pinned pop-up is not closed by its timer.</summary>
    Public Class HtmlContentPopup
        Inherits XtraForm
        Public Property Pinned As Boolean
    End Class

    ''' <summary>An editor: a text box showing EditValue as its Properties format it.</summary>
    Public MustInherit Class BaseEdit
        Inherits Control
        Protected ReadOnly Kutu As New TextBox With {.Dock = DockStyle.Fill}
        Private _editValue As Object
        Private bagli As Boolean
        Public Event EditValueChanged As EventHandler

        Protected Sub New()
            Controls.Add(Kutu)
            Height = Kutu.PreferredHeight
            AddHandler Kutu.Leave, Sub() If Kutu.Text <> GosterilenMetin() Then EditValue = Cozumle(Kutu.Text)
        End Sub

        Public MustOverride ReadOnly Property PropertiesBase As RepositoryItem

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value
                ' The derived editor's Properties exist by the first value; from then on a change
                ' of their format or mask redraws the text, as the real control does.
                If Not bagli Then
                    AddHandler PropertiesBase.PropertiesChanged, Sub() Kutu.Text = GosterilenMetin()
                    bagli = True
                End If
                Kutu.Text = GosterilenMetin()
                ' This stub raises the event on every assignment, even of an equal value, whereas
                ' DevExpress BaseEdit raises EditValueChanged only when the new value differs from
                ' the old one.
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The text the editor shows for EditValue.</summary>
        Public Overrides Property Text As String
            Get
                Return Kutu.Text
            End Get
            Set(value As String)
                EditValue = Cozumle(value)
            End Set
        End Property

        Protected Overridable Function GosterilenMetin() As String
            Return PropertiesBase.GetDisplayText(_editValue)
        End Function

        Protected Overridable Function Cozumle(metin As String) As Object
            Return metin
        End Function
    End Class

    Public Class CalcEdit
        Inherits BaseEdit
        Public ReadOnly Property Properties As New RepositoryItemCalcEdit
        Public Sub New()
            EditValue = 0D
        End Sub
        Public Overrides ReadOnly Property PropertiesBase As RepositoryItem
            Get
                Return Properties
            End Get
        End Property
        Public Property Value As Decimal
            Get
                Return If(EditValue Is Nothing OrElse IsDBNull(EditValue), 0D, CDec(EditValue))
            End Get
            Set(value As Decimal)
                EditValue = Math.Round(value, 28)
            End Set
        End Property
        Protected Overrides Function Cozumle(metin As String) As Object
            Return If(IsNumeric(metin), CDec(metin), 0D)
        End Function
    End Class

    ''' <summary>Shows the DisplayMember of the DataSource row whose ValueMember equals EditValue; ShowPopup lists the rows.</summary>
    Public Class LookUpEdit
        Inherits BaseEdit
        Public ReadOnly Property Properties As New RepositoryItemLookUpEdit
        Private acilir As ToolStripDropDown

        Public Overrides ReadOnly Property PropertiesBase As RepositoryItem
            Get
                Return Properties
            End Get
        End Property

        Public ReadOnly Property IsPopupOpen As Boolean
            Get
                Return acilir IsNot Nothing AndAlso acilir.Visible
            End Get
        End Property

        ''' <summary>Opens the drop-down: one line per data source row with the shown columns; choosing a line sets EditValue.</summary>
        Public Sub ShowPopup()
            Dim liste As New ListView With {.View = View.Details, .FullRowSelect = True, .Size = New Size(Math.Max(Width, 240), 160)}
            Dim sutunlar = Properties.ShownColumns()
            For Each c In sutunlar
                liste.Columns.Add(If(c.Caption, c.FieldName), 100)
            Next
            For i = 0 To Properties.GetDataSourceRowCount() - 1
                Dim satir = i
                Dim oge As New ListViewItem(sutunlar.Select(Function(c) ShownTableText(Properties.GetDataSourceValue(c.FieldName, satir))).ToArray()) With {.Tag = satir}
                liste.Items.Add(oge)
            Next
            AddHandler liste.ItemActivate, Sub()
                                               EditValue = Properties.GetDataSourceValue(Properties.ValueMember, CInt(liste.SelectedItems(0).Tag))
                                               acilir.Close()
                                           End Sub
            acilir = New ToolStripDropDown()
            acilir.Items.Add(New ToolStripControlHost(liste))
            acilir.Show(Me, New Point(0, Height))
        End Sub

        Public Sub ClosePopup()
            If acilir IsNot Nothing Then acilir.Close()
        End Sub

        Private Shared Function ShownTableText(v As Object) As String
            Return Internal.ShownTable.Text(v)
        End Function
    End Class

    Public Class ImageComboBoxEdit
        Inherits BaseEdit
        Public ReadOnly Property Properties As New RepositoryItemImageComboBox
        Public Overrides ReadOnly Property PropertiesBase As RepositoryItem
            Get
                Return Properties
            End Get
        End Property
    End Class

    ''' <summary>Two panels with a movable splitter; the splitter position is kept in the layout file.</summary>
    Public Class SplitContainerControl
        Inherits Control
        Private ReadOnly ayirici As New SplitContainer With {.Dock = DockStyle.Fill}
        Public Event SplitterMoving As SplitterCancelEventHandler
        Public Event SplitterPositionChanged As EventHandler

        Public Sub New()
            Size = New Size(400, 300)
            Controls.Add(ayirici)
            AddHandler ayirici.SplitterMoving, Sub(s, e) RaiseEvent SplitterMoving(Me, e)
            AddHandler ayirici.SplitterMoved, Sub(s, e) RaiseEvent SplitterPositionChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Panel1 As Panel
            Get
                Return ayirici.Panel1
            End Get
        End Property
        Public ReadOnly Property Panel2 As Panel
            Get
                Return ayirici.Panel2
            End Get
        End Property

        Public Property SplitterPosition As Integer
            Get
                Return ayirici.SplitterDistance
            End Get
            Set(value As Integer)
                If value = ayirici.SplitterDistance Then Return
                ayirici.SplitterDistance = value
                RaiseEvent SplitterPositionChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub SaveLayoutToXml(xmlFile As String)
            Internal.LayoutXml.Save(xmlFile, "SplitContainerControl", {}, New Dictionary(Of String, String) From {{"SplitterPosition", SplitterPosition.ToString()}})
        End Sub

        Public Sub RestoreLayoutFromXml(xmlFile As String)
            Dim kok = Internal.LayoutXml.Restore(xmlFile, New Internal.LayoutColumnCollection(Of XtraGrid.Columns.GridColumn))
            SplitterPosition = CInt(kok.Attribute("SplitterPosition"))
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Container
    ''' <summary>A control that hosts in-place editors; EditorKeyDown is raised for keys pressed in an active editor.</summary>
    Public Class EditorContainer
        Inherits Control
        Public Event EditorKeyDown As KeyEventHandler
        Protected Friend Sub OnEditorKeyDown(e As KeyEventArgs)
            RaiseEvent EditorKeyDown(Me, e)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Mask
    Public Enum MaskType
        None
        Numeric
        DateTime
        RegEx
        Simple
    End Enum

    Public Class MaskProperties
        Private _editMask As String = ""
        Private _maskType As MaskType = MaskType.None
        Private _useMaskAsDisplayFormat As Boolean
        ''' <summary>Raised when the mask changes, so an editor showing it redraws.</summary>
        Friend Event Changed As EventHandler

        Public Property EditMask As String
            Get
                Return _editMask
            End Get
            Set(value As String)
                _editMask = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property MaskType As MaskType
            Get
                Return _maskType
            End Get
            Set(value As MaskType)
                _maskType = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property UseMaskAsDisplayFormat As Boolean
            Get
                Return _useMaskAsDisplayFormat
            End Get
            Set(value As Boolean)
                _useMaskAsDisplayFormat = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class MaskSettings
        Private ReadOnly degerler As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Event Changed As EventHandler
        Public Sub [Set](name As String, value As Object)
            degerler(name) = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Public Function [Get](name As String) As Object
            Dim v As Object = Nothing
            degerler.TryGetValue(name, v)
            Return v
        End Function
        ''' <summary>Gives the editor a numeric mask with the expression that configure sets.</summary>
        Public Sub Configure(Of T As {DevExpress.Data.Mask.Internal.MaskSettings.Numeric, New})(configure As Action(Of T))
            Dim ayar As New T
            configure(ayar)
            [Set]("mask", ayar.MaskExpression)
        End Sub
    End Class
End Namespace

Namespace DevExpress.Data.Mask.Internal
    Public Class MaskSettings
        Public Class Numeric
            Public Property MaskExpression As String
        End Class
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Ellipsis
        Combo
        Glyph
        Close
    End Enum

    Public Class EditorButtonImageOptions
        Public Property Image As Image
    End Class

    Public Class EditorButton
        Public Property Kind As ButtonPredefines
        Public Property Caption As String
        Public Property Width As Integer
        Public Property Enabled As Boolean
        Public Property Visible As Boolean
        Public Property IsLeft As Boolean
        Public Property ImageOptions As EditorButtonImageOptions
        Public Property Shortcut As KeyShortcut
        Public Property ToolTip As String
        Public Property Tag As Object

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
            Enabled = True
            Visible = True
            Width = -1
            ImageOptions = New EditorButtonImageOptions
        End Sub

        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageOptions As EditorButtonImageOptions, shortcut As KeyShortcut, appearance As AppearanceObject, appearanceHovered As AppearanceObject,
                       appearancePressed As AppearanceObject, appearanceDisabled As AppearanceObject, toolTip As String, tag As Object, superTip As Object,
                       toolTipAnchor As ToolTipAnchor)
            Me.Kind = kind
            Me.Caption = caption
            Me.Width = width
            Me.Enabled = enabled
            Me.Visible = visible
            Me.IsLeft = isLeft
            Me.ImageOptions = imageOptions
            Me.Shortcut = shortcut
            Me.ToolTip = toolTip
            Me.Tag = tag
        End Sub
    End Class

    Public Class EditorButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)
        Public Sub AddRange(buttons As EditorButton())
            For Each b In buttons
                Add(b)
            Next
        End Sub
    End Class

    Public Class LookUpColumnInfo
        Public Property FieldName As String = ""
        Public Property Caption As String
        Public Property Width As Integer
        Public Property Visible As Boolean = True
        Public Sub New()
        End Sub
        Public Sub New(fieldName As String)
            Me.FieldName = fieldName
        End Sub
        Public Sub New(fieldName As String, width As Integer, caption As String)
            Me.FieldName = fieldName
            Me.Width = width
            Me.Caption = caption
        End Sub
        Public Sub New(fieldName As String, caption As String)
            Me.FieldName = fieldName
            Me.Caption = caption
        End Sub
    End Class

    Public Class LookUpColumnInfoCollection
        Inherits System.Collections.ObjectModel.Collection(Of LookUpColumnInfo)
    End Class

    Public Class ImageComboBoxItem
        Public Property Description As String = ""
        Public Property Value As Object
        Public Property ImageIndex As Integer = -1
        Public Sub New()
        End Sub
        Public Sub New(description As String, value As Object, imageIndex As Integer)
            Me.Description = description
            Me.Value = value
            Me.ImageIndex = imageIndex
        End Sub
    End Class

    Public Class ImageComboBoxItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of ImageComboBoxItem)
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    ''' <summary>Editor settings shared by a standalone editor and grid cells; GetDisplayText gives the text shown for a value.</summary>
    Public Class RepositoryItem
        Inherits Component
        Public Property Name As String = ""
        Public Property AutoHeight As Boolean = True
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property EditFormat As New FormatInfo
        ''' <summary>Raised when a format or mask changes; an editor redraws its text.</summary>
        Public Event PropertiesChanged As EventHandler

        Public Sub New()
            AddHandler DisplayFormat.Changed, AddressOf OnPropertiesChanged
            AddHandler EditFormat.Changed, AddressOf OnPropertiesChanged
        End Sub

        Protected Sub OnPropertiesChanged(sender As Object, e As EventArgs)
            RaiseEvent PropertiesChanged(Me, EventArgs.Empty)
        End Sub

        Public Overridable Function GetDisplayText(value As Object) As String
            Return DisplayFormat.GetDisplayText(value)
        End Function
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Public ReadOnly Property Mask As New Mask.MaskProperties
        Public ReadOnly Property MaskSettings As New Mask.MaskSettings
        Public Property UseMaskAsDisplayFormat As Boolean

        Public Sub New()
            AddHandler Mask.Changed, AddressOf OnPropertiesChanged
            AddHandler MaskSettings.Changed, AddressOf OnPropertiesChanged
        End Sub

        ''' <summary>The mask in force: the one set through MaskSettings, else Mask.EditMask.</summary>
        Public ReadOnly Property EditMask As String
            Get
                Return If(CStr(MaskSettings.Get("mask")), Mask.EditMask)
            End Get
        End Property

        Public Overrides Function GetDisplayText(value As Object) As String
            If (UseMaskAsDisplayFormat OrElse Mask.UseMaskAsDisplayFormat) AndAlso EditMask <> "" Then
                ' This stub formats through a numeric format whatever Mask.MaskType holds, whereas
                ' DevExpress applies the mask by its mask type when it is used as the display
                ' format, so a DateTime mask there formats dates.
                Return New FormatInfo With {.FormatString = EditMask, .FormatType = FormatType.Numeric}.GetDisplayText(value)
            End If
            Return MyBase.GetDisplayText(value)
        End Function

        ''' <summary>The text shown while the value is edited: the edit format, else the mask.</summary>
        Public Function GetEditText(value As Object) As String
            If EditFormat.FormatString = "" AndAlso EditMask <> "" Then Return New FormatInfo With {.FormatString = EditMask}.GetDisplayText(value)
            Return EditFormat.GetDisplayText(value)
        End Function
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit
        Public ReadOnly Property Buttons As New EditorButtonCollection
        Public Sub New()
            Buttons.Add(New EditorButton(ButtonPredefines.Ellipsis))
        End Sub
    End Class

    Public Class RepositoryItemCalcEdit
        Inherits RepositoryItemButtonEdit
        Public Property Precision As Integer = 2
        Public Sub New()
            Buttons(0).Kind = ButtonPredefines.Combo
        End Sub
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemButtonEdit
        Public Property DataSource As Object
        Public Property ValueMember As String = ""
        Public Property DisplayMember As String = ""
        Public Property NullText As String = "[EditValue is null]"
        Public ReadOnly Property Columns As New LookUpColumnInfoCollection

        Private Function Kaynak() As Internal.ListSource
            Return New Internal.ListSource(DataSource, "")
        End Function

        ''' <summary>Builds the columns from the data source when none were given.</summary>
        Public Sub ForceInitialize()
            If Columns.Count = 0 Then
                For Each p In Kaynak().Fields
                    Columns.Add(New LookUpColumnInfo(p.Name))
                Next
            End If
        End Sub

        Friend Function ShownColumns() As List(Of LookUpColumnInfo)
            ForceInitialize()
            Return Columns.Where(Function(c) c.Visible).ToList()
        End Function

        Public Function GetDataSourceRowCount() As Integer
            Return Kaynak().Count
        End Function

        Public Function GetDataSourceValue(fieldName As String, rowIndex As Integer) As Object
            Return Kaynak().GetValue(rowIndex, fieldName)
        End Function

        Public Overrides Function GetDisplayText(value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return NullText
            Dim k = Kaynak()
            For i = 0 To k.Count - 1
                If Object.Equals(k.GetValue(i, ValueMember)?.ToString(), value.ToString()) Then
                    Return Internal.ShownTable.Text(k.GetValue(i, If(DisplayMember = "", ValueMember, DisplayMember)))
                End If
            Next
            Return NullText
        End Function
    End Class

    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItemButtonEdit
        Public ReadOnly Property Items As New ImageComboBoxItemCollection
        Public Property SmallImages As Object
        Public Overrides Function GetDisplayText(value As Object) As String
            Dim oge = Items.FirstOrDefault(Function(i) Object.Equals(i.Value, value))
            Return If(oge Is Nothing, MyBase.GetDisplayText(value), oge.Description)
        End Function
    End Class
End Namespace
