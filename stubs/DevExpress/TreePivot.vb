' Stand-in for the DevExpress WinForms suite (DevExpress.XtraTreeList and DevExpress.XtraPivotGrid), which
' can't be had here: Windows Forms controls that show their data source, raise the events the library
' handles, and keep, save and restore their column layout.
Imports DevExpress.Internal
Imports DevExpress.Utils

Namespace DevExpress.XtraTreeList
    Public Enum TreeListNewItemRowPosition
        None
        Top
        Bottom
    End Enum

    Public Class TreeListOptionsLayout
        Public Property StoreAppearance As Boolean
        Public Property StoreFormatRules As DefaultBoolean = DefaultBoolean.Default
        Public Property StoreDataSettings As DefaultBoolean = DefaultBoolean.Default
    End Class

    ''' <summary>
    ''' Both flags are only stored here: the stub has no cell editor, so neither changes anything,
    ''' unlike DevExpress, where they govern editing.
    ''' </summary>
    Public Class TreeListOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    ''' <summary>
    ''' Of these, only ShowIndicator is read (by OnPaint). The auto filter row, summary footer,
    ''' even/odd row colours, auto width and new item row are never drawn or applied, unlike
    ''' DevExpress.
    ''' </summary>
    Public Class TreeListOptionsView
        Public Property ShowAutoFilterRow As Boolean
        Public Property AutoWidth As Boolean = True
        Public Property ColumnHeaderAutoHeight As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowSummaryFooter As Boolean
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property ShowIndicator As Boolean = True
        Public Property NewItemRowPosition As TreeListNewItemRowPosition = TreeListNewItemRowPosition.None
    End Class

    Public Class TreeListOptionsMenu
        Public Property ShowConditionalFormattingItem As Boolean
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
    End Class

    Public Class TreeListOptionsCustomization
        Public Property UseAdvancedCustomizationForm As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowFilter As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class TreeListOptionsNavigation
        Public Property EnterMovesNextColumn As Boolean
    End Class

    Public Class TreeListAppearances
        Public ReadOnly Property HeaderPanel As New AppearanceObject
    End Class

    Public Class TreeListColumn
        Inherits LayoutColumn
        Public Sub New()
            Sira = 0
        End Sub
    End Class

    Public Class TreeListNode
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property TreeList As TreeList
        Friend Sub New(treeList As TreeList, id As Integer)
            Me.TreeList = treeList
            Me.Id = id
        End Sub
        Public Function GetValue(fieldName As String) As Object
            Return TreeList.Kaynak().GetValue(Id, fieldName)
        End Function
    End Class

    Public Class CustomDrawNodeIndicatorEventArgs
        Inherits EventArgs
        Public ReadOnly Property Node As TreeListNode
        Public ReadOnly Property Info As New IndicatorObjectInfoArgs
        Public ReadOnly Property IsNodeIndicator As Boolean = True
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property Graphics As Graphics
        Public Property Handled As Boolean
        Public Sub New(node As TreeListNode, bounds As Rectangle, g As Graphics)
            Me.Node = node
            Info.Bounds = bounds
            Info.IsRowIndicator = True
            Graphics = g
        End Sub
    End Class
    Public Delegate Sub CustomDrawNodeIndicatorEventHandler(sender As Object, e As CustomDrawNodeIndicatorEventArgs)

    ''' <summary>Shows one node per data source row under the column headers, with a node indicator column.</summary>
    Public Class TreeList
        Inherits Control

        Public ReadOnly Property Columns As New LayoutColumnCollection(Of TreeListColumn)
        Public ReadOnly Property OptionsLayout As New TreeListOptionsLayout
        Public ReadOnly Property OptionsBehavior As New TreeListOptionsBehavior
        Public ReadOnly Property OptionsView As New TreeListOptionsView
        Public ReadOnly Property OptionsMenu As New TreeListOptionsMenu
        Public ReadOnly Property OptionsCustomization As New TreeListOptionsCustomization
        Public ReadOnly Property OptionsNavigation As New TreeListOptionsNavigation
        Public ReadOnly Property Appearance As New TreeListAppearances
        Public ReadOnly Property FormatConditions As XtraGrid.FormatConditionCollection
        Public Property IndicatorWidth As Integer = -1
        Public Property ColumnPanelRowHeight As Integer = -1

        Public Event ColumnPositionChanged As EventHandler
        Public Event ColumnWidthChanged As EventHandler
        Public Event CustomDrawNodeIndicator As CustomDrawNodeIndicatorEventHandler

        Private _dataSource As Object
        Private kaynakOnbellek As ListSource

        Public Sub New()
            DoubleBuffered = True
            Size = New Size(400, 200)
            FormatConditions = New XtraGrid.FormatConditionCollection(Me)
            Columns.OnPositionChanged = Sub() RaiseEvent ColumnPositionChanged(Me, EventArgs.Empty)
            Columns.OnWidthChanged = Sub(c) RaiseEvent ColumnWidthChanged(Me, EventArgs.Empty)
        End Sub

        Friend Function Kaynak() As ListSource
            If kaynakOnbellek Is Nothing Then kaynakOnbellek = New ListSource(_dataSource, "")
            Return kaynakOnbellek
        End Function

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                kaynakOnbellek = Nothing
                If Columns.Count = 0 Then
                    For Each p In Kaynak().Fields
                        Columns.Add(New TreeListColumn With {.FieldName = p.Name, .Name = "col" & p.Name})
                    Next
                End If
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Each row becomes a top-level node whose Id is its row index, in a new list on each call.
        ''' DevExpress builds parent and child nodes from KeyFieldName and ParentFieldName.
        ''' </summary>
        Public ReadOnly Property Nodes As List(Of TreeListNode)
            Get
                Return Enumerable.Range(0, Kaynak().Count).Select(Function(i) New TreeListNode(Me, i)).ToList()
            End Get
        End Property

        Public Function GetVisibleIndexByNode(node As TreeListNode) As Integer
            Return If(node Is Nothing, -1, node.Id)
        End Function

        ''' <summary>
        ''' Painting has no scrolling, selection, editors or appearances. The indicator shows
        ''' whatever a CustomDrawNodeIndicator handler left in Info.DisplayText, and Handled is
        ''' never checked, so the stub still draws the text, unlike DevExpress, which skips its
        ''' default painting for a handled event.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.Clear(Color.White)
            Dim ust = Math.Max(ColumnPanelRowHeight, 22)
            Dim gosterge = If(OptionsView.ShowIndicator, If(IndicatorWidth > 0, IndicatorWidth, 20), 0)
            Dim x = gosterge
            For Each c In Columns.Shown()
                TextRenderer.DrawText(g, c.Caption, Font, New Rectangle(x, 0, c.Width, ust), Color.Black)
                x += c.Width
            Next
            For Each n In Nodes
                Dim y = ust + n.Id * 20
                If y > Height Then Exit For
                If gosterge > 0 Then
                    Dim a As New CustomDrawNodeIndicatorEventArgs(n, New Rectangle(0, y, gosterge, 20), g)
                    RaiseEvent CustomDrawNodeIndicator(Me, a)
                    TextRenderer.DrawText(g, a.Info.DisplayText, Font, a.Info.Bounds, Color.Black)
                End If
                x = gosterge
                For Each c In Columns.Shown()
                    TextRenderer.DrawText(g, ShownTable.Text(n.GetValue(c.FieldName)), Font, New Rectangle(x, y, c.Width, 20), Color.Black, TextFormatFlags.Left)
                    x += c.Width
                Next
            Next
        End Sub

        ''' <summary>
        ''' OptionsLayout is ignored here, as in the shared layout writer.
        ''' </summary>
        Public Sub SaveLayoutToXml(xmlFile As String)
            LayoutXml.Save(xmlFile, "TreeList", Columns)
        End Sub

        Public Sub RestoreLayoutFromXml(xmlFile As String)
            LayoutXml.Restore(xmlFile, Columns)
            Invalidate()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraPivotGrid
    Public Enum PivotArea
        RowArea
        ColumnArea
        FilterArea
        DataArea
    End Enum

    Public Class PivotGridField
        Inherits LayoutColumn
        Public Property Area As PivotArea = PivotArea.FilterArea
        Public Property AreaIndex As Integer
        Public Sub New()
            Sira = 0
        End Sub
        Public Sub New(fieldName As String, area As PivotArea)
            Me.New()
            Me.FieldName = fieldName
            Me.Name = "field" & fieldName
            Me.Area = area
        End Sub
    End Class

    Public Class PivotGridFieldCollection
        Inherits LayoutColumnCollection(Of PivotGridField)
        Public Overloads Function Add(fieldName As String, area As PivotArea) As PivotGridField
            Dim f As New PivotGridField(fieldName, area) With {.AreaIndex = Me.Where(Function(x) x.Area = area).Count()}
            Add(f)
            Return f
        End Function
    End Class

    Public Class PivotFieldEventArgs
        Inherits EventArgs
        Public ReadOnly Property Field As PivotGridField
        Public Sub New(field As PivotGridField)
            Me.Field = field
        End Sub
    End Class
    Public Delegate Sub PivotFieldEventHandler(sender As Object, e As PivotFieldEventArgs)

    Public Class PivotCustomColumnWidthEventArgs
        Inherits EventArgs
        Public ReadOnly Property ColumnIndex As Integer
        Public Property ColumnWidth As Integer
        Public Sub New(columnIndex As Integer, columnWidth As Integer)
            Me.ColumnIndex = columnIndex
            Me.ColumnWidth = columnWidth
        End Sub
    End Class
    Public Delegate Sub PivotCustomColumnWidthEventHandler(sender As Object, e As PivotCustomColumnWidthEventArgs)

    Public Class PivotGridOptionsLayout
        Public Property StoreAppearance As Boolean
        Public Property StoreFormatRules As Boolean
        Public Property StoreDataSettings As Boolean
    End Class

    ''' <summary>
    ''' Sums the data-area fields of its data source per row-area value and column-area value; it shows,
    ''' exports, saves and restores that table.
    ''' </summary>
    Public Class PivotGridControl
        Inherits Control

        Public ReadOnly Property Fields As New PivotGridFieldCollection
        Public ReadOnly Property OptionsLayout As New PivotGridOptionsLayout
        Public Property DataSource As Object
        Public Event CustomColumnWidth As PivotCustomColumnWidthEventHandler
        Public Event FieldWidthChanged As PivotFieldEventHandler

        Public Sub New()
            Size = New Size(400, 200)
            Fields.OnWidthChanged = Sub(f) RaiseEvent FieldWidthChanged(Me, New PivotFieldEventArgs(CType(f, PivotGridField)))
        End Sub

        Private Function Alanlar(area As PivotArea) As List(Of PivotGridField)
            Return Fields.Where(Function(f) f.Visible AndAlso f.Area = area).OrderBy(Function(f) f.AreaIndex).ToList()
        End Function

        ''' <summary>The pivot table: row-area values, then one summed column per column-area value and data field.</summary>
        Friend Function Gosterilen() As ShownTable
            ' Data-area values are always summed, and only numeric ones count, with no grand total
            ' row or column. DevExpress applies each data field's SummaryType and shows grand
            ' totals by default.
            Dim k As New ListSource(DataSource, "")
            Dim satirA = Alanlar(PivotArea.RowArea), sutunA = Alanlar(PivotArea.ColumnArea), veriA = Alanlar(PivotArea.DataArea)
            Dim anahtar = Function(i As Integer, alanlar As List(Of PivotGridField)) String.Join(" | ", alanlar.Select(Function(f) ShownTable.Text(k.GetValue(i, f.FieldName))))
            Dim sutunlar = Enumerable.Range(0, k.Count).Select(Function(i) anahtar(i, sutunA)).Distinct().OrderBy(Function(s) s).ToList()
            Dim toplam As New SortedDictionary(Of String, Decimal())
            Dim satirDegerleri As New Dictionary(Of String, Object())
            For i = 0 To k.Count - 1
                Dim s = anahtar(i, satirA)
                If Not toplam.ContainsKey(s) Then
                    toplam(s) = New Decimal(sutunlar.Count * veriA.Count - 1) {}
                    Dim satir = i
                    satirDegerleri(s) = satirA.Select(Function(f) k.GetValue(satir, f.FieldName)).ToArray()
                End If
                Dim c = sutunlar.IndexOf(anahtar(i, sutunA))
                For d = 0 To veriA.Count - 1
                    Dim v = k.GetValue(i, veriA(d).FieldName)
                    If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso IsNumeric(v) Then toplam(s)(c * veriA.Count + d) += CDec(v)
                Next
            Next
            Dim t As New ShownTable
            t.Captions.AddRange(satirA.Select(Function(f) f.Caption))
            For Each c In sutunlar
                For Each d In veriA
                    t.Captions.Add(If(sutunA.Count = 0, d.Caption, c & If(veriA.Count > 1, " | " & d.Caption, "")))
                Next
            Next
            For Each s In toplam
                t.Rows.Add(satirDegerleri(s.Key).Concat(s.Value.Cast(Of Object)).ToArray())
            Next
            Return t
        End Function

        ''' <summary>Fits each shown field's width to its values; the width of every table column is offered through CustomColumnWidth.</summary>
        Public Sub BestFit()
            Dim t = Gosterilen()
            For i = 0 To t.Captions.Count - 1
                Dim en = TextRenderer.MeasureText(t.Captions(i), Font).Width
                For Each r In t.Rows
                    en = Math.Max(en, TextRenderer.MeasureText(ShownTable.Text(r(i)), Font).Width)
                Next
                Dim a As New PivotCustomColumnWidthEventArgs(i, en + 12)
                ' Here the event is raised only from BestFit, and the returned width is kept only
                ' for row-area fields. Widths of the summed columns are discarded.
                RaiseEvent CustomColumnWidth(Me, a)
                If i < Alanlar(PivotArea.RowArea).Count Then Alanlar(PivotArea.RowArea)(i).Width = a.ColumnWidth
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim t = Gosterilen()
            For r = -1 To t.Rows.Count - 1
                For i = 0 To t.Captions.Count - 1
                    ' Every cell is drawn 100 by 20 pixels, so field widths, including those set
                    ' by BestFit, don't change what is painted, unlike DevExpress.
                    TextRenderer.DrawText(e.Graphics, If(r < 0, t.Captions(i), ShownTable.Text(t.Rows(r)(i))), Font, New Rectangle(i * 100, (r + 1) * 20, 100, 20), Color.Black)
                Next
            Next
        End Sub

        Public Sub SaveLayoutToXml(xmlFile As String)
            LayoutXml.Save(xmlFile, "PivotGridControl", Fields)
        End Sub

        Public Sub RestoreLayoutFromXml(xmlFile As String)
            LayoutXml.Restore(xmlFile, Fields)
            Invalidate()
        End Sub

        Public Sub ExportToXls(filePath As String, options As XtraPrinting.XlsExportOptionsEx)
            ' Of the options, only TextExportMode is read; every other export setting is ignored.
            Gosterilen().Write(filePath, ExportFormat.Xls, options IsNot Nothing AndAlso options.TextExportMode = XtraPrinting.TextExportMode.Text)
        End Sub
        Public Sub ExportToXlsx(filePath As String, options As XtraPrinting.XlsxExportOptionsEx)
            Gosterilen().Write(filePath, ExportFormat.Xlsx, options IsNot Nothing AndAlso options.TextExportMode = XtraPrinting.TextExportMode.Text)
        End Sub
        Public Sub ExportToRtf(filePath As String)
            Gosterilen().Write(filePath, ExportFormat.Rtf)
        End Sub
        Public Sub ExportToDocx(filePath As String)
            Gosterilen().Write(filePath, ExportFormat.Docx)
        End Sub
        Public Sub ExportToPdf(filePath As String)
            Gosterilen().Write(filePath, ExportFormat.Pdf)
        End Sub
        Public Sub ExportToCsv(filePath As String)
            Gosterilen().Write(filePath, ExportFormat.Csv)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraReports.UI
    ''' <summary>A report over a data source; its exports hold every field of every row.</summary>
    Public Class XtraReport
        Inherits Component
        Public Property DataSource As Object
        Public Property DataMember As String = ""

        Private Function Gosterilen() As ShownTable
            Dim k As New ListSource(DataSource, DataMember)
            Dim t As New ShownTable
            Dim alanlar = k.Fields.ToList()
            t.Captions.AddRange(alanlar.Select(Function(p) p.Name))
            For i = 0 To k.Count - 1
                Dim satir = i
                t.Rows.Add(alanlar.Select(Function(p) k.GetValue(satir, p.Name)).ToArray())
            Next
            Return t
        End Function

        ''' <summary>
        ''' The options argument is ignored, and the file holds a plain table of every field of
        ''' every row rather than the report document laid out from its bands and controls, as
        ''' DevExpress exports it.
        ''' </summary>
        Public Sub ExportToXls(path As String, options As Object)
            Gosterilen().Write(path, ExportFormat.Xls)
        End Sub
        Public Sub ExportToXlsx(path As String, options As Object)
            Gosterilen().Write(path, ExportFormat.Xlsx)
        End Sub
        Public Sub ExportToRtf(path As String, options As Object)
            Gosterilen().Write(path, ExportFormat.Rtf)
        End Sub
        Public Sub ExportToDocx(path As String, options As Object)
            Gosterilen().Write(path, ExportFormat.Docx)
        End Sub
        Public Sub ExportToPdf(path As String, options As Object)
            Gosterilen().Write(path, ExportFormat.Pdf)
        End Sub
        Public Sub ExportToCsv(path As String, options As Object)
            Gosterilen().Write(path, ExportFormat.Csv)
        End Sub
    End Class
End Namespace
