Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Enums
Imports DevExpress.XtraEditors

Public Class MessagesTests
    Implements IDisposable

    ''' <summary>
    ''' The caption given here comes back as the toast form's Text.
    ''' </summary>
    Private ReadOnly msg As New Messages("Obredex Test")

    Public Sub New()
        ' This runs before every test, since xUnit builds a new instance for each one.
        TurkceKultur()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms left open by one test would otherwise be found by the open-form lookups of a later
        ' test.
        AcikFormlariKapat()
    End Sub

    <Fact>
    Public Sub Mesaj_StileGoreKutuGosterir()
        Dim metinler As New List(Of String)
        Dim ikonlar As New List(Of MessageBoxIcon)
        ' Wraps the MesajKutusu responder so it records the icon of each XtraMessageBoxForm before
        ' that responder answers and collects the text. Other forms pass straight through without
        ' an icon.
        Dim ikonNot = Function(f As Form) As Boolean
                          Dim m = TryCast(f, XtraMessageBoxForm)
                          If m IsNot Nothing Then ikonlar.Add(m.MessageIcon)
                          Return MesajKutusu(DialogResult.OK, metinler)(f)
                      End Function
        ' A responder is registered before each modal call, because each call blocks until its box
        ' is answered.
        Cevapla(ikonNot)
        msg.Mesaj("Kayıt tamam", MsgStyle.Bilgi)
        Cevapla(ikonNot)
        ' The True overload shows the Error icon, while MsgStyle.Bilgi shows Information.
        msg.Mesaj("Kayıt hatalı", True)
        Assert.Equal({"Kayıt tamam", "Kayıt hatalı"}, metinler)
        Assert.Equal(MessageBoxIcon.Information, ikonlar(0))
        Assert.Equal(MessageBoxIcon.Error, ikonlar(1))
    End Sub

    <Fact>
    Public Sub Sor_EvetVeHayir()
        Cevapla(MesajKutusu(DialogResult.OK))
        ' Sor returns the button the responder pressed.
        Assert.Equal(DialogResult.OK, msg.Sor("Silinsin mi?", MsgStyle.Bilgi))
        Cevapla(MesajKutusu(DialogResult.Cancel))
        Assert.Equal(DialogResult.Cancel, msg.Sor("Silinsin mi?", True))
    End Sub

    <Fact>
    Public Sub Hata_MetinGosterir()
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        msg.Hata("Bağlantı yok")
        Assert.Equal({"Bağlantı yok"}, metinler)
    End Sub

    <Fact>
    Public Sub Hata_IstisnaAnlasilirMetinVeGunlukYazar()
        Dim kok = GeciciKlasor()
        ' The log file is written under this folder as Log\yyyy_MM_dd.obredex.
        Islemler.ApplicationServerPath = kok
        Islemler.KulKod = "K1"
        Islemler.KulAdi = "Ayşe"
        ' With Debug off, the raw message is turned into a readable text (here the missing-table
        ' text) with the user code and name appended, and the raw message still goes to the log.
        Islemler.Debug = False
        Dim metinler As New List(Of String)
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        msg.Hata(New Exception("Invalid object name 'STKKART'."))
        Assert.StartsWith("Veritabanında eksik veya hatalı tablo", metinler(0))
        Assert.Contains("K1 - Ayşe", metinler(0))
        Dim gunluk = System.IO.File.ReadAllText(System.IO.Path.Combine(kok, "Log", Now.ToString("yyyy_MM_dd") & ".obredex"))
        Assert.Contains("Invalid object name 'STKKART'.", gunluk)
        Assert.Contains("K1 - Ayşe", gunluk)

        ' In debug mode the raw message is shown, and the log gains a second entry.
        Islemler.Debug = True
        Cevapla(MesajKutusu(DialogResult.OK, metinler))
        msg.Hata(New InvalidOperationException("ham hata"))
        ' Debug is reset at once because Islemler holds shared state across tests.
        Islemler.Debug = False
        Assert.StartsWith("ham hata", metinler(1))
        ' Log entries are separated by a dashed line. Counting the separators (pieces minus one)
        ' gives two entries for the two errors.
        Assert.Equal(2, System.IO.File.ReadAllText(System.IO.Path.Combine(kok, "Log", Now.ToString("yyyy_MM_dd") & ".obredex")).Split({"------------------------------"}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub Bildirim_ToastGosterir()
        msg.Bildirim("Sipariş", "Sipariş kaydedildi", Messages.BildirimTipi.Basarili)
        ' Gives the toast time to open before the form lookup.
        Bekle(200)
        Dim toast = AcikForm(Of DevExpress.XtraBars.ToastNotifications.ToastForm)()
        Assert.Equal("Sipariş", toast.Notification.Header)
        Assert.Equal("Sipariş kaydedildi", toast.Notification.Body)
        Assert.NotNull(toast.Notification.Image)
        Assert.Equal("Obredex Test", toast.Text)
    End Sub

    <Fact>
    Public Sub BildirimAlert_HtmlIcerikVeTamamKapatir()
        ' The body contains <, > and &, and the label reads back the same text, so it is shown
        ' literally rather than parsed as markup.
        msg.BildirimAlert("Hatırlatma", "Toplantı <14:00> & yemek", Messages.BildirimTipi.Hatirlatma, "REF-7", 5)
        Bekle(200)
        Dim alert = AcikForm(Of DevExpress.XtraBars.Alerter.AlertForm)()
        Dim etiketler = Tum(alert).OfType(Of Label).ToList()
        Assert.Contains(etiketler, Function(l) l.Text = "Toplantı <14:00> & yemek")
        Assert.Contains(etiketler, Function(l) l.Text = "REF-7")
        Assert.Contains(etiketler, Function(l) l.Text = "Okundu Olarak İşaretle")
        ' A click elsewhere pins the alert; OK closes it.
        etiketler.First(Function(l) l.Text = "Toplantı <14:00> & yemek").GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(etiketler.First(Function(l) l.Text = "Toplantı <14:00> & yemek"), {EventArgs.Empty})
        Assert.True(alert.Pinned)
        Dim tamam = etiketler.First(Function(l) l.Text = "OK")
        tamam.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tamam, {EventArgs.Empty})
        ' Waits briefly for the close before checking disposal.
        Bekle(100)
        Assert.True(alert.IsDisposed)
    End Sub

    <Fact>
    Public Sub ShowSuccessSplash_MesajiGosterir()
        msg.ShowSuccessSplash("Aktarım <bitti> & tamam", Messages.BildirimTipi.Hata)
        Bekle(200)
        ' The splash is found as the last open XtraForm that holds an HtmlContentControl.
        Dim f = Application.OpenForms.OfType(Of XtraForm).Last(Function(x) Tum(x).OfType(Of HtmlContentControl).Any())
        Dim metinler = Tum(f).OfType(Of Label).Select(Function(l) l.Text).ToList()
        Assert.Contains("Aktarım <bitti> & tamam", metinler)
        ' BildirimTipi.Hata labels the splash "HATA".
        Assert.Contains("HATA", metinler)
    End Sub

    <Fact>
    Public Sub GetErrorLineVeInfoErrorStr()
        Dim ex As Exception = Nothing
        Try
            Throw New Exception("satır testi")
        Catch e As Exception
            ex = e
        End Try
        ' InfoErrorStr is the message, then a CRLF, then the stack trace.
        Assert.Equal("satır testi" & vbCrLf & ex.StackTrace, msg.InfoErrorStr(ex))
        Dim izli As New IzliHata("at X.Y () in C:\src\a.vb:line 42")
        Assert.Equal(42, msg.GetErrorLine(izli))
        Assert.Equal(17, msg.GetErrorLine(New IzliHata("konum X.Y() : satır 17")))
        Assert.Equal(0, msg.GetErrorLine(New IzliHata("at X.Y ()")))
    End Sub

    ''' <summary>
    ''' Overrides StackTrace so GetErrorLine can be fed a fixed trace text without a real throw.
    ''' </summary>
    Private Class IzliHata
        Inherits Exception
        Private ReadOnly iz As String
        Public Sub New(iz As String)
            Me.iz = iz
        End Sub
        Public Overrides ReadOnly Property StackTrace As String
            Get
                Return iz
            End Get
        End Property
    End Class

End Class
