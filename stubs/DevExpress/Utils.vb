' Stand-in for the DevExpress WinForms suite (DevExpress.Utils, LookAndFeel, Export, Drawing), which can't be
' had here: only the members the library calls, with the behaviour its callers rely on.
Imports System.Collections.ObjectModel

Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum EditorShowMode
        [Default]
        MouseDown
        MouseUp
        Click
    End Enum

    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum ToolTipAnchor
        [Default]
        BoundsBased
        Cursor
    End Enum

    Public Class KeyShortcut
        Public ReadOnly Property Key As Keys
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
    End Class

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
    End Class

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseFont As Boolean
    End Class

    Public Class AppearanceObject
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property Font As Font
        Public ReadOnly Property TextOptions As New TextOptions
        Public ReadOnly Property Options As New AppearanceOptions
    End Class

    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class

    ''' <summary>A display or edit format: FormatString applied to the value as FormatType says.</summary>
    Public Class FormatInfo
        Private _formatString As String = ""
        Private _formatType As FormatType = FormatType.None
        ''' <summary>Raised when the format changes, so an editor showing it redraws.</summary>
        Friend Event Changed As EventHandler

        Public Property FormatString As String
            Get
                Return _formatString
            End Get
            Set(value As String)
                _formatString = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property FormatType As FormatType
            Get
                Return _formatType
            End Get
            Set(value As FormatType)
                _formatType = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Function GetDisplayText(value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            If FormatType = FormatType.Numeric AndAlso TypeOf value Is String AndAlso IsNumeric(value) Then value = CDec(value)
            If FormatString = "" OrElse Not TypeOf value Is IFormattable Then Return value.ToString()
            If FormatString.Contains("{") Then Return String.Format(FormatString, value)
            Return CType(value, IFormattable).ToString(FormatString, Nothing)
        End Function
    End Class

    Public Class ImageCollection
        Inherits Component
        Public Property ImageSize As Size = New Size(16, 16)
        Public ReadOnly Property Images As New List(Of Image)
        Public Sub AddImage(image As Image)
            Images.Add(image)
        End Sub
    End Class

    Public Class SvgImageCollection
        Private ReadOnly resimler As New Dictionary(Of String, Svg.SvgImage)
        Public Sub Add(name As String, image As Svg.SvgImage)
            resimler.Add(name, image)
        End Sub
        Public Function ContainsKey(name As String) As Boolean
            Return resimler.ContainsKey(name)
        End Function
        Default Public ReadOnly Property Item(name As String) As Svg.SvgImage
            Get
                Return resimler(name)
            End Get
        End Property
    End Class

    ''' <summary>Types allowed when a layout or data source is read back.</summary>
    Public NotInheritable Class DeserializationSettings
        Private Shared ReadOnly guvenilen As New HashSet(Of Type)
        Public Shared Sub RegisterTrustedClass(type As Type)
            SyncLock guvenilen
                guvenilen.Add(type)
            End SyncLock
        End Sub
        Public Shared Function IsTrusted(type As Type) As Boolean
            SyncLock guvenilen
                Return guvenilen.Contains(type)
            End SyncLock
        End Function
    End Class
End Namespace

Namespace DevExpress.Utils.Svg
    ''' <summary>A vector image, kept as its SVG text.</summary>
    Public Class SvgImage
        Public Property Xml As String = "<svg xmlns=""http://www.w3.org/2000/svg"" width=""16"" height=""16""/>"
    End Class
End Namespace

Namespace DevExpress.Utils.Html
    Public Class HtmlTemplate
        Public Event Changed As EventHandler
        Private _template As String = ""
        Private _styles As String = ""
        Public Property Template As String
            Get
                Return _template
            End Get
            Set(value As String)
                _template = If(value, "")
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property Styles As String
            Get
                Return _styles
            End Get
            Set(value As String)
                _styles = If(value, "")
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.Utils
    Public Class IndicatorObjectInfoArgs
        Public Property DisplayText As String = ""
        Public Property IsRowIndicator As Boolean
        Public Property Bounds As Rectangle
    End Class

    ''' <summary>Draws into the Graphics of the cell being painted.</summary>
    Public Class GraphicsCache
        Public ReadOnly Property Graphics As Graphics
        Public Sub New(g As Graphics)
            Graphics = g
        End Sub
        Public Sub DrawImage(image As Image, location As Point)
            Graphics.DrawImage(image, location)
        End Sub
        Public Sub DrawImage(image As Image, bounds As Rectangle)
            Graphics.DrawImage(image, bounds)
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Class DXSkinColors
        Public Class FillColors
            ''' <summary>
            ''' A fixed color in this stub, whereas DevExpress resolves Danger from the active skin,
            ''' so there it changes when the skin changes.
            ''' </summary>
            Public Shared ReadOnly Property Danger As Color = Color.FromArgb(219, 66, 66)
        End Class
    End Class

    Public Class UserLookAndFeel
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class
End Namespace

Namespace DevExpress.Export
    Public Enum ExportType
        [Default]
        DataAware
        WYSIWYG
    End Enum
End Namespace

Namespace DevExpress.Drawing.Printing
    Public Enum DXPaperKind
        Letter
        A4
        A3
    End Enum
End Namespace
