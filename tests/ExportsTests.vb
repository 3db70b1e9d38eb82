Imports ElleVel.Obredex.Editors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraReports.UI
Imports NPOI.SS.UserModel

''' <summary>
''' Runs each Exports method on four sources built from the same sample table: a grid view, a banded
''' view, a pivot grid and a report. The dialogs are answered ahead of time with Cevapla, and the
''' written files are then read back.
''' </summary>
Public Class ExportsTests
    Implements IDisposable

    Private ReadOnly ex As New Exports
    ''' <summary>
    ''' A new folder for each test instance, so an empty folder means nothing was written.
    ''' </summary>
    Private ReadOnly klasor As String = GeciciKlasor()

    Public Sub New()
        ' The Turkish culture uses a decimal comma, which is why text amounts below read "10,5"
        ' and "14,75".
        TurkceKultur()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
    End Sub

    Private Function Dosya(ad As String) As String
        Return System.IO.Path.Combine(klasor, ad)
    End Function

    ''' <summary>A grid view showing KOD, ADI and TUTAR (BOLGE hidden).</summary>
    Private Shared Function Gorunum(Of T As {GridView, New})() As T
        ' The New constraint lets one helper build either a GridView or a BandedGridView.
        Dim v As New T
        Izgara(v)
        v.Columns("BOLGE").Visible = False
        Return v
    End Function

    ''' <summary>
    ''' The pivot has one row per BOLGE and sums TUTAR. Ege's 14.75 is S1's 10.5 plus S3's 4.25, and
    ''' Marmara's 20 is S2's.
    ''' </summary>
    Private Shared Function Pivot() As PivotGridControl
        Dim p As New PivotGridControl With {.DataSource = OrnekVeri.Tablo()}
        p.Fields.Add("BOLGE", PivotArea.RowArea)
        p.Fields.Add("TUTAR", PivotArea.DataArea)
        Return p
    End Function

    ''' <summary>
    ''' The report is bound to the whole table with no hidden column, so its exports list BOLGE too.
    ''' </summary>
    Private Shared Function Rapor() As XtraReport
        Return New XtraReport With {.DataSource = OrnekVeri.Tablo()}
    End Function

    ''' <summary>
    ''' Reads the first sheet of an xls or xlsx file (WorkbookFactory picks the format) and returns
    ''' one "|"-joined string per row. Numeric cells print with the invariant culture, so a numeric
    ''' 10.5 reads "10.5" while a text cell keeps "10,5". That difference tells numbers from text in
    ''' the asserts.
    ''' </summary>
    Private Shared Function Hucreler(dosya As String) As List(Of String)
        Using akis = System.IO.File.OpenRead(dosya)
            Dim sayfa = WorkbookFactory.Create(akis).GetSheetAt(0)
            Dim liste As New List(Of String)
            For r = 0 To sayfa.LastRowNum
                liste.Add(String.Join("|", sayfa.GetRow(r).Cells.Select(Function(c) If(c.CellType = CellType.Numeric, c.NumericCellValue.ToString(Globalization.CultureInfo.InvariantCulture), c.StringCellValue))))
            Next
            Return liste
        End Using
    End Function

    <Fact>
    Public Sub Excel_DortKaynak()
        ' The save dialog's answer decides where the file goes; the name passed to Excel
        ' ("liste.xls") is not the path read back. The message box that follows is cancelled.
        Cevapla(KayitDialogu(Dosya("grid.xls")), MesajKutusu(DialogResult.Cancel))
        ex.Excel(Gorunum(Of GridView)(), "liste.xls", Exports.ExcelFormat.xls)
        ' The header and three rows come back without the hidden BOLGE column, with the amounts as
        ' numbers.
        Assert.Equal({"KOD|ADI|TUTAR", "S1|Civata|10.5", "S2|Somun|20", "S3|Pul|4.25"}, Hucreler(Dosya("grid.xls")))

        ' The banded overload writes every cell as text.
        Cevapla(KayitDialogu(Dosya("bant.xlsx")), MesajKutusu(DialogResult.Cancel))
        ex.Excel(Gorunum(Of BandedGridView)(), "liste.xlsx", Exports.ExcelFormat.xlsx)
        Using akis = System.IO.File.OpenRead(Dosya("bant.xlsx"))
            ' Row 1, cell 2 is S1's TUTAR.
            Dim hucre = WorkbookFactory.Create(akis).GetSheetAt(0).GetRow(1).GetCell(2)
            Assert.Equal(CellType.String, hucre.CellType)
            Assert.Equal("10,5", hucre.StringCellValue)
        End Using

        Cevapla(KayitDialogu(Dosya("pivot.xlsx")), MesajKutusu(DialogResult.Cancel))
        ex.Excel(Pivot(), "pivot.xlsx", Exports.ExcelFormat.xlsx)
        ' The pivot's summed amounts come back as Turkish-formatted text.
        Assert.Equal({"BOLGE|TUTAR", "Ege|14,75", "Marmara|20"}, Hucreler(Dosya("pivot.xlsx")))

        Cevapla(KayitDialogu(Dosya("rapor.xls")), MesajKutusu(DialogResult.Cancel))
        ex.Excel(Rapor(), "rapor.xls", Exports.ExcelFormat.xls)
        ' The report's four columns include BOLGE.
        Assert.Equal("KOD|ADI|BOLGE|TUTAR", Hucreler(Dosya("rapor.xls"))(0))
        ' One header row plus the three data rows.
        Assert.Equal(4, Hucreler(Dosya("rapor.xls")).Count)
    End Sub

    <Fact>
    Public Sub Excel_IptalEdilinceYazmaz()
        ' Any form whose type name contains "DialogForm" is cancelled, and other forms are left
        ' alone (False). The save is therefore dropped and the folder stays empty.
        Cevapla(Function(f)
                    If Not f.GetType().FullName.Contains("DialogForm") Then Return False
                    f.DialogResult = DialogResult.Cancel
                    Return True
                End Function)
        ex.Excel(Gorunum(Of GridView)(), "liste.xls", Exports.ExcelFormat.xls)
        Assert.Empty(System.IO.Directory.GetFiles(klasor))
    End Sub

    <Fact>
    Public Sub Word_DortKaynak()
        Cevapla(KayitDialogu(Dosya("grid.doc")), MesajKutusu(DialogResult.Cancel))
        ex.Word(Gorunum(Of GridView)(), "liste.doc", Exports.WordFormat.Doc)
        ' The Doc format is written as RTF text, so plain string checks work. The hidden BOLGE
        ' value Ege must not appear.
        Dim rtf = System.IO.File.ReadAllText(Dosya("grid.doc"))
        Assert.StartsWith("{\rtf1", rtf)
        Assert.Contains("Civata\cell", rtf)
        Assert.DoesNotContain("Ege", rtf)

        Cevapla(KayitDialogu(Dosya("bant.docx")), MesajKutusu(DialogResult.Cancel))
        ex.Word(Gorunum(Of BandedGridView)(), "liste.docx", Exports.WordFormat.Docx)
        Cevapla(KayitDialogu(Dosya("pivot.docx")), MesajKutusu(DialogResult.Cancel))
        ex.Word(Pivot(), "pivot.docx", Exports.WordFormat.Docx)
        Cevapla(MesajKutusu(DialogResult.Cancel))
        ' Given a full path, the report export needs only the message box answer, with no save
        ' dialog.
        ex.Word(Rapor(), Dosya("rapor.docx"), Exports.WordFormat.Docx)

        ' Reads the first table of a docx and joins every cell's text with "|", row by row.
        Dim metin = Function(d As String)
                        Using akis = System.IO.File.OpenRead(Dosya(d))
                            Return String.Join("|", New NPOI.XWPF.UserModel.XWPFDocument(akis).Tables(0).Rows.SelectMany(Function(r) r.GetTableCells()).Select(Function(c) c.GetText()))
                        End Using
                    End Function
        Assert.Equal("KOD|ADI|TUTAR|S1|Civata|10,5|S2|Somun|20|S3|Pul|4,25", metin("bant.docx"))
        Assert.Equal("BOLGE|TUTAR|Ege|14,75|Marmara|20", metin("pivot.docx"))
        ' Only the start is checked; the remaining report rows follow it.
        Assert.StartsWith("KOD|ADI|BOLGE|TUTAR|S1|Civata|Ege|10,5", metin("rapor.docx"))
    End Sub

    <Fact>
    Public Sub Pdf_DortKaynak()
        ' Every step passes a full path, so each one needs only its closing message box. The
        ' answer is queued right before its own step.
        For Each adim In {Sub() ex.Pdf(Gorunum(Of GridView)(), Dosya("grid.pdf")),
                          Sub() ex.Pdf(Gorunum(Of BandedGridView)(), Dosya("bant.pdf")),
                          Sub() ex.Pdf(Pivot(), Dosya("pivot.pdf")),
                          Sub() ex.Pdf(Rapor(), Dosya("rapor.pdf"))}
            Cevapla(MesajKutusu(DialogResult.Cancel))
            adim()
        Next
        ' The grid PDF leaves out the hidden BOLGE column, so Ege is absent there, while the
        ' report PDF does list a region.
        Assert.Contains("Civata", PdfMetni(Dosya("grid.pdf")))
        Assert.DoesNotContain("Ege", PdfMetni(Dosya("grid.pdf")))
        Assert.Contains("Somun", PdfMetni(Dosya("bant.pdf")))
        Assert.Contains("14,75", PdfMetni(Dosya("pivot.pdf")))
        Assert.Contains("Marmara", PdfMetni(Dosya("rapor.pdf")))
    End Sub

    Private Shared Function PdfMetni(dosya As String) As String
        ' The "-" argument makes pdftotext write to standard output. The output is read to the end
        ' before WaitForExit, because waiting first could block once the pipe buffer fills.
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", $"""{dosya}"" -") With {.RedirectStandardOutput = True, .UseShellExecute = False})
        Dim metin = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return metin
    End Function

    <Fact>
    Public Sub Csv_DortKaynak()
        ' The full path means no save dialog for the grid; the other three are given bare names
        ' and answer a save dialog.
        Cevapla(MesajKutusu(DialogResult.Cancel))
        ex.Csv(Gorunum(Of GridView)(), Dosya("grid.csv"))
        Cevapla(KayitDialogu(Dosya("bant.csv")), MesajKutusu(DialogResult.Cancel))
        ex.Csv(Gorunum(Of BandedGridView)(), "liste.csv")
        Cevapla(KayitDialogu(Dosya("pivot.csv")), MesajKutusu(DialogResult.Cancel))
        ex.Csv(Pivot(), "pivot.csv")
        Cevapla(KayitDialogu(Dosya("rapor.csv")), MesajKutusu(DialogResult.Cancel))
        ex.Csv(Rapor(), "rapor.csv")
        ' Amounts with a decimal comma are quoted, because the comma is also the field separator;
        ' the whole 20 is not quoted.
        Assert.Equal({"KOD,ADI,TUTAR", "S1,Civata,""10,5""", "S2,Somun,20", "S3,Pul,""4,25"""}, System.IO.File.ReadAllLines(Dosya("grid.csv")))
        ' One header line plus three rows.
        Assert.Equal(4, System.IO.File.ReadAllLines(Dosya("bant.csv")).Length)
        Assert.Equal({"BOLGE,TUTAR", "Ege,""14,75""", "Marmara,20"}, System.IO.File.ReadAllLines(Dosya("pivot.csv")))
        Assert.Equal("KOD,ADI,BOLGE,TUTAR", System.IO.File.ReadAllLines(Dosya("rapor.csv"))(0))

        ' A file that can't be written is reported to the user.
        Islemler.ApplicationServerPath = klasor
        ' The target is inside a "yok" subfolder that was never created. The failure should reach
        ' the user as exactly one message box, answered OK, whose text is collected in metinler.
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        ex.Csv(Gorunum(Of GridView)(), Dosya(System.IO.Path.Combine("yok", "grid.csv")))
        Assert.Single(metinler)
    End Sub

End Class
