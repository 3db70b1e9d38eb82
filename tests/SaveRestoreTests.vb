Imports ElleVel.Obredex.Editors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraGrid.Views.Tile
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars.Docking

''' <summary>
''' Each test gets its own new temporary Layout folder and user code "42"; Dispose closes any forms
''' a test leaves open.
''' </summary>
Public Class SaveRestoreTests
    Implements IDisposable

    Private ReadOnly klasor As String = System.IO.Path.Combine(GeciciKlasor(), "Layout")
    Private ReadOnly sr As New SaveRestore(klasor, "42")

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
    End Sub

    ''' <summary>The file Save writes for a control: folder\user_form_control.</summary>
    Private Function Dosya(kontrol As String) As String
        ' For example, gridView1 on form Siparis is saved to Layout\42_Siparis_gridView1.
        Return klasor & "\" & "42_Siparis_" & kontrol
    End Function

    ''' <summary>
    ''' Every view gets the same name, so a later instance finds the file an earlier one saved.
    ''' </summary>
    Private Shared Function Gorunum(Of T As {ColumnView, New})() As T
        Dim v As New T With {.Name = "gridView1"}
        Izgara(v)
        Return v
    End Function

    ''' <summary>
    ''' Lists the shown columns in display order as field:width, leaving hidden columns out.
    ''' </summary>
    Private Shared Function Sira(v As ColumnView) As String
        Return String.Join(",", v.Columns.Shown().Select(Function(c) c.FieldName & ":" & c.Width))
    End Function

    <Fact>
    Public Sub EventObject_DegisinceKaydederAcilincaGeriYukler()
        Dim ilk = Gorunum(Of GridView)()
        sr.EventObject(ilk, "Siparis")
        ' Registering alone writes nothing; the file appears only after the first layout change.
        Assert.False(My.Computer.FileSystem.FileExists(Dosya("gridView1")))
        ilk.Columns("TUTAR").VisibleIndex = 0
        Assert.True(My.Computer.FileSystem.FileExists(Dosya("gridView1")))
        ilk.Columns("ADI").Width = 140
        ilk.Columns("BOLGE").Visible = False

        Dim ikinci = Gorunum(Of GridView)()
        ' A new view starts in its default order, with every column 75 wide.
        Assert.Equal("KOD:75,ADI:75,BOLGE:75,TUTAR:75", Sira(ikinci))
        sr.EventObject(ikinci, "Siparis")
        ' EventObject restores the saved layout: TUTAR moved first, ADI widened to 140 and BOLGE
        ' hidden.
        Assert.Equal("TUTAR:75,KOD:75,ADI:140", Sira(ikinci))
        ' Adding a format rule saves too.
        ikinci.Columns("KOD").Visible = False
        ' Only this rule is added after KOD is hidden, yet the third view lacks KOD, so each save
        ' carries the whole current layout.
        ikinci.FormatConditions.Add(New DevExpress.XtraGrid.StyleFormatCondition With {.Expression = "[TUTAR] > 10"})
        Dim ucuncu = Gorunum(Of GridView)()
        sr.Restore(ucuncu, "Siparis")
        Assert.Equal("TUTAR:75,ADI:140", Sira(ucuncu))
    End Sub

    <Fact>
    Public Sub SaveRestore_DigerGridGorunumleri()
        Dim olusturucular As New List(Of Func(Of ColumnView)) From {
            Function() Gorunum(Of BandedGridView)(), Function() Gorunum(Of AdvBandedGridView)(), Function() Gorunum(Of CardView)(), Function() Gorunum(Of TileView)()}
        For Each olustur In olusturucular
            Dim ilk = olustur()
            ilk.Columns("BOLGE").VisibleIndex = 0
            ilk.Columns("KOD").Visible = False
            ilk.Columns("TUTAR").Width = 90
            ' CallByName binds late, so the Save overload is chosen by the view's runtime type,
            ' even though olustur returns ColumnView.
            CallByName(sr, "Save", CallType.Method, ilk, "Siparis")
            Dim ikinci = olustur()
            CallByName(sr, "Restore", CallType.Method, ikinci, "Siparis")
            ' Each of the four view types must restore the moved, hidden and widened columns.
            Assert.Equal("BOLGE:75,ADI:75,TUTAR:90", Sira(ikinci))
        Next
    End Sub

    <Fact>
    Public Sub SaveRestore_PivotTreeSplitDock()
        Dim pivot = Function()
                        Dim p As New PivotGridControl With {.Name = "pivot1", .DataSource = OrnekVeri.Tablo()}
                        p.Fields.Add("BOLGE", PivotArea.RowArea)
                        p.Fields.Add("TUTAR", PivotArea.DataArea)
                        Return p
                    End Function
        Dim p1 = pivot()
        sr.EventObject(p1, "Siparis")
        p1.Fields("TUTAR").Width = 130
        Dim p2 = pivot()
        sr.EventObject(p2, "Siparis")
        ' The width change is saved on its own, with no explicit Save, and a pivot of the same
        ' name reads it back.
        Assert.Equal(130, p2.Fields("TUTAR").Width)

        Dim agac = Function() New TreeList With {.Name = "tree1", .DataSource = OrnekVeri.Tablo()}
        Dim t1 = agac()
        sr.EventObject(t1, "Siparis")
        t1.Columns("ADI").VisibleIndex = 0
        Dim t2 = agac()
        sr.EventObject(t2, "Siparis")
        Assert.Equal("ADI,KOD,BOLGE,TUTAR", String.Join(",", t2.Columns.Shown().Select(Function(c) c.FieldName)))

        Dim bolme = Function() New SplitContainerControl With {.Name = "split1"}
        Dim s1 = bolme()
        sr.EventObject(s1, "Siparis")
        s1.SplitterPosition = 120
        Dim s2 = bolme()
        sr.EventObject(s2, "Siparis")
        Assert.Equal(120, s2.SplitterPosition)

        Dim yerlesim = Function()
                           ' The manager has no name, and its file ends in DockManager1, as the
                           ' last assert shows.
                           Dim d As New DockManager With {.Form = New Form}
                           d.AddPanel(DockingStyle.Left)
                           Return d
                       End Function
        Dim d1 = yerlesim()
        sr.EventObject(d1, "Siparis")
        d1.Panels(0).Dock = DockingStyle.Right
        d1.Panels(0).Visibility = DockVisibility.AutoHide
        Dim d2 = yerlesim()
        sr.EventObject(d2, "Siparis")
        Assert.Equal(DockingStyle.Right, d2.Panels(0).Dock)
        ' Both the dock side and the auto-hide visibility survive the round trip.
        Assert.Equal(DockVisibility.AutoHide, d2.Panels(0).Visibility)
        Assert.True(My.Computer.FileSystem.FileExists(Dosya("DockManager1")))
    End Sub

End Class
