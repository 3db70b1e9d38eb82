Imports System.Windows.Forms
Imports DevExpress.XtraEditors

''' <summary>
''' How the tests answer the dialogs the library opens: a timer, running inside the dialog's own message
''' loop, finds the open form and presses its button, as a user would.
''' </summary>
Public Module Arayuz

    Private ReadOnly bekleyenler As New List(Of Timer)

    ''' <summary>Runs the steps in order on the forms that open; each step says whether it took the form.</summary>
    Public Sub Cevapla(ParamArray adimlar As Func(Of Form, Boolean)())
        Dim kalan As New Queue(Of Func(Of Form, Boolean))(adimlar)
        Dim baslangic = Date.Now
        Dim t As New Timer With {.Interval = 50}
        bekleyenler.Add(t)
        AddHandler t.Tick, Sub()
                               If kalan.Count = 0 OrElse (Date.Now - baslangic).TotalSeconds > 20 Then
                                   t.Stop()
                                   If kalan.Count > 0 Then AcikFormlariKapat()
                                   Return
                               End If
                               For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.Visible AndAlso kalan.Peek()(f) Then
                                       kalan.Dequeue()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Answers a message box with the given button, noting its text.</summary>
    Public Function MesajKutusu(cevap As DialogResult, Optional metinler As List(Of String) = Nothing) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim m = TryCast(f, XtraMessageBoxForm)
                   If m Is Nothing Then Return False
                   If metinler IsNot Nothing Then metinler.Add(m.MessageText)
                   CType(m.Controls.Find(cevap.ToString(), True)(0), Button).PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>Answers a save dialog with the given full file name.</summary>
    Public Function KayitDialogu(dosya As String) As Func(Of Form, Boolean)
        Return Function(f)
                   If Not f.GetType().FullName.Contains("DialogForm") Then Return False
                   Dim kontroller = Tum(f).ToList()
                   kontroller.OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = dosya
                   kontroller.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                   Return True
               End Function
    End Function

    Public Function Tum(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Tum(x)))
    End Function

    Public Function AcikForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).LastOrDefault()
    End Function

    Public Sub Bekle(ms As Integer)
        Dim bitis = Date.Now.AddMilliseconds(ms)
        While Date.Now < bitis
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Ends a test's leftovers: answers not given and forms still open.</summary>
    Public Sub AcikFormlariKapat()
        For Each t In bekleyenler
            t.Stop()
        Next
        bekleyenler.Clear()
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>Raises a protected key or mouse handler of a control, as the key press or click would.</summary>
    Public Sub Tus(c As Control, tuslar As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New KeyEventArgs(tuslar)})
    End Sub

    Public Sub Tikla(c As Control, dugme As MouseButtons, nokta As Point)
        Dim a As New MouseEventArgs(dugme, 1, nokta.X, nokta.Y, 0)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {a})
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {a})
    End Sub

End Module

''' <summary>Sample data the view tests show.</summary>
Public Module OrnekVeri

    Public Function Tablo() As DataTable
        Dim t As New DataTable("SATIS")
        t.Columns.Add("KOD", GetType(String))
        t.Columns.Add("ADI", GetType(String))
        t.Columns.Add("BOLGE", GetType(String))
        t.Columns.Add("TUTAR", GetType(Decimal))
        t.Rows.Add("S1", "Civata", "Ege", 10.5D)
        t.Rows.Add("S2", "Somun", "Marmara", 20D)
        t.Rows.Add("S3", "Pul", "Ege", 4.25D)
        Return t
    End Function

    ''' <summary>Puts the view on a grid control bound to the table, inside a shown form.</summary>
    Public Function Izgara(view As DevExpress.XtraGrid.Views.Base.ColumnView, Optional veri As DataTable = Nothing) As DevExpress.XtraGrid.GridControl
        Dim grid As New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill}
        grid.MainView = view
        grid.DataSource = If(veri, Tablo())
        Dim f As New Form With {.Size = New Size(500, 300)}
        f.Controls.Add(grid)
        f.Show()
        Return grid
    End Function

End Module
