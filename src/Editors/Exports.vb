' Exports DevExpress grid views, banded grid views, pivot grids and reports to Excel, Word, PDF
' and CSV files, with one overload per source type for each target format. Most overloads ask for
' a path through a SaveFileDialog seeded from FileName and the class's filter strings. The Word
' report overload, every Pdf overload and the GridView Csv overload skip the dialog and write
' straight to FileName, which must then already be a usable path. After an export returns, each
' method asks through Msg.Sor with OpenMessage and, on DialogResult.OK, hands the written path to
' Process.Start. Every exception is caught and passed to Msg.Hata, so no method reports failure to
' its caller.
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid.Export
Imports DevExpress.Utils

Namespace Editors
Public Class Exports
    ''' <summary>
    ''' One Messages instance per Exports object serves every method, both for the open-file
    ''' question (Sor) and for each caught exception (Hata).
    ''' </summary>
    Dim Msg As New Messages
    ''' <summary>
    ''' Filter strings follow SaveFileDialog's description|pattern pairs. The Excel, Word and Pdf
    ''' ones are public properties, so callers can replace the text; the xlsx or docx entry is
    ''' appended at call time rather than stored here.
    ''' </summary>
    Property ExcelFilter As String = "Excel dosyaları (*.xls)|*.xls"
    Property WordFilter As String = "Word dosyaları (*.doc)|*.doc"
    Property PdfFilter As String = "Pdf dosyaları (*.pdf)|*.pdf"
    ''' <summary>
    ''' Unlike the other filters this one is private, so the dialog text of the Csv overloads cannot
    ''' be changed from outside the class.
    ''' </summary>
    Private CsvFilter As String = "Csv dosyaları (*.csv)|*.csv"
    ''' <summary>
    ''' Question text passed to Msg.Sor after each export; being a public field, a caller's change
    ''' applies to every later export made by this instance.
    ''' </summary>
    Public OpenMessage As String = "Dosya Başarıyla Aktarıldı Görüntülemek İster misiz ..."
    ''' <summary>
    ''' Chooses both the export call (ExportToXls or ExportToXlsx) and whether an xlsx entry is
    ''' added to the dialog filter.
    ''' </summary>
    Public Enum ExcelFormat
        xls
        xlsx
    End Enum
    ''' <summary>
    ''' In every Word overload, Doc maps to an RTF export and Docx to a DOCX export.
    ''' </summary>
    Public Enum WordFormat
        Doc
        Docx
    End Enum

    ''' <summary>
    ''' GridView variant: it does not set TextExportMode, which the banded and pivot overloads set
    ''' to Text, and it does not call RegisterTrustedClass.
    ''' </summary>
    Public Sub Excel(ByVal grid As DevExpress.XtraGrid.Views.Grid.GridView, ByVal FileName As String, ByVal Format As ExcelFormat)
        ' Any exception from the dialog, the export or starting the viewer ends the method after
        ' showing its message; the caller still cannot tell success from failure.
        Try
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = ExcelFilter
            ' The colon joins both statements to the single-line If, so FilterIndex changes only
            ' for xlsx. Worked case: Format xlsx gives the filter "Excel dosyaları
            ' (*.xls)|*.xls|Excel (*.xlsx)|*.xlsx" and FilterIndex 2, the 1-based index of the
            ' xlsx entry; Format xls keeps one entry and the default index.
            If Format = ExcelFormat.xlsx Then saveFileDialog1.Filter &= "|Excel (*.xlsx)|*.xlsx" : saveFileDialog1.FilterIndex = 2
            ' Cancelling the dialog skips both the export and the open question, and the method
            ' returns with no message.
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim xlsxOptions As New XlsxExportOptionsEx
                Dim xlsOptions As New XlsExportOptionsEx
                ' The WYSIWYG export type keeps the view's on-screen layout in the workbook.
                xlsxOptions.ExportType = DevExpress.Export.ExportType.WYSIWYG
                xlsOptions.ExportType = DevExpress.Export.ExportType.WYSIWYG
                ' The format written follows the Format argument, not whichever filter entry the
                ' user picked, so the file content and the typed extension can differ.
                If Format = ExcelFormat.xls Then
                    grid.ExportToXls(saveFileDialog1.FileName, xlsOptions)
                Else
                    grid.ExportToXlsx(saveFileDialog1.FileName, xlsxOptions)
                End If

                ' Reached only after the export returned without throwing; the path given to
                ' Process.Start is the one chosen in the dialog, not FileName.
                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    Public Sub Excel(grid As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView, ByVal FileName As String, ByVal Format As ExcelFormat)
        Try
            ' Registers DataTable with DevExpress DeserializationSettings on every call, before
            ' the dialog opens.
            DeserializationSettings.RegisterTrustedClass(GetType(DataTable))
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = ExcelFilter
            If Format = ExcelFormat.xlsx Then saveFileDialog1.Filter &= "|Excel (*.xlsx)|*.xlsx" : saveFileDialog1.FilterIndex = 2
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim xlsxOptions As New XlsxExportOptionsEx
                Dim xlsOptions As New XlsExportOptionsEx
                ' Text mode writes cells as text; these Text settings are the only difference from
                ' the GridView overload's export options.
                xlsxOptions.TextExportMode = TextExportMode.Text
                xlsxOptions.ExportType = DevExpress.Export.ExportType.WYSIWYG
                xlsOptions.TextExportMode = TextExportMode.Text
                xlsOptions.ExportType = DevExpress.Export.ExportType.WYSIWYG
                If Format = ExcelFormat.xls Then
                    grid.ExportToXls(saveFileDialog1.FileName, xlsOptions)
                Else
                    grid.ExportToXlsx(saveFileDialog1.FileName, xlsxOptions)
                End If

                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the banded overload, applied to a PivotGridControl through its own ExportToXls
    ''' and ExportToXlsx.
    ''' </summary>
    Public Sub Excel(Grid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal FileName As String, ByVal Format As ExcelFormat)
        Try
            DeserializationSettings.RegisterTrustedClass(GetType(DataTable))
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = ExcelFilter
            If Format = ExcelFormat.xlsx Then saveFileDialog1.Filter &= "|Excel (*.xlsx)|*.xlsx" : saveFileDialog1.FilterIndex = 2
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim xlsxOptions As New XlsxExportOptionsEx
                Dim xlsOptions As New XlsExportOptionsEx
                xlsxOptions.TextExportMode = TextExportMode.Text
                xlsxOptions.ExportType = DevExpress.Export.ExportType.WYSIWYG
                xlsOptions.TextExportMode = TextExportMode.Text
                xlsOptions.ExportType = DevExpress.Export.ExportType.WYSIWYG
                If Format = ExcelFormat.xls Then
                    Grid.ExportToXls(saveFileDialog1.FileName, xlsOptions)
                Else
                    Grid.ExportToXlsx(saveFileDialog1.FileName, xlsxOptions)
                End If

                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Report variant: no option objects are built, and Nothing is passed as the options argument
    ''' of ExportToXls or ExportToXlsx.
    ''' </summary>
    Public Sub Excel(ByVal Rpr As DevExpress.XtraReports.UI.XtraReport, ByVal FileName As String, ByVal Format As ExcelFormat)
        Try
            DeserializationSettings.RegisterTrustedClass(GetType(DataTable))
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = ExcelFilter
            If Format = ExcelFormat.xlsx Then saveFileDialog1.Filter &= "|Excel (*.xlsx)|*.xlsx" : saveFileDialog1.FilterIndex = 2
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If Format = ExcelFormat.xls Then
                    Rpr.ExportToXls(saveFileDialog1.FileName, Nothing)
                Else
                    Rpr.ExportToXlsx(saveFileDialog1.FileName, Nothing)
                End If

                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Doc is written with ExportToRtf, so a .doc file chosen through WordFilter holds RTF content;
    ''' Docx uses ExportToDocx.
    ''' </summary>
    Public Sub Word(grid As DevExpress.XtraGrid.Views.Grid.GridView, ByVal FileName As String, ByVal Format As WordFormat)
        Try
            DeserializationSettings.RegisterTrustedClass(GetType(DataTable))
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = WordFilter
            ' As in the Excel overloads, the docx entry becomes the second filter and is
            ' preselected only when Format is Docx.
            If Format = WordFormat.Docx Then saveFileDialog1.Filter &= "|Word (*.docx)|*.docx" : saveFileDialog1.FilterIndex = 2
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If Format = WordFormat.Doc Then
                    grid.ExportToRtf(saveFileDialog1.FileName)
                Else
                    grid.ExportToDocx(saveFileDialog1.FileName)
                End If
                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the GridView Word overload, without the RegisterTrustedClass call.
    ''' </summary>
    Public Sub Word(grid As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView, ByVal FileName As String, ByVal Format As WordFormat)
        Try
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = WordFilter
            If Format = WordFormat.Docx Then saveFileDialog1.Filter &= "|Word (*.docx)|*.docx" : saveFileDialog1.FilterIndex = 2
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If Format = WordFormat.Doc Then
                    grid.ExportToRtf(saveFileDialog1.FileName)
                Else
                    grid.ExportToDocx(saveFileDialog1.FileName)
                End If
                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    Public Sub Word(grid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal FileName As String, ByVal Format As WordFormat)
        Try
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = WordFilter
            If Format = WordFormat.Docx Then saveFileDialog1.Filter &= "|Word (*.docx)|*.docx" : saveFileDialog1.FilterIndex = 2
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If Format = WordFormat.Doc Then
                    grid.ExportToRtf(saveFileDialog1.FileName)
                Else
                    grid.ExportToDocx(saveFileDialog1.FileName)
                End If
                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Report Word variant shows no dialog. FileName is both the output path and the path passed to
    ''' Process.Start, so a bare name resolves against the current working directory.
    ''' </summary>
    Public Sub Word(ByVal Rpr As DevExpress.XtraReports.UI.XtraReport, ByVal FileName As String, ByVal Format As WordFormat)
        Try
            DeserializationSettings.RegisterTrustedClass(GetType(DataTable))
            If Format = WordFormat.Doc Then
                Rpr.ExportToRtf(FileName, Nothing)
            Else
                Rpr.ExportToDocx(FileName, Nothing)
            End If
            If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(FileName)

        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a separate printing system instead of calling the view's own ExportToPdf, so that the
    ''' page setup can be fixed to landscape A4.
    ''' </summary>
    Public Sub Pdf(grid As DevExpress.XtraGrid.Views.Grid.GridView, ByVal FileName As String)
        Try
            Dim pdfOptions As New PdfExportOptions
            Dim PrintingSys As New DevExpress.XtraPrinting.PrintingSystemBase()
            PrintingSys.PageSettings.Landscape = True
            PrintingSys.PageSettings.PaperKind = DevExpress.Drawing.Printing.DXPaperKind.A4
            ' The link prints the GridControl that owns the view, not the view object itself. Its
            ' Landscape and PaperKind repeat the printing system's page settings. CreateDocument
            ' generates the pages that ExportToPdf then writes, so the two calls must stay in this
            ' order.
            Dim link As New PrintableComponentLinkBase(PrintingSys)
            link.Component = grid.GridControl
            link.Landscape = True
            link.PaperKind = DevExpress.Drawing.Printing.DXPaperKind.A4
            link.CreateDocument()
            PrintingSys.ExportToPdf(FileName, pdfOptions)

            If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(FileName)

        Catch ex As Exception
            Msg.Hata(ex)
        End Try

    End Sub
    ''' <summary>
    ''' The banded, pivot and report Pdf overloads call the component's own ExportToPdf, without the
    ''' landscape A4 setup and without a dialog.
    ''' </summary>
    Public Sub Pdf(grid As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView, ByVal FileName As String)
        Try
            grid.ExportToPdf(FileName)
            If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(FileName)
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    Public Sub Pdf(grid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal FileName As String)
        Try
            grid.ExportToPdf(FileName)
            If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(FileName)
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub

    Public Sub Pdf(ByVal Rpr As DevExpress.XtraReports.UI.XtraReport, ByVal FileName As String)
        Try
            Rpr.ExportToPdf(FileName, Nothing)
            If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(FileName)
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the GridView Csv overload skips the dialog and writes to FileName directly; the other
    ''' three first ask for a path using CsvFilter.
    ''' </summary>
    Public Sub Csv(grid As DevExpress.XtraGrid.Views.Grid.GridView, ByVal FileName As String)
        Try
            grid.ExportToCsv(FileName)
            If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(FileName)
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    Public Sub Csv(grid As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView, ByVal FileName As String)
        Try
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = CsvFilter
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The chosen path, not FileName, is both exported to and opened.
                grid.ExportToCsv(saveFileDialog1.FileName)

                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    Public Sub Csv(grid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal FileName As String)
        Try
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = CsvFilter
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                grid.ExportToCsv(saveFileDialog1.FileName)

                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub
    Public Sub Csv(ByVal Rpr As DevExpress.XtraReports.UI.XtraReport, ByVal FileName As String)
        Try
            Dim saveFileDialog1 As New SaveFileDialog()
            saveFileDialog1.FileName = FileName
            saveFileDialog1.Filter = CsvFilter
            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Nothing is passed as the CSV options argument, as in the report Excel overload.
                Rpr.ExportToCsv(saveFileDialog1.FileName, Nothing)
                If Msg.Sor(OpenMessage, False) = System.Windows.Forms.DialogResult.OK Then System.Diagnostics.Process.Start(saveFileDialog1.FileName)
            End If
        Catch ex As Exception
            Msg.Hata(ex)
        End Try
    End Sub

End Class
End Namespace
