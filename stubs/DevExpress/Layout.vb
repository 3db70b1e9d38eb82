' Stand-in for the DevExpress WinForms suite: the column model shared by the grid views, the tree list and
' the pivot grid, and the layout files their SaveLayoutToXml / RestoreLayoutFromXml write and read.
Imports System.Collections.ObjectModel
Imports System.Xml.Linq

Namespace DevExpress.Internal
    ''' <summary>A column of a grid, tree list or pivot grid: field, caption, width and place among the shown columns.</summary>
    Public MustInherit Class LayoutColumn
        Friend Owner As ILayoutColumns
        Friend Sira As Integer = -1
        Private _width As Integer = 75
        Private _caption As String

        Public Property FieldName As String = ""
        Public Property Name As String = ""
        Public Property Tag As Object

        Public Property Caption As String
            Get
                Return If(_caption, FieldName)
            End Get
            Set(value As String)
                _caption = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                If value = _width Then Return
                _width = value
                If Owner IsNot Nothing Then Owner.WidthChanged(Me)
            End Set
        End Property

        ''' <summary>Place among the shown columns; -1 hides the column.</summary>
        Public Property VisibleIndex As Integer
            Get
                Return Sira
            End Get
            Set(value As Integer)
                If Owner Is Nothing Then
                    Sira = value
                Else
                    Owner.Move(Me, value)
                End If
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Sira >= 0
            End Get
            Set(value As Boolean)
                If value = Visible Then Return
                VisibleIndex = If(value, Integer.MaxValue, -1)
            End Set
        End Property
    End Class

    Public Interface ILayoutColumns
        Sub Move(column As LayoutColumn, index As Integer)
        Sub WidthChanged(column As LayoutColumn)
    End Interface

    ''' <summary>Columns of one control. A moved or resized column is reported to the control through the two actions.</summary>
    Public Class LayoutColumnCollection(Of T As LayoutColumn)
        Inherits Collection(Of T)
        Implements ILayoutColumns

        Friend OnPositionChanged As Action
        Friend OnWidthChanged As Action(Of LayoutColumn)

        ''' <summary>The column of that field name (or, failing that, that name).</summary>
        Default Public Overloads ReadOnly Property Item(fieldName As String) As T
            Get
                Return If(Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)),
                          Me.FirstOrDefault(Function(c) c.Name = fieldName))
            End Get
        End Property

        ''' <summary>The shown columns in their order.</summary>
        Public Function Shown() As List(Of T)
            Return Me.Where(Function(c) c.Sira >= 0).OrderBy(Function(c) c.Sira).ToList()
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            item.Owner = Me
            If item.Sira >= 0 Then item.Sira = Shown().Count - 1
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            Numarala(Shown())
        End Sub

        Protected Overrides Sub ClearItems()
            For Each c In Me
                c.Owner = Nothing
            Next
            MyBase.ClearItems()
        End Sub

        Private Sub Move(column As LayoutColumn, index As Integer) Implements ILayoutColumns.Move
            Dim sirali = Shown().Cast(Of LayoutColumn).ToList()
            Dim eski = sirali.IndexOf(column)
            sirali.Remove(column)
            column.Sira = -1
            If index >= 0 Then sirali.Insert(Math.Min(index, sirali.Count), column)
            Numarala(sirali)
            If eski <> sirali.IndexOf(column) AndAlso OnPositionChanged IsNot Nothing Then OnPositionChanged()
        End Sub

        Private Shared Sub Numarala(sirali As IEnumerable(Of LayoutColumn))
            Dim i = 0
            For Each c In sirali
                c.Sira = i
                i += 1
            Next
        End Sub

        Private Sub WidthChanged(column As LayoutColumn) Implements ILayoutColumns.WidthChanged
            If OnWidthChanged IsNot Nothing Then OnWidthChanged(column)
        End Sub
    End Class

    ''' <summary>Writes and reads a control's layout: each column's field, place, width and visibility, plus control values.</summary>
    Public Module LayoutXml
        ''' <summary>
        ''' This stub writes only each column's field, name, place and width (plus pivot area and
        ''' area index) in its own XML shape, and it never reads the control's OptionsLayout flags,
        ''' unlike DevExpress, whose layout files also hold sorting, filtering and other view
        ''' settings as those flags direct.
        ''' </summary>
        Public Sub Save(path As String, kind As String, columns As IEnumerable(Of LayoutColumn), Optional extra As IDictionary(Of String, String) = Nothing)
            Dim kok As New XElement("Layout", New XAttribute("Kind", kind))
            If extra IsNot Nothing Then
                For Each p In extra
                    kok.Add(New XAttribute(p.Key, p.Value))
                Next
            End If
            For Each c In columns
                kok.Add(New XElement("Column", New XAttribute("FieldName", c.FieldName), New XAttribute("Name", c.Name),
                                     New XAttribute("VisibleIndex", c.VisibleIndex), New XAttribute("Width", c.Width), Ek(c)))
            Next
            Using yazici As New System.IO.StreamWriter(path, False)
                yazici.Write(kok.ToString())
            End Using
        End Sub

        Private Function Ek(c As LayoutColumn) As Object
            Dim alan = TryCast(c, XtraPivotGrid.PivotGridField)
            If alan Is Nothing Then Return Nothing
            Return {New XAttribute("Area", alan.Area.ToString()), New XAttribute("AreaIndex", alan.AreaIndex)}
        End Function

        ''' <summary>Applies the saved layout to the columns of the same field and returns the root for control values.</summary>
        Public Function Restore(Of T As LayoutColumn)(path As String, columns As LayoutColumnCollection(Of T)) As XElement
            ' Restoring brings back only width, shown order and pivot area, and it skips saved
            ' columns whose field matches no column; DevExpress restores the fuller layout it
            ' saves.
            Dim kok As XElement
            Using okuyucu As New System.IO.StreamReader(path)
                kok = XElement.Parse(okuyucu.ReadToEnd())
            End Using
            Dim kayitlar = kok.Elements("Column").ToList()
            For Each k In kayitlar
                Dim c As LayoutColumn = columns(CStr(k.Attribute("FieldName")))
                If c Is Nothing Then Continue For
                c.Width = CInt(k.Attribute("Width"))
                c.VisibleIndex = -1
                Dim alan = TryCast(c, XtraPivotGrid.PivotGridField)
                If alan IsNot Nothing AndAlso k.Attribute("Area") IsNot Nothing Then
                    alan.Area = CType([Enum].Parse(GetType(XtraPivotGrid.PivotArea), CStr(k.Attribute("Area"))), XtraPivotGrid.PivotArea)
                    alan.AreaIndex = CInt(k.Attribute("AreaIndex"))
                End If
            Next
            For Each k In kayitlar.Where(Function(x) CInt(x.Attribute("VisibleIndex")) >= 0).OrderBy(Function(x) CInt(x.Attribute("VisibleIndex")))
                Dim c As LayoutColumn = columns(CStr(k.Attribute("FieldName")))
                If c IsNot Nothing Then c.VisibleIndex = CInt(k.Attribute("VisibleIndex"))
            Next
            Return kok
        End Function
    End Module

    ''' <summary>Rows of a data source (DataTable, DataView, list or binding source) and their field values.</summary>
    Public Class ListSource
        Public ReadOnly Property List As IList
        Private ReadOnly alanlar As PropertyDescriptorCollection

        Public Sub New(dataSource As Object, dataMember As String)
            If dataSource IsNot Nothing Then
                List = TryCast(ListBindingHelper.GetList(dataSource, If(dataMember, "")), IList)
                Dim tipli = TryCast(List, ITypedList)
                alanlar = If(tipli IsNot Nothing, tipli.GetItemProperties(Nothing), If(List Is Nothing, Nothing, ListBindingHelper.GetListItemProperties(List)))
            End If
            If List Is Nothing Then List = New ArrayList()
            If alanlar Is Nothing Then alanlar = New PropertyDescriptorCollection(Nothing)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public ReadOnly Property Fields As IEnumerable(Of PropertyDescriptor)
            Get
                Return alanlar.Cast(Of PropertyDescriptor)()
            End Get
        End Property

        Public Function FieldType(fieldName As String) As Type
            Dim p = alanlar.Find(fieldName, True)
            Return If(p Is Nothing, GetType(Object), p.PropertyType)
        End Function

        Public Function GetValue(index As Integer, fieldName As String) As Object
            If index < 0 OrElse index >= List.Count OrElse String.IsNullOrEmpty(fieldName) Then Return Nothing
            Dim p = alanlar.Find(fieldName, True)
            If p Is Nothing Then Return Nothing
            Return p.GetValue(List(index))
        End Function

        Public Sub SetValue(index As Integer, fieldName As String, value As Object)
            Dim p = alanlar.Find(fieldName, True)
            If p Is Nothing OrElse index < 0 OrElse index >= List.Count Then Return
            If value Is Nothing Then value = DBNull.Value
            If Not IsDBNull(value) AndAlso Not p.PropertyType.IsInstanceOfType(value) Then
                Dim hedef = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                If hedef IsNot GetType(Object) Then value = System.Convert.ChangeType(value, hedef)
            End If
            If IsDBNull(value) AndAlso Not TypeOf List(index) Is DataRowView Then value = Nothing
            p.SetValue(List(index), value)
        End Sub
    End Class
End Namespace
