' Adds a timed auto-refresh control to a list form. The constructor reads saved settings from the
' current user's registry and builds a toggle, a menu of interval choices and a status label on
' the given bar. It then starts a one-second timer, and each tick either runs the supplied refresh
' delegate through YenileAsync once the scheduled time has passed or redraws the countdown. The
' Yenileniyor flag stops refreshes from overlapping, and Kapatildi, set once by Dispose when the
' form closes, makes every later handler return early. Toggle and interval clicks reschedule the
' next refresh and write the settings back to the registry.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Grid
Imports Microsoft.Win32

Namespace Views
''' <summary>
''' Bir liste/rapor formuna otomatik yenileme davranisini ekler. Liste ekranlarina
''' ozel yinelenen toolbar, ayar ve timer kodunu tek yerde toplar.
''' </summary>
Public NotInheritable Class ListeYenilemeYoneticisi
    Implements IDisposable

    Private Const ListeYenilemeAyarKoku = "Software\ObredexTech\ListeYenileme"
    ''' <summary>
    ''' These are the only intervals in seconds. Any requested or stored value is snapped to the
    ''' nearest one, and the menu gets one item per entry.
    ''' </summary>
    Private Shared ReadOnly DesteklenenSureler() As Integer = {300, 600, 1800, 3600}

    Private ReadOnly SahipForm As Form
    Private ReadOnly ListeBar As DevExpress.XtraBars.Bar
    Private ReadOnly ListeGrid As GridView
    ''' <summary>
    ''' Per-user registry path built from the assembly name, the form's full type name and the
    ''' setting name, so two managers on one form need different setting names to keep separate
    ''' settings.
    ''' </summary>
    Private ReadOnly AyarYolu As String
    Private ReadOnly YenilemeIslemi As Func(Of Threading.Tasks.Task)
    Private ReadOnly Sayac As New Timer
    Private ReadOnly OtomatikYenileItem As DevExpress.XtraBars.BarCheckItem
    Private ReadOnly YenilemeGrupItem As DevExpress.XtraBars.BarSubItem
    Private ReadOnly SureSecenekleri As New List(Of DevExpress.XtraBars.BarCheckItem)
    Private ReadOnly DurumItem As DevExpress.XtraBars.BarStaticItem

    Private SonYenileme As Date
    Private SonrakiYenileme As Date
    Private Yenileniyor As Boolean
    Private Kapatildi As Boolean
    Private YenilemeSuresi As Integer
    ''' <summary>
    ''' Set after a failed refresh. While it is true, ticks skip DurumuGuncelle, so the red error
    ''' text stays until the next attempt.
    ''' </summary>
    Private SonYenilemeHatali As Boolean

    Public ReadOnly Property OtomatikYenilemeAktif As Boolean
        Get
            Return OtomatikYenileItem.Checked
        End Get
    End Property

    Public ReadOnly Property SureSaniye As Integer
        Get
            Return Me.YenilemeSuresi
        End Get
    End Property

    ''' <summary>
    ''' varsayilanSure and varsayilanAktif only take effect when the registry key holds no stored
    ''' values.
    ''' </summary>
    Public Sub New(sahip As Form, barManager As DevExpress.XtraBars.BarManager, bar As DevExpress.XtraBars.Bar, grid As GridView, ayarAdi As String, yenile As Func(Of Threading.Tasks.Task), Optional varsayilanSure As Integer = 300, Optional varsayilanAktif As Boolean = False)
        If sahip Is Nothing Then Throw New ArgumentNullException(NameOf(sahip))
        If barManager Is Nothing Then Throw New ArgumentNullException(NameOf(barManager))
        If bar Is Nothing Then Throw New ArgumentNullException(NameOf(bar))
        If grid Is Nothing Then Throw New ArgumentNullException(NameOf(grid))
        If yenile Is Nothing Then Throw New ArgumentNullException(NameOf(yenile))

        SahipForm = sahip
        ListeBar = bar
        ListeBar.OptionsBar.UseWholeRow = True
        ListeGrid = grid
        YenilemeIslemi = yenile
        Dim AssemblyAdi = sahip.GetType.Assembly.GetName.Name
        Dim FormAdi = sahip.GetType.FullName
        ' A blank or missing name falls back to "Varsayilan". Other names are trimmed, so " A "
        ' and "A" share a key.
        Dim SecilenAyarAdi = If(String.IsNullOrWhiteSpace(ayarAdi), "Varsayilan", ayarAdi.Trim)
        AyarYolu = $"{ListeYenilemeAyarKoku}\{AssemblyAdi}\{FormAdi}\{SecilenAyarAdi}"

        Dim OtomatikAktif = varsayilanAktif
        ' The default is snapped before the registry is read, so a missing "Sure" value still
        ' yields a supported interval. For example, 400 becomes 300, because it is 100 from 300
        ' and 200 from 600.
        Me.YenilemeSuresi = EnYakinDesteklenenSure(varsayilanSure)
        ' Must run before the bar items are created, because the toggle's initial check state and
        ' the checked interval item come from the values read here.
        AyarlariOku(OtomatikAktif)

        OtomatikYenileItem = New DevExpress.XtraBars.BarCheckItem(barManager, OtomatikAktif) With {
            .Caption = "Otomatik Yenile",
            .CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText,
            .Hint = "Listeyi belirlenen aralıklarla kendiliğinden yeniler."
        }
        YenilemeGrupItem = New DevExpress.XtraBars.BarSubItem(barManager, "Otomatik Yenileme") With {
            .Hint = "Otomatik yenileme durumunu ve süresini ayarlayın.",
            .Alignment = BarItemLinkAlignment.Right
        }
        YenilemeGrupItem.ImageOptions.Image = My.Resources.Resources.refreshallpivottable_16x16
        DurumItem = New DevExpress.XtraBars.BarStaticItem With {
            .Caption = "Son güncelleme: --:--:--",
            .AutoSize = BarStaticItemSize.Content,
            .Alignment = BarItemLinkAlignment.Right
        }
        DurumItem.ImageOptions.Image = My.Resources.Resources.information_16x16
        barManager.Items.Add(DurumItem)

        YenilemeGrupItem.AddItem(OtomatikYenileItem)
        Dim IlkSure = True
        For Each Sure In DesteklenenSureler
            Dim SureItem = New DevExpress.XtraBars.BarCheckItem(barManager, Sure = YenilemeSuresi) With {
                .Caption = SureMetni(Sure),
                .Tag = Sure,
                .AllowAllUp = False
            }
            AddHandler SureItem.ItemClick, AddressOf SureSecildi
            SureSecenekleri.Add(SureItem)
            Dim Baglanti = YenilemeGrupItem.AddItem(SureItem)
            ' Only the first interval item starts a group, which draws a separator between the
            ' toggle and the interval choices.
            If IlkSure Then
                Baglanti.BeginGroup = True
                IlkSure = False
            End If
        Next

        Dim GrupBaglanti = ListeBar.AddItem(YenilemeGrupItem)
        GrupBaglanti.BeginGroup = True
        GrupBaglanti.UserPaintStyle = BarItemPaintStyle.CaptionGlyph
        Dim DurumBaglanti = ListeBar.AddItem(DurumItem)
        DurumBaglanti.BeginGroup = True
        DurumBaglanti.UserPaintStyle = BarItemPaintStyle.CaptionGlyph
        GrupBasliginiGuncelle()

        AddHandler OtomatikYenileItem.ItemClick, AddressOf OtomatikYenileDegisti
        AddHandler Sayac.Tick, AddressOf Sayac_Tick
        AddHandler SahipForm.Activated, AddressOf SahipForm_Activated
        AddHandler SahipForm.FormClosed, AddressOf SahipForm_FormClosed

        Sayac.Interval = 1000
        ' The first countdown starts at construction. No refresh is run at startup.
        SonYenileme = Date.Now
        SonrakiYenilemeyiPlanla()
        Sayac.Start()
        DurumuGuncelle()
    End Sub

    ''' <summary>
    ''' The check item has already flipped its own state when this runs, so Checked is the new
    ''' value. Turning the toggle on restarts a full interval from now.
    ''' </summary>
    Private Sub OtomatikYenileDegisti(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        SonrakiYenilemeyiPlanla()
        GrupBasliginiGuncelle()
        AyarlariKaydet()
        DurumuGuncelle()
    End Sub

    ''' <summary>
    ''' Tag holds the interval set in the constructor. The loop unchecks the other items so that
    ''' only the clicked interval shows as checked.
    ''' </summary>
    Private Sub SureSecildi(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim SecilenSure = TryCast(e.Item, DevExpress.XtraBars.BarCheckItem)
        If SecilenSure Is Nothing OrElse SecilenSure.Tag Is Nothing Then Return

        Me.YenilemeSuresi = EnYakinDesteklenenSure(CInt(SecilenSure.Tag))
        For Each Item In SureSecenekleri
            Item.Checked = Item Is SecilenSure
        Next
        GrupBasliginiGuncelle()
        SonrakiYenilemeyiPlanla()
        AyarlariKaydet()
        DurumuGuncelle()
    End Sub

    ''' <summary>
    ''' Timer and activation refreshes run only while the toggle is on and the form is visible and
    ''' not minimized. A manual YenileAsync call skips this check.
    ''' </summary>
    Private Function YenilemeyeUygun() As Boolean
        If Not OtomatikYenileItem.Checked Then Return False
        If Not SahipForm.Visible OrElse SahipForm.WindowState = FormWindowState.Minimized Then Return False
        Return True
    End Function

    Private Sub SonrakiYenilemeyiPlanla()
        SonrakiYenileme = Date.Now.AddSeconds(Me.YenilemeSuresi)
    End Sub

    ''' <summary>
    ''' Returns early during a refresh so "Güncelleniyor..." stays visible. Clearing the error flag
    ''' lets later ticks resume the countdown.
    ''' </summary>
    Private Sub DurumuGuncelle()
        If Kapatildi OrElse Yenileniyor Then Return
        SonYenilemeHatali = False

        If Not OtomatikYenileItem.Checked Then
            DurumYaz("Otomatik yenileme kapalı", Color.DimGray)
        ElseIf Not YenilemeyeUygun() Then
            DurumYaz("Otomatik yenileme beklemede", Color.DarkGoldenrod)
        Else
            ' Ceiling rounds partial seconds up, so 4.2 seconds left shows 5. Max shows 0 instead
            ' of a negative number once the due time has passed.
            Dim KalanSure = Math.Max(0, CInt(Math.Ceiling(SonrakiYenileme.Subtract(Date.Now).TotalSeconds)))
            DurumYaz($"Son güncelleme: {SonYenileme.ToString("HH:mm:ss")} • sonraki: {KalanSure} sn", Color.DimGray)
        End If
    End Sub

    Private Sub DurumYaz(metin As String, renk As Color)
        If Kapatildi OrElse DurumItem Is Nothing Then Return
        DurumItem.Caption = metin
        DurumItem.ItemAppearance.Normal.ForeColor = renk
    End Sub

    Private Sub GrupBasliginiGuncelle()
        Dim GrupArkaPlan As Color
        Dim GrupYazi As Color
        If OtomatikYenileItem.Checked Then
            YenilemeGrupItem.Caption = $"Otomatik Yenileme ({SureMetni(Me.YenilemeSuresi)})"
            GrupArkaPlan = Color.FromArgb(224, 242, 230)
            GrupYazi = Color.FromArgb(35, 100, 55)
        Else
            YenilemeGrupItem.Caption = "Otomatik Yenileme (Kapalı)"
            GrupArkaPlan = Color.FromArgb(250, 226, 226)
            GrupYazi = Color.FromArgb(145, 55, 55)
        End If

        With YenilemeGrupItem.ItemAppearance.Normal
            .BackColor = GrupArkaPlan
            .ForeColor = GrupYazi
            .Options.UseBackColor = True
            .Options.UseForeColor = True
        End With
    End Sub

    ''' <summary>
    ''' For example, 1800 gives "30 dk", 45 gives "45 sn" and 90 gives "90 sn", since 90 is not a
    ''' whole number of minutes.
    ''' </summary>
    Private Shared Function SureMetni(saniye As Integer) As String
        If saniye >= 60 AndAlso saniye Mod 60 = 0 Then Return $"{saniye \ 60} dk"
        Return $"{saniye} sn"
    End Function

    ''' <summary>
    ''' OrderBy keeps the original order for ties, so the smaller entry wins. For example, 450 is
    ''' 150 from both 300 and 600, so it returns 300.
    ''' </summary>
    Private Shared Function EnYakinDesteklenenSure(saniye As Integer) As Integer
        Return DesteklenenSureler.OrderBy(Function(x) Math.Abs(x - saniye)).First
    End Function

    ''' <summary>
    ''' CreateSubKey creates the key if it is missing. A stored Aktif of 1 means on and any other
    ''' number means off. An exception, such as a non-numeric value, is swallowed and keeps whatever
    ''' was assigned before it.
    ''' </summary>
    Private Sub AyarlariOku(ByRef otomatikAktif As Boolean)
        Try
            Using Anahtar = Registry.CurrentUser.CreateSubKey(AyarYolu)
                If Anahtar Is Nothing Then Return
                otomatikAktif = CInt(Anahtar.GetValue("Aktif", If(otomatikAktif, 1, 0))) = 1
                Me.YenilemeSuresi = EnYakinDesteklenenSure(CInt(Anahtar.GetValue("Sure", Me.YenilemeSuresi)))
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Both values are stored as DWORDs. Any failure is ignored, so a registry error never
    ''' interrupts the click that triggered the save.
    ''' </summary>
    Private Sub AyarlariKaydet()
        Try
            Using Anahtar = Registry.CurrentUser.CreateSubKey(AyarYolu)
                If Anahtar Is Nothing Then Return
                Anahtar.SetValue("Aktif", If(OtomatikYenileItem.Checked, 1, 0), RegistryValueKind.DWord)
                Anahtar.SetValue("Sure", Me.YenilemeSuresi, RegistryValueKind.DWord)
            End Using
        Catch
        End Try
    End Sub

    Private Sub SahipForm_FormClosed(sender As Object, e As FormClosedEventArgs)
        Dispose()
    End Sub

    ''' <summary>
    ''' Kapatildi makes repeat calls do nothing. Only the timer and the event handlers are released;
    ''' the created bar items stay on the bar.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Kapatildi Then Return
        Kapatildi = True
        Sayac.Stop()
        RemoveHandler Sayac.Tick, AddressOf Sayac_Tick
        RemoveHandler SahipForm.Activated, AddressOf SahipForm_Activated
        RemoveHandler SahipForm.FormClosed, AddressOf SahipForm_FormClosed
        RemoveHandler OtomatikYenileItem.ItemClick, AddressOf OtomatikYenileDegisti
        For Each Item In SureSecenekleri
            RemoveHandler Item.ItemClick, AddressOf SureSecildi
        Next
        Sayac.Dispose()
    End Sub

    ''' <summary>
    ''' Ticks keep firing every second while a slow refresh is being awaited, so the Yenileniyor
    ''' check is what prevents a second refresh from starting.
    ''' </summary>
    Private Async Sub Sayac_Tick(sender As Object, e As EventArgs)
        If Kapatildi OrElse Yenileniyor Then Return
        If OtomatikYenileItem.Checked AndAlso Date.Now >= SonrakiYenileme Then
            Await YenileAsync(kullaniciIstegi:=False)
        ElseIf Not SonYenilemeHatali Then
            DurumuGuncelle()
        End If
    End Sub

    ''' <summary>
    ''' Manual callers use the default kullaniciIstegi True, which skips the visibility check. The
    ''' call still returns at once if the manager is closed or a refresh is already running.
    ''' </summary>
    Public Async Function YenileAsync(Optional kullaniciIstegi As Boolean = True) As Threading.Tasks.Task
        If Kapatildi OrElse Yenileniyor Then Return
        If Not kullaniciIstegi AndAlso Not YenilemeyeUygun() Then
            DurumuGuncelle()
            Return
        End If

        ' The row count is captured beforehand to report how many rows were added. A zero or
        ' negative difference falls back to the normal countdown text.
        Dim OncekiKayit = ListeGrid.DataRowCount
        Dim BasariliOldu As Boolean
        Dim YeniKayitSayisi As Integer
        Dim Hata As Exception
        Yenileniyor = True
        DurumYaz("Güncelleniyor...", Color.RoyalBlue)
        Try
            Await YenilemeIslemi()
            ' The form may close during the await. Returning here avoids touching the grid, and
            ' Finally still resets Yenileniyor.
            If Kapatildi OrElse SahipForm.IsDisposed Then Return
            ListeGrid.FocusedRowHandle = -1
            SonYenileme = Date.Now
            SonrakiYenilemeyiPlanla()
            YeniKayitSayisi = ListeGrid.DataRowCount - OncekiKayit
            BasariliOldu = True
            SonYenilemeHatali = False
        Catch ex As Exception
            Hata = ex
            ' A failure still schedules the next attempt a full interval later instead of retrying
            ' on every tick.
            SonrakiYenilemeyiPlanla()
            DurumYaz($"Yenilenemedi • {Date.Now.ToString("HH:mm:ss")} • F5 ile tekrar deneyin", Color.Firebrick)
            SonYenilemeHatali = True
        Finally
            Yenileniyor = False
        End Try
        ' For example, 120 rows before and 123 after shows "3 yeni kayıt" in green. The next tick
        ' replaces that text with the countdown, because the error flag is false.
        If BasariliOldu Then
            If YeniKayitSayisi > 0 Then
                DurumYaz($"Son güncelleme: {SonYenileme.ToString("HH:mm:ss")} • {YeniKayitSayisi} yeni kayıt", Color.SeaGreen)
            Else
                DurumuGuncelle()
            End If
        End If
    End Function

    ''' <summary>
    ''' When the form is activated after its due time has passed, for example after being minimized,
    ''' it refreshes immediately. Otherwise it only redraws the status.
    ''' </summary>
    Private Async Sub SahipForm_Activated(sender As Object, e As EventArgs)
        If Not Kapatildi AndAlso Not Yenileniyor AndAlso OtomatikYenileItem.Checked AndAlso Date.Now >= SonrakiYenileme Then
            Await YenileAsync(kullaniciIstegi:=False)
        ElseIf Not Kapatildi AndAlso Not Yenileniyor AndAlso OtomatikYenileItem.Checked Then
            DurumuGuncelle()
        End If
    End Sub

End Class
End Namespace
