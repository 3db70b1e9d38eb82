Imports ElleVel.Obredex.Views
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Grid

Public Class ListeYenilemeTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh settings key for each test instance keeps saved refresh settings from other runs
    ''' out, while managers built within one test share it.
    ''' </summary>
    Private ReadOnly ayar As String = "test-" & Guid.NewGuid().ToString("N")

    Public Sub New()
        TurkceKultur()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AcikFormlariKapat()
    End Sub

    ''' <summary>
    ''' A private form type lets the tests find their own forms among Application.OpenForms.
    ''' </summary>
    Private Class ListeFormu
        Inherits Form
    End Class

    Private Function Kur(Optional aktif As Boolean = False) As ListeYenilemeYoneticisi
        Dim v As New GridView
        Dim tablo = OrnekVeri.Tablo()
        Dim grid = Izgara(v, tablo)
        Dim f As New ListeFormu With {.Size = New Size(600, 300)}
        grid.Parent = f
        Dim bm As New BarManager With {.Form = f}
        Dim bar As New Bar(bm, "Liste")
        f.Show()
        ' The refresh callback adds one row per call (Y1, Y2, ...) and finishes at once. The 300
        ' passed below is the interval in seconds.
        Dim yerel = 0
        Dim y As New ListeYenilemeYoneticisi(f, bm, bar, v, ayar,
            Function()
                yerel += 1
                tablo.Rows.Add("Y" & yerel, "Yeni", "Ege", 1D)
                Return Threading.Tasks.Task.CompletedTask
            End Function, 300, aktif)
        Return y
    End Function

    <Fact>
    Public Sub Sayac_VakitGelinceYenilemeyiCagirir()
        Dim y = Kur(aktif:=True)
        ' The manager's status strip is the form's first ToolStrip, and its last label holds the
        ' status text.
        Dim bar = Application.OpenForms.OfType(Of ListeFormu).Last().Controls.OfType(Of ToolStrip).First()
        Assert.True(y.OtomatikYenilemeAktif)
        Assert.Equal(300, y.SureSaniye)
        ' Bring the next refresh forward instead of waiting five minutes; the timer ticks each second.
        GetType(ListeYenilemeYoneticisi).GetField("SonrakiYenileme", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(y, Date.Now.AddSeconds(-1))
        ' One and a half seconds leaves room for at least one one-second tick after the overdue
        ' time.
        Bekle(1500)
        Dim durum = bar.Items.OfType(Of ToolStripLabel).Last().Text
        Assert.Contains("1 yeni kayıt", durum)
    End Sub

    <Fact>
    Public Sub YenileAsync_IstekleYeniler_AyarlarKalir()
        Dim y = Kur()
        Dim f = Application.OpenForms.OfType(Of ListeFormu).Last()
        Dim serit = f.Controls.OfType(Of ToolStrip).First()
        Assert.False(y.OtomatikYenilemeAktif)
        Assert.Equal("Otomatik yenileme kapalı", serit.Items.OfType(Of ToolStripLabel).Last().Text)
        Dim gorev = y.YenileAsync()
        ' The task is polled in short waits rather than blocked on.
        While Not gorev.IsCompleted
            Bekle(20)
        End While
        Assert.Contains("1 yeni kayıt", serit.Items.OfType(Of ToolStripLabel).Last().Text)

        ' Turn it on and pick 30 minutes: both persist for the next list of this form.
        Dim grup = serit.Items.OfType(Of ToolStripDropDownButton).Single()
        Assert.Equal("Otomatik Yenileme (Kapalı)", grup.Text)
        ' The first drop-down item switches automatic refresh on.
        grup.DropDownItems(0).PerformClick()
        grup.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "30 dk").PerformClick()
        Assert.Equal("Otomatik Yenileme (30 dk)", grup.Text)
        ' The 30 minute choice is kept as 1800 seconds.
        Assert.Equal(1800, y.SureSaniye)
        f.Close()

        ' A new manager with the same key reads back the choice made on the closed form.
        Dim ikinci = Kur()
        Assert.True(ikinci.OtomatikYenilemeAktif)
        Assert.Equal(1800, ikinci.SureSaniye)
    End Sub

End Class
