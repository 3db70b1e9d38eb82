' Stand-in for the DevExpress WinForms suite (DevExpress.XtraGrid: GridControl and its grid, banded, card
' and tile views), which can't be had here: a Windows Forms control that shows its data source's rows and
' serves the row, column, selection, editing, layout and export members the library calls.
Imports DevExpress.Internal
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace DevExpress.XtraGrid
    Public Class GridControl
        Inherits XtraEditors.Container.EditorContainer

        Public Const InvalidRowHandle As Integer = Integer.MinValue
        Public Const NewItemRowHandle As Integer = Integer.MinValue + 1

        Public ReadOnly Property Views As New List(Of BaseView)
        Private _mainView As BaseView
        Private _dataSource As Object
        Private _dataMember As String = ""

        Public Sub New()
            DoubleBuffered = True
            Size = New Size(400, 200)
        End Sub

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                If value Is Nothing Then Return
                If Not Views.Contains(value) Then Views.Add(value)
                value.GridControl = Me
                value.OnDataSourceChanged()
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                For Each v In Views
                    v.OnDataSourceChanged()
                Next
                Invalidate()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(value As String)
                _dataMember = If(value, "")
                DataSource = _dataSource
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _mainView IsNot Nothing Then _mainView.Draw(e.Graphics, ClientRectangle)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If _mainView IsNot Nothing Then _mainView.OnMouse(e, False)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If _mainView IsNot Nothing Then _mainView.OnMouse(e, True)
        End Sub
    End Class

    ''' <summary>
    ''' This stub stores format conditions but never applies their Expression or Appearance when
    ''' painting. DevExpress styles the matching cells.
    ''' </summary>
    Public Class StyleFormatCondition
        Public Property Column As GridColumn
        Public Property Expression As String = ""
        Public ReadOnly Property Appearance As New AppearanceObject
    End Class

    ''' <summary>Format rules of a view; CollectionChanged is raised with the view as sender.</summary>
    Public Class FormatConditionCollection
        Inherits System.Collections.ObjectModel.Collection(Of StyleFormatCondition)
        Private ReadOnly sahip As Object
        Public Event CollectionChanged As CollectionChangeEventHandler
        Public Sub New(owner As Object)
            sahip = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As StyleFormatCondition)
            MyBase.InsertItem(index, item)
            RaiseEvent CollectionChanged(sahip, New CollectionChangeEventArgs(CollectionChangeAction.Add, item))
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item = Me(index)
            MyBase.RemoveItem(index)
            RaiseEvent CollectionChanged(sahip, New CollectionChangeEventArgs(CollectionChangeAction.Remove, item))
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent CollectionChanged(sahip, New CollectionChangeEventArgs(CollectionChangeAction.Refresh, Nothing))
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns
    Public Class GridColumn
        Inherits LayoutColumn
        Friend View As ColumnView

        Public Sub New()
            Sira = 0
        End Sub

        ''' <summary>Type of the field's values in the data source.</summary>
        Public ReadOnly Property ColumnType As Type
            Get
                If View Is Nothing Then Return GetType(Object)
                Return View.Kaynak().FieldType(FieldName)
            End Get
        End Property

        Public ReadOnly Property AbsoluteIndex As Integer
            Get
                Return If(View Is Nothing, -1, View.Columns.IndexOf(Me))
            End Get
        End Property
    End Class

    Public Class GridColumnCollection
        Inherits LayoutColumnCollection(Of GridColumn)
        Private ReadOnly view As ColumnView
        Public Sub New(view As ColumnView)
            Me.view = view
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.View = view
            MyBase.InsertItem(index, item)
        End Sub
        Public Function AddField(fieldName As String) As GridColumn
            Dim c As New GridColumn With {.FieldName = fieldName, .Name = "col" & fieldName}
            Add(c)
            Return c
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Sub New(rowHandle As Integer, column As GridColumn, value As Object)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.Value = value
        End Sub
    End Class
    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)

    Public Class RowCellCustomDrawEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property CellValue As Object
        Public Property DisplayText As String
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property Cache As GraphicsCache
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property Handled As Boolean
        Public Sub New(rowHandle As Integer, column As GridColumn, cellValue As Object, bounds As Rectangle, g As Graphics)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.CellValue = cellValue
            Me.Bounds = bounds
            DisplayText = ShownTable.Text(cellValue)
            Cache = New GraphicsCache(g)
        End Sub
    End Class
    Public Delegate Sub RowCellCustomDrawEventHandler(sender As Object, e As RowCellCustomDrawEventArgs)

    Public Class ViewOptionsLayout
        Public Property StoreAppearance As Boolean
        Public Property StoreFormatRules As Boolean
        Public Property StoreDataSettings As Boolean
    End Class

    Public Class ViewOptionsSelection
        Public Property MultiSelect As Boolean
    End Class

    ''' <summary>
    ''' ShowEditor does not check Editable or ReadOnly in this stub, so an editor opens even on a
    ''' read-only view. DevExpress opens no editor there. EditorShowMode and AllowAddRows are not
    ''' read either.
    ''' </summary>
    Public Class ViewOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property SummariesIgnoreNullValues As Boolean
        Public Property AllowAddRows As DefaultBoolean = DefaultBoolean.Default
        Public Property EditorShowMode As EditorShowMode = EditorShowMode.Default
    End Class

    Public MustInherit Class BaseView
        Inherits Component
        Public Property Name As String = ""
        Public Property GridControl As GridControl
        Friend MustOverride Sub OnDataSourceChanged()
        Friend Overridable Sub Draw(g As Graphics, bounds As Rectangle)
        End Sub
        Friend Overridable Sub OnMouse(e As MouseEventArgs, up As Boolean)
        End Sub
    End Class

    ''' <summary>
    ''' A view over the grid control's data source. Row handle n is row n of the source, in the source's order.
    ''' </summary>
    Public Class ColumnView
        Inherits BaseView

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property OptionsLayout As New ViewOptionsLayout
        Public ReadOnly Property OptionsSelection As New ViewOptionsSelection
        Public ReadOnly Property OptionsBehavior As New ViewOptionsBehavior
        Public ReadOnly Property FormatConditions As FormatConditionCollection

        Public Event ColumnPositionChanged As EventHandler
        Public Event ColumnWidthChanged As EventHandler
        Public Event CellValueChanged As CellValueChangedEventHandler
        Public Event FocusedRowChanged As EventHandler

        Private _focusedRowHandle As Integer = GridControl.InvalidRowHandle
        Private ReadOnly secili As New SortedSet(Of Integer)
        Protected Friend Editor As TextBox
        Private kaynakOnbellek As ListSource

        Public Property FocusedColumn As GridColumn

        Public Sub New()
            Columns = New GridColumnCollection(Me)
            FormatConditions = New FormatConditionCollection(Me)
            Columns.OnPositionChanged = Sub() RaiseEvent ColumnPositionChanged(Me, EventArgs.Empty)
            Columns.OnWidthChanged = Sub(c) RaiseEvent ColumnWidthChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub New(grid As GridControl)
            Me.New()
            If grid.MainView Is Nothing Then grid.MainView = Me Else grid.Views.Add(Me) : GridControl = grid
        End Sub

        Friend Function Kaynak() As ListSource
            If kaynakOnbellek Is Nothing Then kaynakOnbellek = New ListSource(GridControl?.DataSource, GridControl?.DataMember)
            Return kaynakOnbellek
        End Function

        Friend Overrides Sub OnDataSourceChanged()
            kaynakOnbellek = Nothing
            If Columns.Count = 0 Then PopulateColumns()
            If FocusedRowHandle >= DataRowCount OrElse FocusedRowHandle = GridControl.InvalidRowHandle Then
                FocusedRowHandle = If(DataRowCount > 0, 0, GridControl.InvalidRowHandle)
            End If
        End Sub

        Public Sub PopulateColumns()
            Columns.Clear()
            For Each p In Kaynak().Fields
                Columns.AddField(p.Name)
            Next
        End Sub

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return Kaynak().Count
            End Get
        End Property

        ''' <summary>
        ''' Here this always equals DataRowCount, with no grouping or filtering. In DevExpress,
        ''' RowCount counts the visible rows, group rows included, and can differ from DataRowCount.
        ''' </summary>
        Public ReadOnly Property RowCount As Integer
            Get
                Return DataRowCount
            End Get
        End Property

        Public Property FocusedRowHandle As Integer
            Get
                Return _focusedRowHandle
            End Get
            Set(value As Integer)
                If value = _focusedRowHandle Then Return
                CloseEditor()
                _focusedRowHandle = value
                RaiseEvent FocusedRowChanged(Me, EventArgs.Empty)
                GridControl?.Invalidate()
            End Set
        End Property

        Public Function GetRow(rowHandle As Integer) As Object
            Return If(rowHandle >= 0 AndAlso rowHandle < DataRowCount, Kaynak().List(rowHandle), Nothing)
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Return TryCast(GetRow(rowHandle), DataRowView)?.Row
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            Return If(column Is Nothing, Nothing, GetRowCellValue(rowHandle, column.FieldName))
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Return Kaynak().GetValue(rowHandle, fieldName)
        End Function

        Public Function GetFocusedRowCellValue(column As GridColumn) As Object
            Return GetRowCellValue(FocusedRowHandle, column)
        End Function

        ''' <summary>Writes the value into the data source (converted to the field's type) and raises CellValueChanged.</summary>
        Public Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object)
            Kaynak().SetValue(rowHandle, column.FieldName, value)
            If Editor IsNot Nothing AndAlso rowHandle = FocusedRowHandle AndAlso column Is FocusedColumn Then
                Editor.Text = ShownTable.Text(GetRowCellValue(rowHandle, column))
            End If
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(rowHandle, column, GetRowCellValue(rowHandle, column)))
            GridControl?.Invalidate()
        End Sub

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            SetRowCellValue(rowHandle, Columns(fieldName), value)
        End Sub

        Public Sub SetFocusedRowCellValue(column As GridColumn, value As Object)
            SetRowCellValue(FocusedRowHandle, column, value)
        End Sub

        Public Sub SetFocusedRowCellValue(fieldName As String, value As Object)
            SetRowCellValue(FocusedRowHandle, fieldName, value)
        End Sub

        ''' <summary>Adds a row to the data source and focuses it.</summary>
        Public Sub AddNewRow()
            ' The new row is committed at once through EndEdit and focused by its list index.
            ' DevExpress instead focuses the new item row, whose handle is
            ' GridControl.NewItemRowHandle, until the edit is posted.
            Dim liste = TryCast(Kaynak().List, IBindingList)
            If liste Is Nothing OrElse Not liste.AllowNew Then Return
            Dim yeni = liste.AddNew()
            TryCast(yeni, IEditableObject)?.EndEdit()
            kaynakOnbellek = Nothing
            FocusedRowHandle = DataRowCount - 1
        End Sub

        Public Sub DeleteRow(rowHandle As Integer)
            If rowHandle < 0 OrElse rowHandle >= DataRowCount Then Return
            CloseEditor()
            Kaynak().List.RemoveAt(rowHandle)
            kaynakOnbellek = Nothing
            secili.Clear()
            If FocusedRowHandle >= DataRowCount Then FocusedRowHandle = DataRowCount - 1
            GridControl?.Invalidate()
        End Sub

        Public Function GetSelectedRows() As Integer()
            If Not OptionsSelection.MultiSelect Then Return If(FocusedRowHandle >= 0, {FocusedRowHandle}, New Integer() {})
            Return secili.ToArray()
        End Function

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property

        Public Sub SelectRow(rowHandle As Integer)
            If rowHandle >= 0 AndAlso rowHandle < DataRowCount Then secili.Add(rowHandle)
        End Sub

        Public Sub UnselectRow(rowHandle As Integer)
            secili.Remove(rowHandle)
        End Sub

        ''' <summary>Opens a text editor on the focused cell; keys pressed in it raise the grid control's EditorKeyDown.</summary>
        Public Sub ShowEditor()
            ' A plain TextBox is always used here, whatever editor the column would get in
            ' DevExpress.
            If FocusedColumn Is Nothing OrElse FocusedRowHandle < 0 OrElse GridControl Is Nothing Then Return
            CloseEditor()
            Editor = New TextBox With {.Text = ShownTable.Text(GetRowCellValue(FocusedRowHandle, FocusedColumn)), .Bounds = CellBounds(FocusedRowHandle, FocusedColumn)}
            AddHandler Editor.KeyDown, Sub(s, e) GridControl.OnEditorKeyDown(e)
            GridControl.Controls.Add(Editor)
        End Sub

        ''' <summary>Writes the editor's text into the cell and closes the editor.</summary>
        Public Sub CloseEditor()
            If Editor Is Nothing Then Return
            Dim e = Editor
            Editor = Nothing
            Dim eski = ShownTable.Text(GetRowCellValue(FocusedRowHandle, FocusedColumn))
            If e.Text <> eski Then
                ' A FormatException is swallowed and the typed text is lost, with the editor
                ' already gone. DevExpress reports the invalid value and by default keeps the
                ' editor open.
                Try
                    SetRowCellValue(FocusedRowHandle, FocusedColumn, If(e.Text = "", Nothing, e.Text))
                Catch ex As FormatException
                End Try
            End If
            e.Parent?.Controls.Remove(e)
            e.Dispose()
        End Sub

        ''' <summary>The value being edited: the editor's text while one is open, else the focused cell's value.</summary>
        Public ReadOnly Property EditingValue As Object
            Get
                If Editor IsNot Nothing Then Return Editor.Text
                Return GetRowCellValue(FocusedRowHandle, FocusedColumn)
            End Get
        End Property

        Friend Overridable Function CellBounds(rowHandle As Integer, column As GridColumn) As Rectangle
            Return Rectangle.Empty
        End Function

        ''' <summary>
        ''' OptionsLayout is not consulted by the layout save or restore in this stub.
        ''' </summary>
        Public Sub SaveLayoutToXml(xmlFile As String)
            LayoutXml.Save(xmlFile, [GetType]().Name, Columns)
        End Sub

        Public Sub RestoreLayoutFromXml(xmlFile As String)
            LayoutXml.Restore(xmlFile, Columns)
            GridControl?.Invalidate()
        End Sub

        ''' <summary>The shown columns and every row as the view shows them.</summary>
        Friend Function Gosterilen() As ShownTable
            Dim t As New ShownTable
            Dim sutunlar = Columns.Shown()
            t.Captions.AddRange(sutunlar.Select(Function(c) c.Caption))
            For h = 0 To RowCount - 1
                Dim satir = h
                t.Rows.Add(sutunlar.Select(Function(c) GetRowCellValue(satir, c)).ToArray())
            Next
            Return t
        End Function

        Public Sub ExportToXls(filePath As String)
            Gosterilen().Write(filePath, ExportFormat.Xls)
        End Sub
        Public Sub ExportToXls(filePath As String, options As XtraPrinting.XlsExportOptionsEx)
            Gosterilen().Write(filePath, ExportFormat.Xls, options IsNot Nothing AndAlso options.TextExportMode = XtraPrinting.TextExportMode.Text)
        End Sub
        Public Sub ExportToXlsx(filePath As String)
            Gosterilen().Write(filePath, ExportFormat.Xlsx)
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
        ''' <summary>
        ''' The options argument is ignored in this stub.
        ''' </summary>
        Public Sub ExportToPdf(filePath As String, options As XtraPrinting.PdfExportOptions)
            Gosterilen().Write(filePath, ExportFormat.Pdf)
        End Sub
        Public Sub ExportToCsv(filePath As String)
            Gosterilen().Write(filePath, ExportFormat.Csv)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
    Public Enum NewItemRowPosition
        None
        Top
        Bottom
    End Enum

    ''' <summary>
    ''' In this stub only ShowIndicator and a Bottom NewItemRowPosition affect painting. The auto
    ''' filter row, group panel, footer, even/odd row appearances, column auto width and row auto
    ''' height are neither drawn nor applied, unlike DevExpress.
    ''' </summary>
    Public Class GridOptionsView
        Public Property ShowAutoFilterRow As Boolean
        Public Property ColumnAutoWidth As Boolean = True
        Public Property ColumnHeaderAutoHeight As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowGroupPanel As Boolean = True
        Public Property RowAutoHeight As Boolean
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property ShowFooter As Boolean
        Public Property ShowIndicator As Boolean = True
        Public Property NewItemRowPosition As NewItemRowPosition = NewItemRowPosition.None
    End Class

    Public Class GridOptionsMenu
        Public Property ShowConditionalFormattingItem As Boolean
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
    End Class

    Public Class GridOptionsCustomization
        Public Property UseAdvancedCustomizationForm As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class GridOptionsNavigation
        Public Property EnterMoveNextColumn As Boolean
    End Class

    Public Class GridViewAppearances
        Public ReadOnly Property HeaderPanel As New AppearanceObject
    End Class

    Public Class RowIndicatorCustomDrawEventArgs
        Inherits EventArgs
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Info As New IndicatorObjectInfoArgs
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property Graphics As Graphics
        Public Property Handled As Boolean
        Public Sub New(rowHandle As Integer, bounds As Rectangle, g As Graphics)
            Me.RowHandle = rowHandle
            Info.Bounds = bounds
            Info.IsRowIndicator = True
            Graphics = g
        End Sub
    End Class
    Public Delegate Sub RowIndicatorCustomDrawEventHandler(sender As Object, e As RowIndicatorCustomDrawEventArgs)

    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public ReadOnly Property HitInfo As GridHitInfo
        Public ReadOnly Property Point As Point
        Public Property Allow As Boolean = True
        Public Sub New(hitInfo As GridHitInfo, point As Point)
            Me.HitInfo = hitInfo
            Me.Point = point
        End Sub
    End Class
    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    ''' <summary>A table view: a header row, a row indicator column and one line per data row.</summary>
    Public Class GridView
        Inherits ColumnView

        ''' <summary>
        ''' RowHeight is a fixed constant here, while DevExpress's GridView.RowHeight is a settable
        ''' property.
        ''' </summary>
        Public Const RowHeight As Integer = 20
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation
        Public ReadOnly Property Appearance As New GridViewAppearances
        Public Property IndicatorWidth As Integer = -1
        Public Property ColumnPanelRowHeight As Integer = -1

        Public Event CustomDrawRowIndicator As RowIndicatorCustomDrawEventHandler
        Public Event CustomDrawCell As RowCellCustomDrawEventHandler
        Public Event PopupMenuShowing As PopupMenuShowingEventHandler

        Public Sub New()
        End Sub
        Public Sub New(grid As GridControl)
            MyBase.New(grid)
        End Sub

        Private ReadOnly Property BaslikYuksekligi As Integer
            Get
                Return Math.Max(ColumnPanelRowHeight, 22)
            End Get
        End Property

        Private ReadOnly Property GostergeGenisligi As Integer
            Get
                Return If(OptionsView.ShowIndicator, If(IndicatorWidth > 0, IndicatorWidth, 20), 0)
            End Get
        End Property

        ''' <summary>Fits each shown column's width to its caption and values.</summary>
        Public Sub BestFitColumns()
            For Each c In Columns.Shown()
                Dim en = TextRenderer.MeasureText(c.Caption, Control.DefaultFont).Width
                For h = 0 To RowCount - 1
                    en = Math.Max(en, TextRenderer.MeasureText(ShownTable.Text(GetRowCellValue(h, c)), Control.DefaultFont).Width)
                Next
                c.Width = en + 12
            Next
        End Sub

        Friend Overrides Function CellBounds(rowHandle As Integer, column As GridColumn) As Rectangle
            Dim x = GostergeGenisligi
            For Each c In Columns.Shown()
                If c Is column Then Return New Rectangle(x, BaslikYuksekligi + rowHandle * RowHeight, c.Width, RowHeight)
                x += c.Width
            Next
            Return Rectangle.Empty
        End Function

        Public Function CalcHitInfo(pt As Point) As GridHitInfo
            Dim bilgi As New GridHitInfo
            Dim x = GostergeGenisligi
            For Each c In Columns.Shown()
                If pt.X >= x AndAlso pt.X < x + c.Width Then bilgi.Column = c
                x += c.Width
            Next
            If pt.Y < BaslikYuksekligi Then
                bilgi.HitTest = If(bilgi.Column Is Nothing, GridHitTest.ColumnPanel, GridHitTest.Column)
                Return bilgi
            End If
            Dim satir = (pt.Y - BaslikYuksekligi) \ RowHeight
            If satir >= RowCount Then
                bilgi.HitTest = GridHitTest.EmptyRow
            Else
                bilgi.RowHandle = satir
                bilgi.HitTest = If(pt.X < GostergeGenisligi, GridHitTest.RowIndicator, If(bilgi.Column Is Nothing, GridHitTest.Row, GridHitTest.RowCell))
            End If
            Return bilgi
        End Function

        Friend Overrides Sub OnMouse(e As MouseEventArgs, up As Boolean)
            Dim bilgi = CalcHitInfo(e.Location)
            If Not up AndAlso e.Button = MouseButtons.Left AndAlso bilgi.RowHandle >= 0 Then
                FocusedRowHandle = bilgi.RowHandle
                If bilgi.Column IsNot Nothing Then FocusedColumn = bilgi.Column
            ElseIf up AndAlso e.Button = MouseButtons.Right Then
                RaiseEvent PopupMenuShowing(Me, New PopupMenuShowingEventArgs(bilgi, e.Location))
            End If
        End Sub

        ''' <summary>Paints the header, and per row the indicator and cells, raising the custom-draw events on the way.</summary>
        Friend Overrides Sub Draw(g As Graphics, bounds As Rectangle)
            g.Clear(Color.White)
            Dim sutunlar = Columns.Shown()
            Dim x = GostergeGenisligi
            For Each c In sutunlar
                Dim r As New Rectangle(x, 0, c.Width, BaslikYuksekligi)
                g.DrawRectangle(Pens.Gray, r)
                TextRenderer.DrawText(g, c.Caption, If(Appearance.HeaderPanel.Font, Control.DefaultFont), r, If(Appearance.HeaderPanel.ForeColor.IsEmpty, Color.Black, Appearance.HeaderPanel.ForeColor))
                x += c.Width
            Next
            ' Rows are painted from the top with no scrolling and stop at the bottom edge, so rows
            ' past the control's height are never shown, unlike DevExpress, which scrolls. The new
            ' item row gets only an indicator cell.
            Dim satirlar = Enumerable.Range(0, RowCount).ToList()
            If OptionsView.NewItemRowPosition = NewItemRowPosition.Bottom Then satirlar.Add(GridControl.NewItemRowHandle)
            For i = 0 To satirlar.Count - 1
                Dim y = BaslikYuksekligi + i * RowHeight
                If y > bounds.Bottom Then Exit For
                Dim h = satirlar(i)
                If GostergeGenisligi > 0 Then
                    Dim g1 As New RowIndicatorCustomDrawEventArgs(h, New Rectangle(0, y, GostergeGenisligi, RowHeight), g)
                    RaiseEvent CustomDrawRowIndicator(Me, g1)
                    g.DrawRectangle(Pens.Gray, g1.Info.Bounds)
                    TextRenderer.DrawText(g, g1.Info.DisplayText, Control.DefaultFont, g1.Info.Bounds, Color.Black)
                End If
                If h < 0 Then Continue For
                x = GostergeGenisligi
                For Each c In sutunlar
                    Dim hucre As New RowCellCustomDrawEventArgs(h, c, GetRowCellValue(h, c), New Rectangle(x, y, c.Width, RowHeight), g)
                    RaiseEvent CustomDrawCell(Me, hucre)
                    If Not hucre.Handled Then TextRenderer.DrawText(g, hucre.DisplayText, Control.DefaultFont, hucre.Bounds, Color.Black, TextFormatFlags.Left)
                    If h = FocusedRowHandle Then g.DrawRectangle(Pens.SteelBlue, hucre.Bounds)
                    x += c.Width
                Next
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
    Public Enum GridHitTest
        None
        Column
        ColumnPanel
        Row
        RowCell
        RowIndicator
        EmptyRow
    End Enum

    Public Class GridHitInfo
        Public Property HitTest As GridHitTest = GridHitTest.None
        Public Property RowHandle As Integer = GridControl.InvalidRowHandle
        Public Property Column As GridColumn
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid
    ''' <summary>
    ''' This stub has no bands, so a banded view paints and hit-tests exactly as a plain GridView.
    ''' </summary>
    Public Class BandedGridView
        Inherits GridView
        Public Sub New()
        End Sub
        Public Sub New(grid As GridControl)
            MyBase.New(grid)
        End Sub
    End Class

    Public Class AdvBandedGridView
        Inherits BandedGridView
        Public Sub New()
        End Sub
        Public Sub New(grid As GridControl)
            MyBase.New(grid)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Card
    ''' <summary>
    ''' Nothing is added to ColumnView, so the base class's empty Draw and OnMouse apply: no cards
    ''' are painted and mouse input is ignored, unlike DevExpress.
    ''' </summary>
    Public Class CardView
        Inherits ColumnView
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Tile
    ''' <summary>
    ''' Nothing is added to ColumnView, so the base class's empty Draw and OnMouse apply: no tiles
    ''' are painted and mouse input is ignored, unlike DevExpress.
    ''' </summary>
    Public Class TileView
        Inherits ColumnView
    End Class
End Namespace
