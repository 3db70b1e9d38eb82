' Stand-in for the DevExpress WinForms suite (DevExpress.XtraPrinting export options and the export engine
' behind ExportToXls/Xlsx/Docx/Rtf/Pdf/Csv): writes a real file of each format with the shown columns and
' rows. Excel and Word files are written by NPOI, PDF files by PDFsharp.
Imports NPOI.SS.UserModel

Namespace DevExpress.XtraPrinting
    Public Enum TextExportMode
        Value
        Text
    End Enum

    ''' <summary>
    ''' Only TextExportMode is read in this stub, by the grid's Xls export. ExportType is ignored,
    ''' whereas DevExpress uses it to choose between data-aware and WYSIWYG export. The Xlsx options
    ''' class below behaves the same way.
    ''' </summary>
    Public Class XlsExportOptionsEx
        Public Property ExportType As DevExpress.Export.ExportType = DevExpress.Export.ExportType.Default
        Public Property TextExportMode As TextExportMode = TextExportMode.Value
    End Class

    Public Class XlsxExportOptionsEx
        Public Property ExportType As DevExpress.Export.ExportType = DevExpress.Export.ExportType.Default
        Public Property TextExportMode As TextExportMode = TextExportMode.Value
    End Class

    ''' <summary>
    ''' This class is empty in this stub, so no PDF settings can be given. DevExpress's
    ''' PdfExportOptions carries many settings that shape the exported file.
    ''' </summary>
    Public Class PdfExportOptions
    End Class

    Public Class PageSettings
        Public Property Landscape As Boolean
        Public Property PaperKind As DevExpress.Drawing.Printing.DXPaperKind = DevExpress.Drawing.Printing.DXPaperKind.A4
    End Class

    Public Class PrintingSystemBase
        Inherits Component
        Public ReadOnly Property PageSettings As New PageSettings
        Friend Property Document As DevExpress.Internal.ShownTable

        ''' <summary>
        ''' In this stub the options argument is ignored and PageSettings is never consulted.
        ''' Orientation comes only from the link's Landscape value, which CreateDocument copies.
        ''' DevExpress applies both the options and the page settings.
        ''' </summary>
        Public Sub ExportToPdf(filePath As String, options As PdfExportOptions)
            Document.Write(filePath, DevExpress.Internal.ExportFormat.Pdf)
        End Sub
    End Class

    ''' <summary>Prints a grid control's main view into the printing system's document.</summary>
    Public Class PrintableComponentLinkBase
        Private ReadOnly PrintingSystem As PrintingSystemBase
        Public Property Component As Object
        Public Property Landscape As Boolean
        Public Property PaperKind As DevExpress.Drawing.Printing.DXPaperKind = DevExpress.Drawing.Printing.DXPaperKind.A4

        Public Sub New(printingSystem As PrintingSystemBase)
            Me.PrintingSystem = printingSystem
        End Sub

        ''' <summary>
        ''' Only a GridControl whose main view is a ColumnView is accepted here; any other component
        ''' fails the cast. The link's PaperKind is not passed on. DevExpress prints any printable
        ''' component on the chosen paper.
        ''' </summary>
        Public Sub CreateDocument()
            PrintingSystem.Document = CType(CType(Component, DevExpress.XtraGrid.GridControl).MainView, DevExpress.XtraGrid.Views.Base.ColumnView).Gosterilen()
            PrintingSystem.Document.Landscape = Landscape
        End Sub
    End Class
End Namespace

Namespace DevExpress.Internal
    Public Enum ExportFormat
        Xls
        Xlsx
        Docx
        Rtf
        Pdf
        Csv
    End Enum

    ''' <summary>A table as shown: column captions and, per row, the cell values.</summary>
    Public Class ShownTable
        Public ReadOnly Property Captions As New List(Of String)
        Public ReadOnly Property Rows As New List(Of Object())
        Public Property Landscape As Boolean = True

        Public Shared Function Text(value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            If TypeOf value Is Date Then Return CDate(value).ToString("dd.MM.yyyy HH:mm:ss").Replace(" 00:00:00", "")
            Return value.ToString()
        End Function

        ''' <summary>Writes the table to path in the given format; textMode writes every cell as text.</summary>
        Public Sub Write(path As String, format As ExportFormat, Optional textMode As Boolean = False)
            Select Case format
                Case ExportFormat.Xls, ExportFormat.Xlsx
                    Dim kitap As IWorkbook = If(format = ExportFormat.Xls, CType(New NPOI.HSSF.UserModel.HSSFWorkbook(), IWorkbook), New NPOI.XSSF.UserModel.XSSFWorkbook())
                    Dim sayfa = kitap.CreateSheet("Sheet")
                    Dim baslik = sayfa.CreateRow(0)
                    For i = 0 To Captions.Count - 1
                        baslik.CreateCell(i).SetCellValue(Captions(i))
                    Next
                    For r = 0 To Rows.Count - 1
                        Dim satir = sayfa.CreateRow(r + 1)
                        For i = 0 To Captions.Count - 1
                            Dim v = Rows(r)(i)
                            If Not textMode AndAlso v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v) Then
                                satir.CreateCell(i).SetCellValue(CDbl(v))
                            Else
                                satir.CreateCell(i).SetCellValue(Text(v))
                            End If
                        Next
                    Next
                    Using dosya As New System.IO.FileStream(path, System.IO.FileMode.Create)
                        kitap.Write(dosya)
                    End Using
                Case ExportFormat.Docx
                    Dim belge As New NPOI.XWPF.UserModel.XWPFDocument()
                    Dim tablo = belge.CreateTable(Rows.Count + 1, Math.Max(1, Captions.Count))
                    For i = 0 To Captions.Count - 1
                        tablo.GetRow(0).GetCell(i).SetText(Captions(i))
                        For r = 0 To Rows.Count - 1
                            tablo.GetRow(r + 1).GetCell(i).SetText(Text(Rows(r)(i)))
                        Next
                    Next
                    Using dosya As New System.IO.FileStream(path, System.IO.FileMode.Create)
                        belge.Write(dosya)
                    End Using
                Case ExportFormat.Rtf
                    Dim sb As New System.Text.StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}" & vbCrLf)
                    For Each satir In {Captions.Cast(Of Object).ToArray()}.Concat(Rows)
                        sb.Append("\trowd")
                        For i = 1 To Captions.Count
                            sb.Append("\cellx" & (i * 1800).ToString())
                        Next
                        For Each v In satir
                            sb.Append(" " & Rtf(Text(v)) & "\cell")
                        Next
                        sb.Append("\row" & vbCrLf)
                    Next
                    System.IO.File.WriteAllText(path, sb.Append("}").ToString(), System.Text.Encoding.ASCII)
                Case ExportFormat.Pdf
                    WritePdf(path)
                Case ExportFormat.Csv
                    Dim sb As New System.Text.StringBuilder()
                    For Each satir In {Captions.Cast(Of Object).ToArray()}.Concat(Rows)
                        sb.AppendLine(String.Join(",", satir.Select(Function(v) Csv(Text(v)))))
                    Next
                    System.IO.File.WriteAllText(path, sb.ToString(), New System.Text.UTF8Encoding(True))
            End Select
        End Sub

        Private Shared Function Rtf(s As String) As String
            Dim sb As New System.Text.StringBuilder()
            For Each ch In s
                If ch = "\"c OrElse ch = "{"c OrElse ch = "}"c Then
                    sb.Append("\" & ch)
                ElseIf AscW(ch) > 127 Then
                    sb.Append("\u" & CShort(AscW(ch) - If(AscW(ch) > 32767, 65536, 0)).ToString() & "?")
                Else
                    sb.Append(ch)
                End If
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Csv(s As String) As String
            If s.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return s
            Return """" & s.Replace("""", """""") & """"
        End Function

        Private Sub WritePdf(path As String)
            If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New SystemFonts()
            Dim belge As New PdfSharp.Pdf.PdfDocument()
            Dim yazi As New PdfSharp.Drawing.XFont("Sans", 8)
            Dim kalin As New PdfSharp.Drawing.XFont("Sans", 8, PdfSharp.Drawing.XFontStyleEx.Bold)
            Dim genislik = If(Landscape, 780.0, 535.0) / Math.Max(1, Captions.Count)
            Dim sayfa As PdfSharp.Pdf.PdfPage = Nothing
            Dim g As PdfSharp.Drawing.XGraphics = Nothing
            Dim y = 0.0
            For r = -1 To Rows.Count - 1
                If g Is Nothing OrElse y > If(Landscape, 560, 800) Then
                    If g IsNot Nothing Then g.Dispose()
                    sayfa = belge.AddPage()
                    sayfa.Orientation = If(Landscape, PdfSharp.PageOrientation.Landscape, PdfSharp.PageOrientation.Portrait)
                    g = PdfSharp.Drawing.XGraphics.FromPdfPage(sayfa)
                    y = 30
                End If
                Dim hucreler = If(r < 0, Captions.Cast(Of Object).ToArray(), Rows(r))
                For i = 0 To hucreler.Length - 1
                    g.DrawString(Text(hucreler(i)), If(r < 0, kalin, yazi), PdfSharp.Drawing.XBrushes.Black, 30 + i * genislik, y)
                Next
                y += 14
            Next
            g.Dispose()
            belge.Save(path)
        End Sub
    End Class

    ''' <summary>Finds a TrueType font installed on the machine for PDF text.</summary>
    Friend Class SystemFonts
        Implements PdfSharp.Fonts.IFontResolver

        Private Shared ReadOnly adaylar As String() = {"DejaVuSans.ttf", "DejaVuSans-Bold.ttf", "arial.ttf", "arialbd.ttf", "LiberationSans-Regular.ttf", "LiberationSans-Bold.ttf"}

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
            Return New PdfSharp.Fonts.FontResolverInfo(If(bold, "bold", "regular"))
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
            Dim klasorler = {Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts"}.Where(Function(k) k <> "" AndAlso System.IO.Directory.Exists(k))
            Dim dosyalar = klasorler.SelectMany(Function(k) System.IO.Directory.GetFiles(k, "*.ttf", System.IO.SearchOption.AllDirectories)).ToList()
            Dim kalin = faceName = "bold"
            For Each ad In adaylar.Where(Function(a) (a.Contains("Bold") OrElse a.EndsWith("bd.ttf")) = kalin)
                Dim bulunan = dosyalar.FirstOrDefault(Function(d) String.Equals(System.IO.Path.GetFileName(d), ad, StringComparison.OrdinalIgnoreCase))
                If bulunan IsNot Nothing Then Return System.IO.File.ReadAllBytes(bulunan)
            Next
            Return System.IO.File.ReadAllBytes(dosyalar.First())
        End Function
    End Class
End Namespace
