Imports ElleVel.Obredex.Views
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraTreeList

''' <summary>
''' Applies the Grid helper to views filled by Izgara with the S1..S3 sample rows, under the Turkish
''' culture. It covers list settings, row moves, keyboard shortcuts and row copying.
''' </summary>
Public Class GridTests
    Implements IDisposable

    Public Sub New()
        TurkceKultur()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
    End Sub

    ''' <summary>
    ''' Joins the KOD of every row in row-handle order with commas. An empty new row shows as an
    ''' empty entry, as in "S1,S2,,S2,S3".
    ''' </summary>
    Private Shared Function Kodlar(v As GridView) As String
        Return String.Join(",", Enumerable.Range(0, v.RowCount).Select(Function(h) v.GetRowCellValue(h, "KOD")))
    End Function

    <Fact>
    Public Sub Indicator_SatirlariNumaralar()
        Dim v As New GridView
        Dim grid = Izgara(v)
        ' Indicator is set up before the test's handler is added, so that handler runs second and
        ' records the text Grid set. Numbering starts at 1 for handle 0, and negative handles are
        ' filtered out.
        Call New Grid(v).Indicator(30)
        Dim yazilan As New List(Of String)
        AddHandler v.CustomDrawRowIndicator, Sub(s, e) If e.RowHandle >= 0 Then yazilan.Add(e.Info.DisplayText)
        grid.Refresh()
        Assert.Equal({"1", "2", "3"}, yazilan.Take(3))
        Assert.Equal(30, v.IndicatorWidth)

        Dim agac As New TreeList With {.DataSource = OrnekVeri.Tablo(), .Dock = DockStyle.Fill}
        grid.FindForm().Controls.Add(agac)
        agac.BringToFront()
        ' Grid also takes a TreeList, whose nodes are numbered the same way.
        Call New Grid(agac).Indicator(30)
        Dim dugumler As New List(Of String)
        AddHandler agac.CustomDrawNodeIndicator, Sub(s, e) dugumler.Add(e.Info.DisplayText)
        agac.Refresh()
        Assert.Equal({"1", "2", "3"}, dugumler.Take(3))
    End Sub

    <Fact>
    Public Sub UpRowDownRow_OdakliSatiriTasir()
        Dim v As New GridView
        Izgara(v)
        ' Focus is on S3 at handle 2. UpRow swaps it with S2 and focus follows to 1, and DownRow
        ' swaps it back.
        v.FocusedRowHandle = 2
        Call New Grid(v).UpRow()
        Assert.Equal("S1,S3,S2", Kodlar(v))
        Assert.Equal(1, v.FocusedRowHandle)
        Call New Grid(v).DownRow()
        Assert.Equal("S1,S2,S3", Kodlar(v))
        Assert.Equal(2, v.FocusedRowHandle)
        ' The first row has nothing above it.
        v.FocusedRowHandle = 0
        Call New Grid(v).UpRow()
        Assert.Equal("S1,S2,S3", Kodlar(v))
    End Sub

    <Fact>
    Public Sub ListeAyar_SaltOkunurDuzenVeSagTikMenusu()
        Dim klasor = GeciciKlasor()
        ' The layout file is named user code, section and view name joined by "_", which is
        ' checked below as 7_Stok_gridView1.
        Islemler.LayoutPath = klasor
        Islemler.KulKod = "7"
        Dim v As New GridView With {.Name = "gridView1"}
        Dim grid = Izgara(v)
        Dim bm As New BarManager With {.Form = grid.FindForm()}
        Dim yazdir As New BarButtonItem(bm, "Yazdır")
        ' A never-visible item, to show that only visible manager buttons reach the menu.
        Dim gizli As New BarButtonItem(bm, "Gizli") With {.Visibility = BarItemVisibility.Never}
        Dim g As New Grid(v, bm, "Stok")
        ' ListeAyar(25, True) makes the view read-only and adds the auto-filter row, the footer
        ' and a 25-pixel indicator.
        g.ListeAyar(25, True)
        Assert.False(v.OptionsBehavior.Editable)
        Assert.True(v.OptionsView.ShowAutoFilterRow)
        Assert.True(v.OptionsView.ShowFooter)
        Assert.Equal(25, v.IndicatorWidth)

        ' A right click on the row indicator opens the menu: the manager's shown buttons, then the two of the list.
        Tikla(grid, MouseButtons.Right, New Point(5, 30))
        ' The pause gives the popup time to open before it is looked up.
        Bekle(100)
        Dim menu = AcikForm(Of PopupMenuForm)()
        Assert.Equal({"Yazdır", "Şablonu Kaydet", "Kopyala"}, menu.Menu.ItemLinks.Select(Function(l) l.Item.Caption))
        ' Item 1 is "Şablonu Kaydet", which writes the layout file.
        menu.Menu.ItemLinks(1).Item.PerformClick()
        Assert.True(My.Computer.FileSystem.FileExists(klasor & "\7_Stok_gridView1"))
        ' A right click on a cell keeps the view's own menu.
        menu.Close()
        Tikla(grid, MouseButtons.Right, New Point(100, 30))
        Bekle(100)
        Assert.Null(AcikForm(Of PopupMenuForm)())

        Dim veri As New GridView
        ' VeriListeAyar sets up an editable entry list with no indicator and the new row at the
        ' bottom.
        Call New Grid(veri).VeriListeAyar(0)
        Assert.True(veri.OptionsBehavior.Editable)
        Assert.False(veri.OptionsView.ShowIndicator)
        Assert.Equal(NewItemRowPosition.Bottom, veri.OptionsView.NewItemRowPosition)

        ' An advanced banded list shows its totals footer too.
        Dim bantli As New AdvBandedGridView
        Call New Grid(bantli).ListeAyar(0, True)
        Assert.True(bantli.OptionsView.ShowFooter)
    End Sub

    <Fact>
    Public Sub EditSettings_Kisayollar()
        Dim v As New GridView
        Dim grid = Izgara(v)
        Call New Grid(v).EditSettings()
        v.FocusedRowHandle = 1
        ' With S2 focused, Ctrl+* duplicates it just below.
        Tus(grid, Keys.Control Or Keys.Multiply)
        Assert.Equal("S1,S2,S2,S3", Kodlar(v))
        v.FocusedRowHandle = 2
        ' Ctrl+Insert at handle 2 inserts an empty row there, and Ctrl+Delete then removes the
        ' focused row, which is that empty one.
        Tus(grid, Keys.Control Or Keys.Insert)
        Assert.Equal("S1,S2,,S2,S3", Kodlar(v))
        Tus(grid, Keys.Control Or Keys.Delete)
        Assert.Equal("S1,S2,S2,S3", Kodlar(v))

        ' Space in the editor of a decimal cell appends three zeros.
        v.FocusedRowHandle = 0
        v.FocusedColumn = v.Columns("TUTAR")
        v.ShowEditor()
        ' The open cell editor is the only TextBox among the grid's controls.
        Dim editor = Tum(grid).OfType(Of TextBox).Single()
        editor.Text = "12"
        ' Typing "12" and then a space gives 12000.
        Tus(editor, Keys.Space)
        Assert.Equal(12000D, v.GetRowCellValue(0, "TUTAR"))

        v.Columns("ADI").Width = 300
        ' Ctrl+Shift+D shrinks the widened ADI column below 300.
        Tus(grid, Keys.Control Or Keys.Shift Or Keys.D)
        Assert.True(v.Columns("ADI").Width < 300)
    End Sub

    <Fact>
    Public Sub CopyRowArayaSatirSeciliSutunlar()
        Dim v As New BandedGridView
        Izgara(v)
        v.FocusedRowHandle = 0
        ' CopyRow takes a grid control whose main view is a plain grid view.
        Dim duz As New GridView
        Dim kontrol = Izgara(duz)
        duz.FocusedRowHandle = 2
        ' The focused S3 is copied to the end, giving S1,S2,S3,S3.
        Grid.CopyRow(kontrol)
        Assert.Equal("S1,S2,S3,S3", Kodlar(duz))
        ' At the first row ArayaSatir adds a new row through the view.
        Grid.ArayaSatir(v)
        Assert.Equal(4, v.RowCount)
        Assert.Equal(3, v.FocusedRowHandle)

        v.OptionsSelection.MultiSelect = True
        v.SelectRow(1)
        v.SelectRow(2)
        v.Columns("BOLGE").Visible = False
        ' With True, only the selected rows S2 and S3 are returned, with every source column
        ' including the hidden BOLGE.
        Dim secili = New Grid(v).SeciliSutunlariGetir(True)
        Assert.Equal({"KOD", "ADI", "BOLGE", "TUTAR"}, secili.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"S2", "S3"}, secili.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("KOD"))))
        ' With False, all rows are returned: three plus the one ArayaSatir added.
        Assert.Equal(4, New Grid(v).SeciliSutunlariGetir(False).Rows.Count)
    End Sub

End Class
