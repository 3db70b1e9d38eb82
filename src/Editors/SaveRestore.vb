' Keeps per-user layouts of DevExpress grid views, tree lists, pivot grids, split containers and
' dock managers in XML files. It restores a saved layout when a control is attached and rewrites
' the file whenever the user changes that layout. The constructor must run first: it sets the
' shared folder and user code and creates the folder. Each EventObject overload turns on the
' control's layout store options where it has them, records the control's form name in _names,
' applies any saved file and only then subscribes layout-change events to ColumnChanged.
' ColumnChanged looks the sender up in _names and dispatches by exact runtime type to the matching
' Save overload, which writes the same path that Restore reads.
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Tile
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars.Docking

Namespace Editors
''' <summary>
''' Editor Layout Save Restore Sınıfı
''' </summary>
Public Class SaveRestore

#Region "Properties"
    ''' <summary>
    ''' These backing values are Shared, so the folder, user code and last form name are common to
    ''' every instance; constructing a second instance with another path or user changes where
    ''' controls attached through the first one are saved.
    ''' </summary>
    Private Shared Property _SaveRestorePath As String
    Private Shared Property _KulKod As String
    Private Shared Property _name As String
    ' Form name each control attached to this instance was registered with.
    Private ReadOnly _names As New Dictionary(Of Object, String)
    ''' <summary>
    ''' Formun bulunduğu program adı gibi bir bağımsız birimi ayırt etmek için kullanılır.
    ''' </summary>

#End Region

#Region "Functions"
    ''' <summary>
    ''' Restore runs before the handlers are added, so layout changes made by applying the saved
    ''' file do not fire ColumnChanged and are not written straight back.
    ''' </summary>
    Public Sub EventObject(ByVal viewObject As GridView, ByVal name As String)
        viewObject.OptionsLayout.StoreAppearance = True
        viewObject.OptionsLayout.StoreFormatRules = True
        viewObject.OptionsLayout.StoreDataSettings = True
        ' FormName only keeps the most recent name across all registrations; ColumnChanged reads
        ' the per-control name in _names instead, so controls from different forms keep their own
        ' file names.
        FormName = name
        ' Indexer assignment rather than Add, so attaching the same control again replaces its
        ' name instead of throwing a duplicate-key error.
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.ColumnPositionChanged, AddressOf ColumnChanged
        AddHandler viewObject.ColumnWidthChanged, AddressOf ColumnChanged
        ' The collection raises this event with itself as sender, so the lambda passes the view
        ' instead; otherwise the lookup in _names would not find it.
        AddHandler viewObject.FormatConditions.CollectionChanged, Sub(s, e) ColumnChanged(viewObject, e)
    End Sub
    Public Sub EventObject(ByVal viewObject As BandedGridView, ByVal name As String)
        viewObject.OptionsLayout.StoreAppearance = True
        viewObject.OptionsLayout.StoreFormatRules = True
        viewObject.OptionsLayout.StoreDataSettings = True
        FormName = name
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.ColumnPositionChanged, AddressOf ColumnChanged
        AddHandler viewObject.ColumnWidthChanged, AddressOf ColumnChanged
        AddHandler viewObject.FormatConditions.CollectionChanged, Sub(s, e) ColumnChanged(viewObject, e)
    End Sub
    Public Sub EventObject(ByVal viewObject As AdvBandedGridView, ByVal name As String)
        viewObject.OptionsLayout.StoreAppearance = True
        viewObject.OptionsLayout.StoreFormatRules = True
        viewObject.OptionsLayout.StoreDataSettings = True
        FormName = name
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.ColumnPositionChanged, AddressOf ColumnChanged
        AddHandler viewObject.ColumnWidthChanged, AddressOf ColumnChanged
        AddHandler viewObject.FormatConditions.CollectionChanged, Sub(s, e) ColumnChanged(viewObject, e)
    End Sub
    ''' <summary>
    ''' Tile and card views hook only column position and format-condition changes; no column width
    ''' event is subscribed for them.
    ''' </summary>
    Public Sub EventObject(ByVal viewObject As TileView, ByVal name As String)
        viewObject.OptionsLayout.StoreAppearance = True
        viewObject.OptionsLayout.StoreFormatRules = True
        viewObject.OptionsLayout.StoreDataSettings = True
        FormName = name
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.ColumnPositionChanged, AddressOf ColumnChanged
        AddHandler viewObject.FormatConditions.CollectionChanged, Sub(s, e) ColumnChanged(viewObject, e)
    End Sub
    Public Sub EventObject(ByVal viewObject As CardView, ByVal name As String)
        viewObject.OptionsLayout.StoreAppearance = True
        viewObject.OptionsLayout.StoreFormatRules = True
        viewObject.OptionsLayout.StoreDataSettings = True
        FormName = name
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.ColumnPositionChanged, AddressOf ColumnChanged
        AddHandler viewObject.FormatConditions.CollectionChanged, Sub(s, e) ColumnChanged(viewObject, e)
    End Sub
    ''' <summary>
    ''' The pivot grid has no format-condition hook here; both width events go to ColumnChanged,
    ''' whose Object and EventArgs parameters accept these events through VB's relaxed delegate
    ''' conversion.
    ''' </summary>
    Public Sub EventObject(ByVal viewObject As PivotGridControl, ByVal name As String)
        viewObject.OptionsLayout.StoreAppearance = True
        viewObject.OptionsLayout.StoreFormatRules = True
        viewObject.OptionsLayout.StoreDataSettings = True
        FormName = name
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.CustomColumnWidth, AddressOf ColumnChanged
        AddHandler viewObject.FieldWidthChanged, AddressOf ColumnChanged
    End Sub
    Public Sub EventObject(ByVal viewObject As TreeList, ByVal name As String)
        viewObject.OptionsLayout.StoreAppearance = True
        ' TreeList layout options type these two flags as DefaultBoolean, unlike the grid views,
        ' where they are plain Boolean.
        viewObject.OptionsLayout.StoreFormatRules = DevExpress.Utils.DefaultBoolean.True
        viewObject.OptionsLayout.StoreDataSettings = DevExpress.Utils.DefaultBoolean.True
        FormName = name
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.ColumnPositionChanged, AddressOf ColumnChanged
        AddHandler viewObject.ColumnWidthChanged, AddressOf ColumnChanged
        AddHandler viewObject.FormatConditions.CollectionChanged, Sub(s, e) ColumnChanged(viewObject, e)
    End Sub
    ''' <summary>
    ''' No layout store options are set for split containers; a save is triggered both while the
    ''' splitter moves and when its position changes.
    ''' </summary>
    Public Sub EventObject(ByVal viewObject As SplitContainerControl, ByVal name As String)
        FormName = name
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.SplitterMoving, AddressOf ColumnChanged
        AddHandler viewObject.SplitterPositionChanged, AddressOf ColumnChanged
    End Sub
    ''' <summary>
    ''' The dock manager is saved when a panel is expanded, collapsed, docked or resized, or when
    ''' its tabs change position.
    ''' </summary>
    Public Sub EventObject(ByVal viewObject As DockManager, ByVal name As String)
        FormName = name
        _names(viewObject) = name
        Restore(viewObject, name)
        AddHandler viewObject.TabsPositionChanged, AddressOf ColumnChanged
        AddHandler viewObject.Expanded, AddressOf ColumnChanged
        AddHandler viewObject.EndDocking, AddressOf ColumnChanged
        AddHandler viewObject.EndSizing, AddressOf ColumnChanged
        AddHandler viewObject.Collapsed, AddressOf ColumnChanged
    End Sub
    ''' <summary>
    ''' Any exception is discarded here, including the lookup of a sender never passed to
    ''' EventObject and any write failure rethrown by Save, so a failed save does not surface from
    ''' the UI event.
    ''' </summary>
    Private Sub ColumnChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim FormName As String = _names(sender)
            ' The type comparison is exact, so an instance of a class derived from one of these
            ' types matches no branch, and its changes are not saved.
            If sender.GetType() = GetType(GridView) Then
                Dim view As GridView = TryCast(sender, GridView)
                ' The form name is the one this control was registered with when it was
                ' attached.
                Save(view, FormName)
            ElseIf sender.GetType() = GetType(BandedGridView) Then
                ' The variable is typed GridView, so overload resolution picks Save(GridView) for
                ' both banded view kinds; that overload builds the path the same way, so the
                ' result is the same file.
                Dim view As GridView = TryCast(sender, BandedGridView)
                Save(view, FormName)
            ElseIf sender.GetType() = GetType(AdvBandedGridView) Then
                Dim view As GridView = TryCast(sender, AdvBandedGridView)
                Save(view, FormName)
            ElseIf sender.GetType() = GetType(TileView) Then
                Dim view As TileView = TryCast(sender, TileView)
                Save(view, FormName)
            ElseIf sender.GetType() = GetType(CardView) Then
                Dim view As CardView = TryCast(sender, CardView)
                Save(view, FormName)
            ElseIf sender.GetType() = GetType(TreeList) Then
                Dim view As TreeList = TryCast(sender, TreeList)
                Save(view, FormName)
            ElseIf sender.GetType() = GetType(PivotGridControl) Then
                Dim view As PivotGridControl = TryCast(sender, PivotGridControl)
                Save(view, FormName)
            ElseIf sender.GetType() = GetType(SplitContainerControl) Then
                Dim view As SplitContainerControl = TryCast(sender, SplitContainerControl)
                Save(view, FormName)
            ElseIf sender.GetType() = GetType(DockManager) Then
                Dim view As DockManager = TryCast(sender, DockManager)
                Save(view, FormName)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The shared values are assigned before validation, so even a rejected call overwrites the
    ''' folder and user code. An empty or Nothing path (VB compares Nothing as equal to the empty
    ''' string) throws; otherwise the folder is created if it is missing, along with any missing
    ''' parent folders.
    ''' </summary>
    Public Sub New(ByVal Path As String, ByVal UserId As String)
        SaveRestorePath = Path
        KulKod = UserId
        If Path <> "" Then
            If My.Computer.FileSystem.DirectoryExists(Path) = True Then
            Else
                My.Computer.FileSystem.CreateDirectory(Path)
            End If
        Else
            Throw New Exception("Lütfen Path Değeri Gönderiniz...")
        End If
    End Sub
#Region "Save Part"
    Public Shared Property SaveRestorePath() As String
        Get
            Return _SaveRestorePath
        End Get
        Set(ByVal value As String)
            _SaveRestorePath = value
        End Set
    End Property
    ''' <summary>
    ''' Written by every EventObject call and read by no save or restore, so it reports only the
    ''' last name registered through any instance.
    ''' </summary>
    Public Shared Property FormName() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Public Shared Property KulKod() As String
        Get
            Return _KulKod
        End Get
        Set(ByVal value As String)
            _KulKod = value
        End Set
    End Property
    Public Sub Save(ByVal viewObject As GridView, ByVal Name As String)
        Try
            ' Example: folder C:\Layouts, user U1, Name Orders and a view named gridView1 give
            ' C:\Layouts\U1_Orders_gridView1, with no file extension. An empty view Name gives a
            ' path ending in an underscore, and every unnamed view of that form shares that file.
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            ' Exceptions from the write propagate to the caller; when the call comes from
            ' ColumnChanged, that method's empty catch absorbs them.
            Throw ex
        End Try
    End Sub
    Public Sub Save(ByVal viewObject As BandedGridView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Save(ByVal viewObject As AdvBandedGridView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Save(ByVal viewObject As CardView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Save(ByVal viewObject As TileView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Save(ByVal viewObject As PivotGridControl, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Save(ByVal viewObject As TreeList, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Save(ByVal viewObject As SplitContainerControl, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Save(ByVal viewObject As DockManager, ByVal Name As String)
        Try
            ' The dock manager file uses the fixed suffix DockManager1 instead of the component's
            ' name, so only the form name and user code tell two dock managers' files apart.
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & "DockManager1"
            viewObject.SaveLayoutToXml(xmlpath)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region
#Region "Restore "
    ''' <summary>
    ''' Reads the same path that the matching Save writes. When no file exists yet, as on a user's
    ''' first run, the control keeps its current layout and nothing is thrown.
    ''' </summary>
    Public Sub Restore(ByVal viewObject As GridView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            ' The existence check only skips a missing file; a file that exists but cannot be read
            ' or applied still throws to the caller, which is EventObject when the call comes from
            ' attaching.
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Restore(ByVal viewObject As BandedGridView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Restore(ByVal viewObject As AdvBandedGridView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Restore(ByVal viewObject As CardView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Restore(ByVal viewObject As TileView, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Restore(ByVal viewObject As TreeList, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Restore(ByVal viewObject As PivotGridControl, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Restore(ByVal viewObject As SplitContainerControl, ByVal Name As String)
        Try
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & viewObject.Name
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub Restore(ByVal viewObject As DockManager, ByVal Name As String)
        Try
            ' Uses the same fixed DockManager1 suffix as Save(DockManager), so the dock layout is
            ' found regardless of the component's own name.
            Dim xmlpath As String = SaveRestorePath + "\" + KulKod + "_" & Name & "_" & "DockManager1"
            If My.Computer.FileSystem.FileExists(xmlpath) = True Then
                viewObject.RestoreLayoutFromXml(xmlpath)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region
#End Region
End Class
End Namespace
