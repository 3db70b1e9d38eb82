' Applies shared list behaviour to one DevExpress view held in an untyped field: read-only or
' data-entry presets, row numbers in the indicator, keyboard shortcuts, moving, copying and
' inserting rows, and a right-click menu on the row indicator. A caller passes the view, and
' optionally a BarManager or Bar and a form name, then calls ListeAyar or VeriListeAyar; ListeAyar
' on a GridView also builds the menu from bar items plus fixed copy and save-layout buttons. Each
' type test is Select Case on the exact runtime type, so a subclass of a listed view matches no
' case. Handlers attached by setup methods are never detached.
Imports DevExpress.XtraBars
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.StyleFormatConditions
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports DevExpress.PivotGrid
Imports DevExpress.Data
Imports DevExpress.XtraEditors.Mask
Imports ElleVel.Obredex.SP
Imports ElleVel.Obredex.Columns
Namespace Views
Public Class Grid
    ''' <summary>
    ''' The view this instance works on; many members reach its properties late-bound at run time,
    ''' so a view without the expected member fails only when the call runs, and several methods
    ''' swallow that failure.
    ''' </summary>
    Dim obj As Object
    ''' <summary>
    ''' Menu shown in place of the built-in one when the row indicator is right-clicked; set by
    ''' PopupMenu or rebuilt by InitializePopupMenuCore.
    ''' </summary>
    Dim Popup As DevExpress.XtraBars.PopupMenu
    ''' <summary>
    ''' Bar manager whose items fill the menu when no bar is chosen; set by the constructors or
    ''' replaced by the manager of a bar passed to InitializePopupMenu.
    ''' </summary>
    Dim _barManager As BarManager
    ''' <summary>
    ''' Bar whose items fill the menu; Nothing means the whole bar manager is used instead.
    ''' </summary>
    Dim _sourceBar As Bar
    ''' <summary>
    ''' The view the menu and its save-layout button act on; InitializePopupMenu sets it, and
    ''' ListeAyar passes obj, so the two match on that path.
    ''' </summary>
    Dim _targetView As Object
    ''' <summary>
    ''' Form name passed to the layout helper's EventObject and Save alongside the view; stays empty
    ''' unless a constructor or InitializePopupMenu sets it.
    ''' </summary>
    Dim _formName As String = ""
    Dim _layoutHelper As Editors.SaveRestore

    ''' <summary>
    ''' The BarManager and Bar constructors differ only in where the menu's items come from later;
    ''' the Bar variants take the manager from the bar itself.
    ''' </summary>
    Public Sub New(ByVal sender As Object, ByVal existingBarManager As BarManager)
        obj = sender
        _barManager = existingBarManager
    End Sub
    Public Sub New(ByVal sender As Object, ByVal existingBar As Bar)
        obj = sender
        _sourceBar = existingBar
        If existingBar IsNot Nothing Then _barManager = existingBar.Manager
    End Sub
    Public Sub New(ByVal sender As Object, ByVal existingBarManager As BarManager, ByVal formname As String)
        obj = sender
        _barManager = existingBarManager
        _formName = formname
    End Sub
    Public Sub New(ByVal sender As Object, ByVal existingBar As Bar, ByVal formname As String)
        obj = sender
        _sourceBar = existingBar
        If existingBar IsNot Nothing Then _barManager = existingBar.Manager
        _formName = formname
    End Sub
    ''' <summary>
    ''' With only a view, no bar manager is known, so a menu built later gets no items beyond the
    ''' two fixed buttons.
    ''' </summary>
    Public Sub New(ByVal sender As Object)
        obj = sender
    End Sub
    ''' <summary>
    ''' Numbers data rows in the indicator using the shared handler below; only a GridView or
    ''' BandedGridView is wired, and the width is left as the view has it.
    ''' </summary>
    Public Sub Indicator()
        Try
            Select Case obj.GetType
                Case GetType(GridView)
                    AddHandler CType(obj, GridView).CustomDrawRowIndicator, New DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventHandler(AddressOf Indicator)
                Case GetType(BandedGridView)
                    AddHandler CType(obj, BandedGridView).CustomDrawRowIndicator, New DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventHandler(AddressOf Indicator)
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Moves the first selected row up one place by swapping every column value with the row above,
    ''' rather than moving DataRow objects, so both rows stay where they are in the table and take
    ''' the new values as ordinary edits. Both rows come from GetDataRow, so the view must be bound
    ''' to table data; otherwise the swap fails and the error is swallowed.
    ''' </summary>
    Public Sub UpRow()
        Try
            ' The focused handle is kept before any change; the swap below uses the first selected
            ' row, which can differ from the focused one.
            Dim seciliKayit As Integer = obj.FocusedRowHandle
            Dim devXtraGrid_gridView As Object = obj
            If devXtraGrid_gridView.RowCount > 0 AndAlso devXtraGrid_gridView.SelectedRowsCount > 0 Then
                Dim seciliSatirIndex As Integer = devXtraGrid_gridView.GetSelectedRows()(0)
                ' Closing the editor first commits any value still being typed, so the swap moves
                ' that value too.
                devXtraGrid_gridView.CloseEditor()
                devXtraGrid_gridView.FocusedColumn = devXtraGrid_gridView.Columns(0)
                ' The top row has nothing above it, so only handles above 0 swap.
                If seciliSatirIndex > 0 Then
                    Dim row As DataRow = devXtraGrid_gridView.GetDataRow(seciliSatirIndex)
                    Dim upRow As DataRow = devXtraGrid_gridView.GetDataRow(seciliSatirIndex - 1)
                    ' Swap the values of the two rows
                    Dim tempValues As New Dictionary(Of String, Object)()
                    ' Save values of the previous row
                    For Each col As DataColumn In row.Table.Columns
                        ' Example: with rows A, B, C and C selected at handle 2, B's values go to
                        ' the dictionary, C's are copied into B, then the saved values into C,
                        ' leaving A, C, B.
                        tempValues(col.ColumnName) = upRow(col.ColumnName)
                    Next
                    ' Move values from the selected row to the previous row
                    For Each col As DataColumn In row.Table.Columns
                        upRow(col.ColumnName) = row(col.ColumnName)
                    Next
                    ' Move values from the tempValues to the selected row
                    For Each col As DataColumn In row.Table.Columns
                        row(col.ColumnName) = tempValues(col.ColumnName)
                    Next
                    ' Update the grid display
                    devXtraGrid_gridView.FocusedRowHandle = seciliSatirIndex
                    devXtraGrid_gridView.ShowEditor()
                End If
            End If
            ' These three run whether or not a swap happened, moving focus and selection to one
            ' handle above the row focused at the start.
            devXtraGrid_gridView.UnselectRow(seciliKayit)
            devXtraGrid_gridView.FocusedRowHandle = seciliKayit - 1
            devXtraGrid_gridView.SelectRow(seciliKayit - 1)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of UpRow that swaps the first selected row with the one below; unlike UpRow, focus
    ''' and selection move only when a swap actually took place.
    ''' </summary>
    Public Sub DownRow()
        Try
            Dim seciliKayit As Integer = obj.FocusedRowHandle
            Dim devXtraGrid_gridView As Object = obj
            If devXtraGrid_gridView.RowCount > 0 AndAlso devXtraGrid_gridView.SelectedRowsCount > 0 Then
                Dim seciliSatirIndex As Integer = devXtraGrid_gridView.GetSelectedRows()(0)
                devXtraGrid_gridView.CloseEditor()
                devXtraGrid_gridView.FocusedColumn = devXtraGrid_gridView.Columns(0)
                ' The last visible row has nothing below it, so only handles up to RowCount minus
                ' 2 swap.
                If seciliSatirIndex < devXtraGrid_gridView.RowCount - 1 Then
                    Dim row As DataRow = devXtraGrid_gridView.GetDataRow(seciliSatirIndex)
                    Dim downRow As DataRow = devXtraGrid_gridView.GetDataRow(seciliSatirIndex + 1)
                    ' Swap the values of the two rows
                    Dim tempValues As New Dictionary(Of String, Object)()
                    ' Save values of the next row
                    For Each col As DataColumn In row.Table.Columns
                        tempValues(col.ColumnName) = downRow(col.ColumnName)
                    Next
                    ' Move values from the selected row to the next row
                    For Each col As DataColumn In row.Table.Columns
                        downRow(col.ColumnName) = row(col.ColumnName)
                    Next
                    ' Move values from the tempValues to the selected row
                    For Each col As DataColumn In row.Table.Columns
                        row(col.ColumnName) = tempValues(col.ColumnName)
                    Next
                    ' Update the grid display
                    If devXtraGrid_gridView.OptionsSelection.MultiSelect Then
                        devXtraGrid_gridView.UnselectRow(seciliKayit)
                    End If
                    devXtraGrid_gridView.FocusedRowHandle = seciliKayit + 1
                    devXtraGrid_gridView.SelectRow(seciliKayit + 1)
                    devXtraGrid_gridView.ShowEditor()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets the indicator width and numbers rows; GridView and BandedGridView share the row
    ''' handler, while TreeList gets an inline handler. For an AdvBandedGridView no case matches, so
    ''' neither width nor numbering is applied.
    ''' </summary>
    Public Sub Indicator(ByVal IndicatorWitdh As Integer)
        Try
            ' A width of 0 becomes -1, which the views treat as automatic width; ListeAyar and
            ' VeriListeAyar never pass 0 here, so this applies to direct calls.
            If IndicatorWitdh = 0 Then IndicatorWitdh = -1
            Select Case obj.GetType
                Case GetType(GridView)
                    CType(obj, GridView).IndicatorWidth = IndicatorWitdh
                    AddHandler CType(obj, GridView).CustomDrawRowIndicator, New DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventHandler(AddressOf Indicator)
                Case GetType(BandedGridView)
                    CType(obj, BandedGridView).IndicatorWidth = IndicatorWitdh
                    AddHandler CType(obj, BandedGridView).CustomDrawRowIndicator, New DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventHandler(AddressOf Indicator)
                Case GetType(TreeList)
                    CType(obj, TreeList).IndicatorWidth = IndicatorWitdh
                    ' A tree node shows its visible position plus one, so numbering follows what
                    ' is expanded on screen: the third visible node shows 3 whatever its level.
                    AddHandler CType(obj, TreeList).CustomDrawNodeIndicator, New CustomDrawNodeIndicatorEventHandler(Sub(s, e) e.Info.DisplayText = (CType(s, TreeList).GetVisibleIndexByNode(e.Node) + 1).ToString())
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Uses a menu the caller already built instead of InitializePopupMenu; calling both, or this
    ''' twice, attaches PopupMenuShowing more than once.
    ''' </summary>
    Public Sub PopupMenu(ByVal _PopupMenu As DevExpress.XtraBars.PopupMenu)
        Try
            Me.Popup = _PopupMenu
            Select Case obj.GetType
                Case GetType(GridView)
                    AddHandler CType(obj, GridView).PopupMenuShowing, New DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventHandler(AddressOf PopupMenuShowing)
                Case GetType(BandedGridView)
                    AddHandler CType(obj, BandedGridView).PopupMenuShowing, New DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventHandler(AddressOf PopupMenuShowing)
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Routes keys to EditorKeyDown from two places, the container's EditorKeyDown while a cell
    ''' editor is open and the grid control's KeyDown otherwise, so the shortcuts work in both
    ''' states.
    ''' </summary>
    Public Sub EditSettings()
        Try
            Select Case obj.GetType
                Case GetType(GridView)
                    AddHandler CType(CType(obj, GridView).GridControl, DevExpress.XtraEditors.Container.EditorContainer).EditorKeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf EditorKeyDown)
                    AddHandler CType(CType(obj, GridView).GridControl, Control).KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf EditorKeyDown)
                Case GetType(BandedGridView)
                    AddHandler CType(CType(obj, BandedGridView).GridControl, DevExpress.XtraEditors.Container.EditorContainer).EditorKeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf EditorKeyDown)
                    AddHandler CType(CType(obj, BandedGridView).GridControl, Control).KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf EditorKeyDown)
            End Select
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Read-only list preset: no editing, centred coloured headers, a filter row, auto-height
    ''' headers and rows, even-row shading and layouts that store appearance and format rules. The
    ''' footer flag shows or hides totals, and an indicator width of 0 hides the indicator. Only the
    ''' GridView case also builds the popup menu; any exception in the preset is discarded.
    ''' </summary>
    Public Sub ListeAyar(ByVal IndicatorWidth As Integer, ByVal Footer As Boolean)
        Try
            Select Case obj.GetType
                Case GetType(GridView)
                    With (TryCast(obj, GridView))
                        .OptionsBehavior.Editable = False
                        .OptionsBehavior.ReadOnly = True
                        .Appearance.HeaderPanel.TextOptions.HAlignment = HorzAlignment.Center
                        .Appearance.HeaderPanel.ForeColor = DevExpress.LookAndFeel.DXSkinColors.FillColors.Danger
                        .Appearance.HeaderPanel.Options.UseBackColor = True
                        .Appearance.HeaderPanel.Options.UseForeColor = True
                        .OptionsView.ShowAutoFilterRow = True 'Kriter Satırı
                        .OptionsView.ColumnAutoWidth = False 'Kolonların Ekrana Sığdırmalı
                        .OptionsView.ColumnHeaderAutoHeight = DevExpress.Utils.DefaultBoolean.True 'Sütun Başlığından Yüksekliğini arttır
                        .OptionsView.ShowGroupPanel = False 'Sürükle-Grupla
                        .OptionsMenu.ShowConditionalFormattingItem = True
                        .OptionsLayout.StoreAppearance = True
                        .OptionsLayout.StoreFormatRules = True
                        .OptionsCustomization.UseAdvancedCustomizationForm = DevExpress.Utils.DefaultBoolean.True
                        .OptionsView.RowAutoHeight = True
                        .OptionsBehavior.SummariesIgnoreNullValues = True
                        .OptionsView.EnableAppearanceEvenRow = True
                        .OptionsView.EnableAppearanceOddRow = False
                        If Footer Then
                            .OptionsView.ShowFooter = True 'Toplamları Görsün
                        Else
                            .OptionsView.ShowFooter = False 'Toplamları Gizle
                        End If
                        If IndicatorWidth = 0 Then
                            .OptionsView.ShowIndicator = False 'Indicator Kapat
                        Else
                            .OptionsView.ShowIndicator = True
                            Call Indicator(IndicatorWidth)
                        End If
                        ' Dinamik popup menüyü başlat
                        If _sourceBar Is Nothing Then
                            ' With no bar set, the menu takes every visible button of the bar
                            ' manager; otherwise only items on the chosen bar.
                            InitializePopupMenu(obj, _formName)
                        Else
                            InitializePopupMenu(obj, _formName, _sourceBar)
                        End If
                    End With
                ' TreeList gets the same look but no popup menu.
                Case GetType(TreeList)
                    With (TryCast(obj, TreeList))
                        .Appearance.HeaderPanel.TextOptions.HAlignment = HorzAlignment.Center
                        .Appearance.HeaderPanel.ForeColor = DevExpress.LookAndFeel.DXSkinColors.FillColors.Danger
                        .Appearance.HeaderPanel.Options.UseBackColor = True
                        .Appearance.HeaderPanel.Options.UseForeColor = True
                        .OptionsBehavior.Editable = False
                        .OptionsBehavior.ReadOnly = True
                        .OptionsView.ShowAutoFilterRow = True 'Kriter Satırı
                        .OptionsView.AutoWidth = False 'Kolonların Ekrana Sığdırmalı
                        .OptionsMenu.ShowConditionalFormattingItem = True
                        .OptionsLayout.StoreAppearance = True
                        .OptionsLayout.StoreFormatRules = True
                        .OptionsView.ColumnHeaderAutoHeight = DevExpress.Utils.DefaultBoolean.True  'Sütun Başlığından Yüksekliğini arttır
                        If Footer Then
                            .OptionsView.ShowSummaryFooter = True 'Toplamları Görsün
                        Else
                            .OptionsView.ShowSummaryFooter = False 'Toplamları Gizle
                        End If
                        .OptionsCustomization.UseAdvancedCustomizationForm = DevExpress.Utils.DefaultBoolean.True
                        .OptionsView.EnableAppearanceEvenRow = True
                        .OptionsView.EnableAppearanceOddRow = False
                        If IndicatorWidth = 0 Then
                            .OptionsView.ShowIndicator = False 'Indicator Kapat
                        Else
                            .OptionsView.ShowIndicator = True
                            Call Indicator(IndicatorWidth)
                        End If
                    End With
                ' AdvBandedGridView also opens editors on a single click; like TreeList it gets no
                ' popup menu.
                Case GetType(AdvBandedGridView)
                    With (TryCast(obj, AdvBandedGridView))
                        .Appearance.HeaderPanel.TextOptions.HAlignment = HorzAlignment.Center
                        .Appearance.HeaderPanel.ForeColor = DevExpress.LookAndFeel.DXSkinColors.FillColors.Danger
                        .Appearance.HeaderPanel.Options.UseBackColor = True
                        .Appearance.HeaderPanel.Options.UseForeColor = True
                        .OptionsBehavior.Editable = False
                        .OptionsBehavior.ReadOnly = True
                        .OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Click
                        .OptionsView.ShowAutoFilterRow = True 'Kriter Satırı
                        .OptionsView.ColumnAutoWidth = False 'Kolonların Ekrana Sığdırmalı
                        .OptionsMenu.ShowConditionalFormattingItem = True
                        .OptionsLayout.StoreAppearance = True
                        .OptionsLayout.StoreFormatRules = True
                        .OptionsView.ColumnHeaderAutoHeight = DevExpress.Utils.DefaultBoolean.True  'Sütun Başlığından Yüksekliğini arttır
                        If Footer Then
                            .OptionsView.ShowFooter = True
                        Else
                            .OptionsView.ShowFooter = False
                        End If
                        .OptionsCustomization.UseAdvancedCustomizationForm = DevExpress.Utils.DefaultBoolean.True
                        .OptionsView.EnableAppearanceEvenRow = True
                        .OptionsView.EnableAppearanceOddRow = False
                        If IndicatorWidth = 0 Then
                            .OptionsView.ShowIndicator = False 'Indicator Kapat
                        Else
                            .OptionsView.ShowIndicator = True
                            Call Indicator(IndicatorWidth)
                        End If
                    End With
            End Select
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Finds the bar by BarName or caption, ignoring case, and takes the first match. No manager, a
    ''' blank name or no match all yield Nothing, which leads to the whole-manager menu.
    ''' </summary>
    Public Sub ListeAyar(ByVal IndicatorWidth As Integer, ByVal Footer As Boolean, ByVal sourceBarName As String)
        Dim barByName As Bar = Nothing
        If _barManager IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(sourceBarName) Then
            For Each b As Bar In _barManager.Bars
                If String.Equals(b.BarName, sourceBarName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(b.Text, sourceBarName, StringComparison.OrdinalIgnoreCase) Then
                    barByName = b
                    Exit For
                End If
            Next
        End If
        ListeAyar(IndicatorWidth, Footer, barByName)
    End Sub
    ''' <summary>
    ''' Lends the given bar to the two-argument preset for one call, then restores the previous bar
    ''' in Finally. The menu built during the call still keeps this bar, and a bar that is not
    ''' Nothing also replaces _barManager for good.
    ''' </summary>
    Public Sub ListeAyar(ByVal IndicatorWidth As Integer, ByVal Footer As Boolean, ByVal sourceBar As Bar)
        Dim previousSourceBar As Bar = _sourceBar
        _sourceBar = sourceBar

        Try
            ListeAyar(IndicatorWidth, Footer)
        Finally
            _sourceBar = previousSourceBar
        End Try
    End Sub
    ''' <summary>
    ''' Data-entry preset: editable cells, new rows typed at the bottom, Enter moving to the next
    ''' column, and sorting, filtering and grouping turned off so users cannot reorder rows through
    ''' the view. The footer is always shown; unlike ListeAyar no popup menu is built, and
    ''' exceptions are discarded.
    ''' </summary>
    Public Sub VeriListeAyar(ByVal IndicatorWidth As Integer)
        Try
            Select Case obj.GetType
                Case GetType(GridView)
                    With (TryCast(obj, GridView))
                        .Appearance.HeaderPanel.TextOptions.HAlignment = HorzAlignment.Center
                        .Appearance.HeaderPanel.ForeColor = Color.MediumBlue
                        .Appearance.HeaderPanel.Font = New Font("Calibri", 9, FontStyle.Bold)

                        .Appearance.HeaderPanel.Options.UseBackColor = True
                        .Appearance.HeaderPanel.Options.UseForeColor = True
                        .Appearance.HeaderPanel.Options.UseFont = True
                        .OptionsMenu.EnableColumnMenu = True 'Sütun Menüsü Kullan
                        .OptionsMenu.EnableFooterMenu = True 'Toplam Menüsü Kullan
                        .OptionsView.ColumnAutoWidth = False  'Kolonların Ekrana Sığdırmalı
                        .OptionsBehavior.AllowAddRows = 0
                        .OptionsCustomization.AllowFilter = False
                        .OptionsCustomization.AllowGroup = False
                        .OptionsCustomization.AllowSort = False
                        .OptionsNavigation.EnterMoveNextColumn = True
                        .OptionsBehavior.ReadOnly = False
                        .OptionsBehavior.Editable = True
                        .ColumnPanelRowHeight = 30
                        .OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Bottom
                        .OptionsView.ShowGroupPanel = False 'Sütun Sürükle-Grupla gizle
                        .OptionsMenu.ShowConditionalFormattingItem = True
                        .OptionsLayout.StoreAppearance = True
                        .OptionsLayout.StoreFormatRules = True
                        .OptionsView.EnableAppearanceEvenRow = True
                        .OptionsView.ColumnHeaderAutoHeight = DevExpress.Utils.DefaultBoolean.True 'Sütun Başlığından Yüksekliğini arttır
                        .OptionsBehavior.SummariesIgnoreNullValues = True
                        .OptionsView.ShowFooter = True
                        .OptionsCustomization.UseAdvancedCustomizationForm = DevExpress.Utils.DefaultBoolean.True 'Sütun özelleştirme parametreleri formu kullanımı
                        If IndicatorWidth = 0 Then
                            .OptionsView.ShowIndicator = False 'Indicator Kapat
                        Else
                            .OptionsView.ShowIndicator = True
                            Call Indicator(IndicatorWidth)
                        End If
                    End With
                Case GetType(TreeList)
                    With (TryCast(obj, TreeList))
                        .Appearance.HeaderPanel.TextOptions.HAlignment = HorzAlignment.Center
                        .Appearance.HeaderPanel.ForeColor = Color.MediumBlue
                        .Appearance.HeaderPanel.Font = New Font("Calibri", 9, FontStyle.Bold)
                        .Appearance.HeaderPanel.Options.UseBackColor = True
                        .Appearance.HeaderPanel.Options.UseForeColor = True
                        .Appearance.HeaderPanel.Options.UseFont = True
                        .OptionsMenu.EnableColumnMenu = True 'Sütun Menüsü Kullan
                        .OptionsMenu.EnableFooterMenu = True 'Toplam Menüsü Kullan
                        .OptionsCustomization.AllowFilter = False
                        .OptionsCustomization.AllowSort = False
                        .OptionsMenu.ShowConditionalFormattingItem = True
                        .OptionsLayout.StoreAppearance = True
                        .OptionsLayout.StoreFormatRules = True
                        .OptionsNavigation.EnterMovesNextColumn = True
                        .OptionsBehavior.ReadOnly = False
                        .OptionsBehavior.Editable = True
                        .ColumnPanelRowHeight = 30
                        .OptionsView.NewItemRowPosition = DevExpress.XtraTreeList.TreeListNewItemRowPosition.Bottom
                        .OptionsView.EnableAppearanceEvenRow = True
                        .OptionsView.ColumnHeaderAutoHeight = DevExpress.Utils.DefaultBoolean.True 'Sütun Başlığından Yüksekliğini arttır
                        .OptionsView.ShowSummaryFooter = True
                        .OptionsCustomization.UseAdvancedCustomizationForm = DevExpress.Utils.DefaultBoolean.True 'Sütun özelleştirme parametreleri formu kullanımı

                        If IndicatorWidth = 0 Then
                            .OptionsView.ShowIndicator = False 'Indicator Kapat
                        Else
                            .OptionsView.ShowIndicator = True
                            Call Indicator(IndicatorWidth)
                        End If
                    End With
            End Select
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Shared row-indicator painter: a data row with handle h shows h+1, so handle 0 shows 1,
    ''' aligned left. Group rows and the new-item row have negative handles and keep the default
    ''' indicator.
    ''' </summary>
    Private Sub Indicator(sender As Object, e As RowIndicatorCustomDrawEventArgs)
        Try
            If e.Info.IsRowIndicator And e.RowHandle >= 0 Then
                e.Info.DisplayText = (e.RowHandle + 1).ToString()
                e.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Only a right-click on the row indicator is taken over: the built-in menu is cancelled and
    ''' Popup is shown at the click, converted from grid coordinates to screen coordinates. Clicks
    ''' on headers, cells or the footer keep their built-in menus.
    ''' </summary>
    Private Sub PopupMenuShowing(sender As Object, e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs)
        Try

            If e.HitInfo.HitTest = GridHitTest.RowIndicator Then
                Dim src As New Point
                e.Allow = False
                Select Case obj.GetType
                    Case GetType(GridView)
                        src = CType(obj, GridView).GridControl.PointToScreen(e.Point)
                    Case GetType(BandedGridView)
                        src = CType(obj, BandedGridView).GridControl.PointToScreen(e.Point)
                End Select
                Popup.ShowPopup(src)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Shortcuts: Ctrl+Shift+D fits column widths, Ctrl+Delete deletes the focused row, Ctrl+Insert
    ''' inserts a blank row, Ctrl with Multiply or Oem8 duplicates a row, and Space on a decimal
    ''' column appends three zeros. Errors are discarded.
    ''' </summary>
    Private Sub EditorKeyDown(sender As Object, e As Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.D And e.Control And e.Shift Then
                Select Case obj.GetType
                    Case GetType(GridView)
                        CType(obj, GridView).BestFitColumns()
                    Case GetType(BandedGridView)
                        CType(obj, BandedGridView).BestFitColumns()
                    Case GetType(PivotGridControl)
                        CType(obj, PivotGridControl).BestFit()
                End Select
            End If
            If e.KeyCode = Keys.Delete And e.Control Then
                Select Case obj.GetType
                    Case GetType(GridView)
                        With CType(obj, GridView)
                            ' Negative handles mark group and new-item rows, which are not
                            ' deleted.
                            If Not .FocusedRowHandle < 0 Then
                                .DeleteRow(.FocusedRowHandle)
                            End If
                        End With
                    Case GetType(BandedGridView)
                        With CType(obj, BandedGridView)
                            If Not .FocusedRowHandle < 0 Then
                                .DeleteRow(.FocusedRowHandle)
                            End If
                        End With
                End Select
            End If
            If e.KeyCode = Keys.Insert And e.Control Then
                ArayaSatir(obj)
            End If
            If e.Control = True And (e.KeyCode = Keys.Multiply Or e.KeyCode = Keys.Oem8) Then
                ' The sender, not obj, is passed: when the key reaches the grid control's KeyDown,
                ' sender is the GridControl and CopyRow copies through its first view.
                CopyRow(sender)
            End If
            If e.KeyCode = Keys.Space Then
                Select Case obj.GetType
                    Case GetType(GridView)
                        With CType(obj, GridView)
                            If Not .FocusedColumn Is Nothing Then
                                If .FocusedColumn.ColumnType Is GetType(Decimal) Then
                                    ' EditingValue is joined with "000" as text and written back,
                                    ' so a whole value of 12 becomes 12000.
                                    .SetFocusedRowCellValue(.FocusedColumn, .EditingValue & "000")
                                End If
                            End If
                        End With
                End Select
            End If
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Duplicates the focused row: a new DataRow gets every column value and is inserted just below
    ''' it in the bound DataTable. Works on a GridView or on a GridControl through its first view;
    ''' any other type, a non-table source or a failure does nothing visible.
    ''' </summary>
    Public Shared Sub CopyRow(ByVal obj As Object)
        Try
            Dim objType As Type = obj.GetType
            Select Case objType
                Case GetType(GridView)
                    Dim gridView As GridView = TryCast(obj, GridView)
                    If Not gridView.FocusedRowHandle < 0 Then
                        Dim dataSource As DataTable = TryCast(gridView.GridControl.DataSource, DataTable)
                        ' The table row is taken at the focused handle's index, which is the
                        ' focused row only while the view shows the table in its own order,
                        ' unsorted, unfiltered and ungrouped.
                        Dim rowSource As DataRow = dataSource.Rows(gridView.FocusedRowHandle)
                        Dim rowNew As DataRow = dataSource.NewRow

                        For Each dc As DataColumn In dataSource.Columns
                            rowNew(dc) = rowSource(dc)
                        Next

                        dataSource.Rows.InsertAt(rowNew, gridView.FocusedRowHandle + 1)
                        ' AcceptChanges commits every pending change in the table, so the new row
                        ' and any earlier edits lose their Added or Modified state.
                        dataSource.AcceptChanges()
                    End If
                Case GetType(GridControl)
                    ' Only the control's first view is used, so a grid with several views copies
                    ' in view 0.
                    Dim gridView As GridView = CType(TryCast(obj, GridControl).Views(0), GridView)
                    If Not gridView.FocusedRowHandle < 0 Then
                        Dim dataSource As DataTable = TryCast(obj.DataSource, DataTable)
                        Dim rowSource As DataRow = dataSource.Rows(gridView.FocusedRowHandle)
                        Dim rowNew As DataRow = dataSource.NewRow

                        For Each dc As DataColumn In dataSource.Columns
                            rowNew(dc) = rowSource(dc)
                        Next

                        dataSource.Rows.InsertAt(rowNew, gridView.FocusedRowHandle + 1)
                        dataSource.AcceptChanges()
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a blank row above the focused row in the bound DataTable; on the first row or with
    ''' no data row focused it uses the view's AddNewRow instead. Unlike the other helpers, failures
    ''' are rethrown to the caller.
    ''' </summary>
    Public Shared Sub ArayaSatir(ByVal obj As Object)
        Try
            Dim dt As New DataTable
            Select Case obj.GetType
                Case GetType(GridView)
                    With (TryCast(obj, GridView))

                        If .FocusedRowHandle <= 0 Then
                            .AddNewRow()
                        Else
                            ' The data source is assigned straight to a DataTable variable, so a
                            ' grid bound to anything else throws here.
                            dt = .GridControl.DataSource
                            Dim drx As DataRow
                            drx = dt.NewRow
                            ' Example: with handle 3 focused, the blank row takes index 3 and the
                            ' old row moves to 4; the same index rule as CopyRow applies when the
                            ' view is sorted or filtered.
                            dt.Rows.InsertAt(drx, .FocusedRowHandle)
                            .GridControl.DataSource = dt
                        End If
                    End With
                Case GetType(BandedGridView)
                    With (TryCast(obj, BandedGridView))
                        If .FocusedRowHandle <= 0 Then
                            .AddNewRow()
                        Else
                            dt = .GridControl.DataSource
                            Dim drx As DataRow
                            drx = dt.NewRow
                            dt.Rows.InsertAt(drx, .FocusedRowHandle)
                            .GridControl.DataSource = dt
                        End If
                    End With
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Sets the target view and form name and builds the menu from the bar already held in
    ''' _sourceBar, or from the whole manager if none.
    ''' </summary>
    Public Sub InitializePopupMenu(ByVal target As Object, ByVal formName As String)
        _targetView = target
        _formName = formName
        InitializePopupMenuCore(_sourceBar)
    End Sub
    ''' <summary>
    ''' Keeps the given bar for later calls and, when it is not Nothing, adopts its manager as
    ''' _barManager.
    ''' </summary>
    Public Sub InitializePopupMenu(ByVal target As Object, ByVal formName As String, ByVal sourceBar As Bar)
        _targetView = target
        _formName = formName
        _sourceBar = sourceBar
        If sourceBar IsNot Nothing Then _barManager = sourceBar.Manager
        InitializePopupMenuCore(sourceBar)
    End Sub
    ''' <summary>
    ''' Same by-name lookup as the ListeAyar overload; if nothing matches, the Nothing bar makes the
    ''' menu use the whole manager and clears _sourceBar.
    ''' </summary>
    Public Sub InitializePopupMenu(ByVal target As Object, ByVal formName As String, ByVal sourceBarName As String)
        Dim barByName As Bar = Nothing
        If _barManager IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(sourceBarName) Then
            For Each b As Bar In _barManager.Bars
                If String.Equals(b.BarName, sourceBarName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(b.Text, sourceBarName, StringComparison.OrdinalIgnoreCase) Then
                    barByName = b
                    Exit For
                End If
            Next
        End If
        InitializePopupMenu(target, formName, barByName)
    End Sub
    ''' <summary>
    ''' Builds a fresh menu on each call: the layout helper, then the bar items, then the
    ''' save-layout and copy buttons last, then hooks PopupMenuShowing. Repeat calls leave earlier
    ''' menus and subscriptions in place.
    ''' </summary>
    Private Sub InitializePopupMenuCore(ByVal sourceBar As Bar)
        ' The layout helper is built from Islemler.LayoutPath and Islemler.KulKod, and only a
        ' GridView target is registered with it under the form name; the save button later hands
        ' it the same view and name.
        _layoutHelper = New Editors.SaveRestore(Islemler.LayoutPath, Islemler.KulKod)

        Dim gridView As GridView = TryCast(_targetView, GridView)
        If gridView IsNot Nothing Then
            _layoutHelper.EventObject(gridView, _formName)
        End If

        Popup = New DevExpress.XtraBars.PopupMenu(_barManager)

        ' The two fixed buttons belong to the same bar manager; the add helpers skip them by
        ' reference so they cannot appear twice, and they are linked once at the end instead.
        Dim barButtonItemKopyala As New DevExpress.XtraBars.BarButtonItem(_barManager, "Kopyala")
        barButtonItemKopyala.ImageOptions.Image = My.Resources.Resources.copy16
        AddHandler barButtonItemKopyala.ItemClick, AddressOf BarButtonItemKopyala_ItemClick

        Dim barButtonItemSablonuKaydet As New DevExpress.XtraBars.BarButtonItem(_barManager, "Şablonu Kaydet")
        barButtonItemSablonuKaydet.ImageOptions.Image = My.Resources.Resources.savelayout16
        AddHandler barButtonItemSablonuKaydet.ItemClick, AddressOf BarButtonItemSablonuKaydet_ItemClick

        ' No bar means every visible button of the manager is offered; a bar means only that bar's
        ' items, of any kind and visibility.
        If sourceBar Is Nothing Then
            AddBarManagerItemsToPopup(barButtonItemKopyala, barButtonItemSablonuKaydet)
        Else
            AddBarItemsToPopup(sourceBar, barButtonItemKopyala, barButtonItemSablonuKaydet)
        End If

        Popup.ItemLinks.Add(barButtonItemSablonuKaydet)
        Popup.ItemLinks.Add(barButtonItemKopyala)


        ' Exact-type match again: only GridView and BandedGridView targets get the indicator
        ' right-click menu.
        Select Case _targetView.GetType
            Case GetType(GridView)
                AddHandler CType(_targetView, GridView).PopupMenuShowing, New DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventHandler(AddressOf PopupMenuShowing)
            Case GetType(BandedGridView)
                AddHandler CType(_targetView, BandedGridView).PopupMenuShowing, New DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventHandler(AddressOf PopupMenuShowing)
        End Select

    End Sub
    ''' <summary>
    ''' Scans all manager items and adds only plain buttons that are always visible.
    ''' </summary>
    Private Sub AddBarManagerItemsToPopup(ByVal barButtonItemKopyala As DevExpress.XtraBars.BarButtonItem, ByVal barButtonItemSablonuKaydet As DevExpress.XtraBars.BarButtonItem)
        If _barManager Is Nothing Then Return

        For Each currentItem As BarItem In _barManager.Items
            AddBarButtonItemToPopup(currentItem, barButtonItemKopyala, barButtonItemSablonuKaydet)
        Next
    End Sub
    ''' <summary>
    ''' Tries three sources in turn and stops at the first that adds anything: the bar's current
    ''' item links, then its LinksPersistInfo entries, then manager items that have a link on this
    ''' bar. If all three add nothing, the menu holds only the two fixed buttons.
    ''' </summary>
    Private Sub AddBarItemsToPopup(ByVal sourceBar As Bar, ByVal barButtonItemKopyala As DevExpress.XtraBars.BarButtonItem, ByVal barButtonItemSablonuKaydet As DevExpress.XtraBars.BarButtonItem)
        Dim addedItemCount As Integer = 0

        For Each itemLink As BarItemLink In sourceBar.ItemLinks
            If AddBarItemToPopup(itemLink.Item, barButtonItemKopyala, barButtonItemSablonuKaydet) Then
                addedItemCount += 1
            End If
        Next

        If addedItemCount = 0 Then
            ' Persisted link info can list items when the live link collection is still empty;
            ' entries whose item is not a BarItem come through as Nothing and are skipped.
            For Each persistInfo In sourceBar.LinksPersistInfo
                Dim item As BarItem = TryCast(persistInfo.Item, BarItem)
                If AddBarItemToPopup(item, barButtonItemKopyala, barButtonItemSablonuKaydet) Then
                    addedItemCount += 1
                End If
            Next
        End If

        If addedItemCount = 0 AndAlso _barManager IsNot Nothing Then
            For Each currentItem As BarItem In _barManager.Items
                If IsItemLinkedToBar(currentItem, sourceBar) Then
                    If AddBarItemToPopup(currentItem, barButtonItemKopyala, barButtonItemSablonuKaydet) Then
                        addedItemCount += 1
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Filter for the whole-manager case: non-button items such as sub-menus and static items are
    ''' left out, as are buttons not set to always visible.
    ''' </summary>
    Private Sub AddBarButtonItemToPopup(ByVal item As BarItem, ByVal barButtonItemKopyala As DevExpress.XtraBars.BarButtonItem, ByVal barButtonItemSablonuKaydet As DevExpress.XtraBars.BarButtonItem)
        Dim buttonItem As BarButtonItem = TryCast(item, BarButtonItem)
        If buttonItem Is Nothing Then Return
        If buttonItem Is barButtonItemKopyala OrElse buttonItem Is barButtonItemSablonuKaydet Then Return
        If item.Visibility <> BarItemVisibility.Always Then Return

        Popup.ItemLinks.Add(buttonItem)
    End Sub
    ''' <summary>
    ''' Filter for the bar case: any item type and visibility is accepted; only Nothing and the two
    ''' fixed buttons are refused, and the result tells the caller whether a link was added.
    ''' </summary>
    Private Function AddBarItemToPopup(ByVal item As BarItem, ByVal barButtonItemKopyala As DevExpress.XtraBars.BarButtonItem, ByVal barButtonItemSablonuKaydet As DevExpress.XtraBars.BarButtonItem) As Boolean
        If item Is Nothing OrElse item Is barButtonItemKopyala OrElse item Is barButtonItemSablonuKaydet Then
            Return False
        End If

        Popup.ItemLinks.Add(item)
        Return True
    End Function
    ''' <summary>
    ''' True when any of the item's links sits on the given bar; Nothing for either argument gives
    ''' False.
    ''' </summary>
    Private Function IsItemLinkedToBar(ByVal item As BarItem, ByVal sourceBar As Bar) As Boolean
        If item Is Nothing OrElse sourceBar Is Nothing Then Return False

        For Each link As BarItemLink In item.Links
            If link IsNot Nothing AndAlso link.Bar Is sourceBar Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Saves layout only for a GridView target, through the helper built in InitializePopupMenuCore
    ''' under the same form name.
    ''' </summary>
    Private Sub BarButtonItemSablonuKaydet_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim gridView As GridView = TryCast(_targetView, GridView)
        If gridView Is Nothing Then Return

        _layoutHelper.Save(gridView, _formName)
    End Sub
    ''' <summary>
    ''' Copies the focused cell's value as text, reading obj rather than _targetView. A cell holding
    ''' Nothing copies nothing, and a DBNull cell turns into an empty string, which
    ''' Clipboard.SetText rejects; the catch drops that error and the clipboard keeps its old
    ''' content.
    ''' </summary>
    Private Sub BarButtonItemKopyala_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Select Case obj.GetType
                Case GetType(GridView)
                    With CType(obj, GridView)
                        If .FocusedRowHandle >= 0 AndAlso .FocusedColumn IsNot Nothing Then
                            ' Get the value of the focused cell
                            Dim strCellValue As Object = .GetRowCellValue(.FocusedRowHandle, .FocusedColumn)

                            ' Copy the value to the clipboard
                            If strCellValue IsNot Nothing Then Clipboard.SetText(strCellValue.ToString)
                        End If
                    End With
                Case GetType(BandedGridView)
                    With CType(obj, BandedGridView)
                        If .FocusedRowHandle >= 0 AndAlso .FocusedColumn IsNot Nothing Then
                            ' Get the value of the focused cell
                            Dim strCellValue As Object = .GetRowCellValue(.FocusedRowHandle, .FocusedColumn)
                            ' Copy the value to the clipboard
                            If strCellValue IsNot Nothing Then Clipboard.SetText(strCellValue.ToString)
                        End If
                    End With
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Exports the view to a new DataTable with one text column per distinct, non-empty FieldName,
    ''' hidden columns included, and one row per selected row or per data row. Values are stored
    ''' through the text columns, so numbers and dates come out as strings.
    ''' </summary>
    Public Function SeciliSutunlariGetir(ByVal Selected As Boolean) As DataTable
        Dim dt As New DataTable

        ' Kolon bilgilerini al
        Dim colList As New List(Of DevExpress.XtraGrid.Columns.GridColumn)

        ' Veri bilgilerini al
        For Each column As DevExpress.XtraGrid.Columns.GridColumn In obj.Columns
            ' When two grid columns share a FieldName, only the first is exported, since colList
            ' records just the columns that got a table column.
            If Not String.IsNullOrEmpty(column.FieldName) AndAlso Not dt.Columns.Contains(column.FieldName) Then
                ' Eğer kolon adı boş veya daha önce eklenmişse, kolonu tekrar eklememek için kontrol yap
                dt.Columns.Add(column.FieldName)
                colList.Add(column)
            End If
        Next

        If Selected Then
            ' Rows come in the order GetSelectedRows returns them; with nothing selected only the
            ' columns are returned.
            For Each rowIndex As Integer In obj.GetSelectedRows
                Dim rowValues As New List(Of Object)
                For Each col As DevExpress.XtraGrid.Columns.GridColumn In colList
                    Dim value = obj.GetRowCellValue(rowIndex, col.FieldName)
                    rowValues.Add(value)
                Next
                ' Seçili satırdan verileri alın
                dt.Rows.Add(rowValues.ToArray())
            Next
        Else
            ' Rows are read by data row handle from 0 to DataRowCount - 1, so group rows are left
            ' out, rows in collapsed groups are kept, and the order follows the view's handles
            ' rather than the table. With no rows, only the column structure is returned.
            For rowIndex As Integer = 0 To obj.DataRowCount - 1
                Dim rowValues As New List(Of Object)
                For Each col As DevExpress.XtraGrid.Columns.GridColumn In colList
                    Dim value = obj.GetRowCellValue(rowIndex, col.FieldName)
                    rowValues.Add(value)
                Next
                dt.Rows.Add(rowValues.ToArray())
            Next
        End If

        Return dt
    End Function
End Class
End Namespace
