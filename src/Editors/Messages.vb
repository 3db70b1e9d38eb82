' Shows user-facing messages, OK/Cancel prompts, toast and alert notifications and a timed splash,
' and writes error logs to a daily file. Most methods wrap a DevExpress dialog or popup captioned
' with ApplicationName. Most also swallow their own failures, so reporting a problem does not
' raise a new one. Hata(ex) turns common database and runtime exception texts into friendlier
' wording, shows it, then passes the raw message and stack trace to HataLogYaz; BildirimAlert logs
' through the same method for the error type. The alert's mark-as-read button carries the
' notification ID in its element ID, which the click handler parses back and hands to
' MarkBildirimAsRead to update the database row.
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports System.Drawing
Namespace Editors

''' <summary>
''' Obredex mesajları ve bildirimleri yönetmek için kullanılacak sınıf
''' </summary>
Public Class Messages

    ''' <summary>
    ''' Bildirim tipi enumu
    ''' </summary>
    Public Enum BildirimTipi
        ''' <summary>
        ''' Bildirim and ShowSuccessSplash treat Hatirlatma and Hosgeldin like their default case;
        ''' only BildirimAlert gives these two values their own colour, timing and buttons.
        ''' </summary>
        Bilgi
        Basarili
        Uyari
        Hata
        Hatirlatma
        Hosgeldin
    End Enum

#Region "Properties"

    ''' <summary>
    ''' Used as the caption of every message box here and, when not empty, as the toast application
    ''' ID and name; when it is Nothing or empty, Bildirim uses a fixed default name instead.
    ''' </summary>
    Public Property ApplicationName As String
    ''' <summary>
    ''' Read only by BildirimAlert, which passes it to AlertControl.Show as the alert's owner; the
    ''' constructors without this argument leave it Nothing.
    ''' </summary>
    Public Property owner As Form

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Sets only the caption; owner stays Nothing.
    ''' </summary>
    Sub New(_ApplicationName As String)

        ApplicationName = _ApplicationName

    End Sub
    ''' <summary>
    ''' Sets both the caption and the owner form used by BildirimAlert.
    ''' </summary>
    Sub New(_ApplicationName As String, _owner As Form)

        ApplicationName = _ApplicationName
        owner = _owner

    End Sub
    ''' <summary>
    ''' ApplicationName stays Nothing, which Bildirim treats as empty and replaces with its fixed
    ''' default name.
    ''' </summary>
    Sub New()

    End Sub
#End Region

#Region "Saved / Deleted / ex"

    ''' <summary>
    ''' Default texts kept as instance properties so a caller can replace them per instance; no
    ''' method in this class reads these or the prompt and notification texts below.
    ''' </summary>
    Public Property Saved As String = "Ekrandaki Bilgi Başarıyla Kayıt Edildi ..."
    Public Property Canceled As String = "Ekrandaki Bilgi Başarıyla İptal Edildi ..."
    Public Property Deleted As String = "Ekrandaki Bilgi Başarıyla Silindi ..."
    ''' <summary>
    ''' Joins the exception message and stack trace with a CR/LF, the same text Hata(ex) shows when
    ''' Islemler.Debug is set.
    ''' </summary>
    Public Function InfoErrorStr(ByVal ex As Exception) As String
        Try
            Dim infoerror As String
            infoerror = ex.Message + vbCrLf + ex.StackTrace
            Return infoerror
        Catch aa As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Props"

    ''' <summary>
    ''' Kayıt sorulacak mesaj
    ''' </summary>
    Public Property AskSave As String = "Ekrandaki Bilgiyi Kayıt Etmek İstediğinizden Emin Misiniz..."
    ''' <summary>
    ''' Silme Sorulacak Mesaj
    ''' </summary>
    Public Property AskDelete As String = "Ekrandaki Bilgiyi Silmek İstediğinizden Emin Misiniz ..."
    ''' <summary>
    ''' Pencere Kapatmak Mesajı
    ''' </summary>
    Public Property AskClose As String = "Pencereyi Kapatmak İstediğinizden Emin Misiniz ..."
    ''' <summary>
    ''' These prompts put a CR/LF after the shared "not saved" sentence, so the question appears on
    ''' its own second line in the dialog.
    ''' </summary>
    Public Property AskCloseSave As String = "Ekrandaki Bilgi Kayıt Edilmemiş." & vbCrLf & "Yinede Pencereyi Kapatmak İstediğinizden Emin Misiniz ..."
    Public Property AskNew As String = "Ekrandaki Bilgi Kayıt Edilmemiş." & vbCrLf & "Yinede Yeni Kayıt Açmak İstediğinizden Emin Misiniz ..."
    Public Property AskAdd As String = "Ekrandaki Bilgi Kayıt Edilmemiş." & vbCrLf & "Yinede Kaydı Açmak İstediğinizden Emin Misiniz ..."
    Public Property AskCancel As String = "Ekrandaki Bilgiyi İptal Etmek İstediğinizden Emin Misiniz ..."
    Public Property AskSaveAs As String = "Ekrandaki Bilgi Kayıt Edilmemiş." & vbCrLf & "Yinede Farklı Kayıt Etmek İstediğinizden Emin Misiniz ..."
    Public Property Seviye As String = "Kullanıcı Seviye Hatası ..."

    ' Bildirim mesajları
    Public Property IslemTamamlandi As String = "İşlemler başarıyla tamamlandı."
    Public Property KayitBasarili As String = "Kayıt başarıyla oluşturuldu."
    Public Property GuncellemeBasarili As String = "Kayıt başarıyla güncellendi."
    Public Property SilmeBasarili As String = "Kayıt başarıyla silindi."
    Public Property GonderimBasarili As String = "Gönderim başarıyla tamamlandı."
    Public Property OnayBasarili As String = "Onaylama işlemi başarıyla tamamlandı."

    ' Bildirim başlıkları
    Public Property BaslikBasarili As String = "İşlem Başarılı"
    Public Property BaslikHata As String = "Hata Oluştu"
    Public Property BaslikUyari As String = "Uyarı"
    Public Property BaslikBilgi As String = "Bilgi"
    Public Property BaslikOnay As String = "Onay"
    Public Property BaslikHatirlatma As String = "Hatırlatma"

    ' Hata mesajları
    Public Property HataKayitBulunamadi As String = "Kayıt bulunamadı."
    Public Property HataDogrulama As String = "Lütfen zorunlu alanları kontrol ediniz."
    Public Property HataMukerrer As String = "Bu kayıt daha önce sisteme eklenmiş."
    Public Property HataYetki As String = "Bu işlem için yetkiniz bulunmamaktadır."
    Public Property HataBeklenmeyen As String = "Beklenmeyen bir hata oluştu."

    ' Diğer uyarı mesajları
    Public Property UyariSecimYok As String = "Lütfen bir kayıt seçiniz."
    Public Property UyariVeriYok As String = "Görüntülenecek veri bulunamadı."

    ' Durum mesajları
    Public Property DurumYukleniyor As String = "Yükleniyor, lütfen bekleyiniz..."
    Public Property DurumIsleniyor As String = "İşleniyor..."

#End Region

#Region "Functions"

    ''' <summary>
    ''' Shows an OK-only box with an error icon for MsgStyle.Hata and an information icon for
    ''' MsgStyle.Bilgi; any other style returns without showing anything, and display failures are
    ''' swallowed.
    ''' </summary>
    Public Sub Mesaj(ByVal Metin As String, _MsgStyle As Enums.MsgStyle)
        Try
            If _MsgStyle = Enums.MsgStyle.Hata Then
                XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf _MsgStyle = Enums.MsgStyle.Bilgi Then
                XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Boolean variant: True gives the error icon and False the information icon, so every call
    ''' shows a box.
    ''' </summary>
    Public Sub Mesaj(ByVal Metin As String, Hatami As Boolean)
        Try
            If Hatami Then
                XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the button pressed in an OK/Cancel box; for a style other than Hata or Bilgi no box
    ''' appears and the function returns DialogResult's default, None. Unlike Mesaj, exceptions
    ''' reach the caller.
    ''' </summary>
    Public Function Sor(ByVal Metin As String, _MsgStyle As Enums.MsgStyle) As DialogResult
        Try
            If _MsgStyle = Enums.MsgStyle.Hata Then
                Sor = XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OKCancel, MessageBoxIcon.Error)
            ElseIf _MsgStyle = Enums.MsgStyle.Bilgi Then
                Sor = XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Always shows an OK/Cancel box and returns OK or Cancel as the user chooses; unlike Mesaj,
    ''' exceptions reach the caller.
    ''' </summary>
    Public Function Sor(ByVal Metin As String, Hatami As Boolean) As DialogResult
        Try
            If Hatami Then
                Sor = XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OKCancel, MessageBoxIcon.Error)
            Else
                Sor = XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' When a known phrase is found, the raw exception message is replaced by a friendlier Turkish
    ''' sentence plus a footer. The footer holds a support note, the current time and the user from
    ''' Islemler.KulKod/KulAdi. The raw message and stack trace are always logged afterwards,
    ''' whatever text was shown.
    ''' </summary>
    Public Sub Hata(ex As Exception)
        Try
            ' The footer is appended only to mapped messages; an unmatched exception is shown with
            ' its plain message and no footer.
            Dim sFooter As String = vbCrLf & "Lütfen Obredex Tech ekibi ile iletişime geçiniz." &
                                vbCrLf & "Tarih / Saat: " & Now.ToString("dd.MM.yyyy HH:mm:ss") &
                                vbCrLf & Islemler.KulKod & " - " & Islemler.KulAdi
            Dim sMsj As String = ex.Message
            ' SQL/Veritabanı hataları için yaygın hata mesajlarını kontrol et
            Dim msgLower As String = ex.Message.ToLowerInvariant()
            ' Order decides overlaps: a message containing both "invalid object name" and "syntax
            ' error" gets the table/view wording because that test comes first.
            If msgLower.Contains("invalid object name") Then
                sMsj = "Veritabanında eksik veya hatalı tablo/görünüm ismi kullanılmış." & sFooter
            ElseIf msgLower.Contains("syntax error") OrElse msgLower.Contains("incorrect syntax near") Then
                sMsj = "SQL sorgusunda yazım hatası tespit edildi. Sorgu kontrol edilmeli." & sFooter
            ElseIf msgLower.Contains("timeout expired") Then
                sMsj = "Veritabanı işlem süresi aşıldı. Sunucuya bağlantı kopmuş olabilir." & sFooter
            ElseIf msgLower.Contains("login failed") Then
                sMsj = "Veritabanı bağlantısı sağlanamadı. Giriş bilgileri veya yetkiler kontrol edilmeli." & sFooter
            ElseIf msgLower.Contains("could not find stored procedure") Then
                sMsj = "Kayıtlı prosedür (Stored Procedure) bulunamadı." & sFooter
            ElseIf msgLower.Contains("conversion failed") Then
                sMsj = "Veri türü dönüşüm hatası. Sayı, tarih veya metin biçimleri uyumsuz olabilir." & sFooter
            ElseIf msgLower.Contains("object reference not set") Then
                sMsj = "Boş (null) bir nesneye erişilmeye çalışıldı. Sistem geliştiricisine iletilmeli." & sFooter
            ElseIf msgLower.Contains("access denied") OrElse msgLower.Contains("unauthorized") Then
                sMsj = "Yetkisiz erişim hatası. Gerekli izinler kontrol edilmeli." & sFooter
            ElseIf msgLower.Contains("string or binary data would be truncated") Then
                sMsj = "Veri uzunluğu hedef alandaki sınırı aşıyor. Alan uzunlukları kontrol edilmeli." & sFooter
            End If

            ' Debug mode discards the mapped text and footer and shows the full message and stack
            ' trace instead.
            If Islemler.Debug Then
                sMsj = ex.Message & vbCrLf & ex.StackTrace
            End If

            XtraMessageBox.Show(sMsj, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' XtraMessageBox.Show is modal, so this log write happens only after the user closes
            ' the box; it records the raw message even when a friendly text was displayed.
            HataLogYaz(ex.Message, ex.StackTrace)

        Catch ex2 As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends one entry to the current day's log file; stackTrace, baslik and detay are optional,
    ''' and each is written only when not blank. Any I/O error is swallowed, so logging never
    ''' interrupts the caller.
    ''' </summary>
    Private Sub HataLogYaz(mesaj As String, Optional stackTrace As String = "", Optional baslik As String = "", Optional detay As String = "")
        Try
            ' 1. Log klasör yolunu belirle
            Dim basePath As String = Islemler.ApplicationServerPath
            ' A blank server path falls back to the executable's folder, so the Log folder is then
            ' created beside the application.
            If String.IsNullOrWhiteSpace(basePath) Then basePath = Application.StartupPath

            Dim logDir As String = System.IO.Path.Combine(basePath, "Log")

            ' 2. Klasör yoksa oluştur
            If Not My.Computer.FileSystem.DirectoryExists(logDir) Then
                ' Created on first use; later calls find the folder and skip this.
                My.Computer.FileSystem.CreateDirectory(logDir)
            End If

            ' 3. Log dosya adı (tarihli)
            Dim logFileName As String = Now.ToString("yyyy_MM_dd") & ".obredex"
            ' One file per calendar day: the name is the local date as year_month_day with a fixed
            ' extension, so all of a day's entries accumulate in one file and a new file starts
            ' after midnight.
            Dim logFilePath As String = System.IO.Path.Combine(logDir, logFileName)

            ' 4. Log içeriği hazırla
            Dim logText As String = Now.ToString("dd.MM.yyyy HH:mm:ss") & " - " & Islemler.KulKod & " - " & Islemler.KulAdi & " - " & My.Computer.Name & vbCrLf
            ' Entry layout is a header line (timestamp, user code, user name, machine name), then
            ' title, message, detail and stack trace, each on its own line when present.
            If Not String.IsNullOrWhiteSpace(baslik) Then
                logText &= baslik & vbCrLf
            End If
            logText &= mesaj & vbCrLf
            If Not String.IsNullOrWhiteSpace(detay) Then
                logText &= detay & vbCrLf
            End If
            If Not String.IsNullOrWhiteSpace(stackTrace) Then
                logText &= stackTrace & vbCrLf
            End If
            ' The dashed line closes the entry so entries can be told apart. The entry is then
            ' appended: WriteAllText with True creates the file if it is absent and otherwise adds
            ' to its end.
            logText &= "------------------------------" & vbCrLf

            ' 5. Dosyaya yaz (append)

            My.Computer.FileSystem.WriteAllText(logFilePath, logText, True)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads a source line number from the stack trace, trying the Turkish-localized marker ":
    ''' satır " first and the English ":line" second. Returns 0 when neither marker is found or the
    ''' text after it doesn't parse. It also returns 0 when StackTrace is Nothing, because the
    ''' exception lands in the Catch and the function ends with the Integer default.
    ''' </summary>
    Public Function GetErrorLine(ex As Exception) As Integer
        Try
            Dim errorLine As Integer = 0
            ' LastIndexOf picks the last frame in the trace, which is the outermost caller rather
            ' than the frame that threw.
            Dim lineIndex As Integer = ex.StackTrace.LastIndexOf(": satır ")
            If lineIndex <> -1 Then
                ' Substring runs to the end of the trace, so parsing succeeds only when the number
                ' is the last non-blank text. Example: "...in a.vb: satır 42" leaves " 42", which
                ' parses to 42. Anything else after the number makes TryParse fail and reset
                ' errorLine to 0.
                Dim lineNumberStr As String = ex.StackTrace.Substring(lineIndex + ": satır ".Length)
                Integer.TryParse(lineNumberStr, errorLine)
            Else
                ' A frame ends "file.vb:line 42". The leading space before the number is
                ' absorbed by TryParse.
                lineIndex = ex.StackTrace.LastIndexOf(":line")
                If lineIndex <> -1 Then
                    Dim lineNumberStr As String = ex.StackTrace.Substring(lineIndex + ":line".Length)
                    Integer.TryParse(lineNumberStr, errorLine)
                End If
            End If
            Return errorLine
        Catch oErr As Exception

        End Try

    End Function
    ''' <summary>
    ''' Shows the given text in an error box with the caption; unlike Hata(ex) it neither rewrites
    ''' nor logs the text.
    ''' </summary>
    Public Sub Hata(ByVal Metin As String)
        Try

            XtraMessageBox.Show(Metin, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Shows a Windows toast through a new ToastNotificationsManager built on each call. The type
    ''' picks the template, sound and image. Any failure falls back to a classic MsgBox with baslik
    ''' as the caption.
    ''' </summary>
    Public Sub Bildirim(baslik As String, metin As String, Optional tip As BildirimTipi = BildirimTipi.Bilgi, Optional KodveyaRef As String = "0")
        Try


            Dim toastNotificationsManager1 As DevExpress.XtraBars.ToastNotifications.ToastNotificationsManager
            toastNotificationsManager1 = New DevExpress.XtraBars.ToastNotifications.ToastNotificationsManager()

            ' ID and name both fall back to the same fixed default when ApplicationName is Nothing
            ' or empty.
            toastNotificationsManager1.ApplicationId = If(String.IsNullOrEmpty(ApplicationName), "Obredex Tech ERP", ApplicationName)
            toastNotificationsManager1.ApplicationName = If(String.IsNullOrEmpty(ApplicationName), "Obredex Tech ERP", ApplicationName)

            Dim toast1 As DevExpress.XtraBars.ToastNotifications.ToastNotification = New DevExpress.XtraBars.ToastNotifications.ToastNotification()

            ' A fresh Guid on each call gives every toast a distinct ID, even when header and body
            ' repeat.
            toast1.ID = System.Guid.NewGuid()
            toast1.Header = baslik
            toast1.Body = metin

            ' Basarili, Hata and Uyari use the image-and-text template with their own picture and
            ' sound; Bilgi, Hatirlatma and Hosgeldin fall to Case Else, which uses a text-only
            ' template with no image.
            Select Case tip
                Case BildirimTipi.Basarili

                    toast1.Template = DevExpress.XtraBars.ToastNotifications.ToastNotificationTemplate.ImageAndText01
                    toast1.Sound = DevExpress.XtraBars.ToastNotifications.ToastNotificationSound.IM
                    toast1.Image = My.Resources.Resources.basarili

                Case BildirimTipi.Hata
                    toast1.Template = DevExpress.XtraBars.ToastNotifications.ToastNotificationTemplate.ImageAndText01
                    toast1.Sound = DevExpress.XtraBars.ToastNotifications.ToastNotificationSound.SMS
                    toast1.Image = My.Resources.Resources.basarisiz

                Case BildirimTipi.Uyari
                    toast1.Template = DevExpress.XtraBars.ToastNotifications.ToastNotificationTemplate.ImageAndText01
                    toast1.Sound = DevExpress.XtraBars.ToastNotifications.ToastNotificationSound.Reminder
                    toast1.Image = My.Resources.Resources.uyari

                Case Else
                    toast1.Template = DevExpress.XtraBars.ToastNotifications.ToastNotificationTemplate.Text02
                    toast1.Sound = DevExpress.XtraBars.ToastNotifications.ToastNotificationSound.IM

            End Select

            Try

            Catch
            End Try


            ' The toast is added to the manager's collection before ShowNotification is called
            ' with it.
            toastNotificationsManager1.Notifications.Add(toast1)
            toastNotificationsManager1.ShowNotification(toast1)
        Catch ex As Exception
            ' Hata olursa klasik mesaj kutusu kullan
            MsgBox(metin, MsgBoxStyle.Information, baslik)
        End Try
    End Sub

    ''' <summary>
    ''' Gelişmiş bildirim gösterimi AlertControl kullanarak
    ''' </summary>
    ''' <param name="baslik">Bildirim başlığı</param>
    ''' <param name="metin">Bildirim metni</param>
    ''' <param name="tip">Bildirim tipi: Bilgi, Basarili, Uyari, Hata</param>
    ''' <param name="KodveyaRef">Referans kodu (Hatırlatmalar için)</param>
    Public Sub BildirimAlert(baslik As String, metin As String, Optional tip As BildirimTipi = BildirimTipi.Bilgi, Optional KodveyaRef As String = "0",
                             Optional BildirimID As Integer = 0,
                             Optional EkInt1 As Integer = 0,
                             Optional EkInt2 As Integer = 0,
                             Optional EkInt3 As Integer = 0,
                             Optional EkInt4 As Integer = 0,
                             Optional EkString1 As String = "",
                             Optional EkString2 As String = "",
                             Optional EkString3 As String = "",
                             Optional EkString4 As String = "")
        ' Each call builds its own AlertControl, icon set and HTML template, so alerts share no
        ' state. The type selects border colour, icon, sound and auto-close delay, and Hata alerts
        ' are also logged with every extra argument. Any failure is swallowed, and then no alert
        ' appears.
        Try
            Dim alertControl As New DevExpress.XtraBars.Alerter.AlertControl()
            alertControl.AllowHtmlText = True
            alertControl.ShowPinButton = False
            alertControl.LookAndFeel.UseDefaultLookAndFeel = True
            alertControl.AlwaysShowOnMainDisplay = True
            alertControl.FormLocation = DevExpress.XtraBars.Alerter.AlertFormLocation.BottomRight
            alertControl.ShowAnimationType = DevExpress.XtraBars.Alerter.AlertFormShowingEffect.SlideHorizontal
            alertControl.FormShowingEffect = DevExpress.XtraBars.Alerter.AlertFormShowingEffect.SlideHorizontal
            alertControl.ShowToolTips = True ' Kapatma düğmesi için ipucu göster

            ' İkon koleksiyonu oluştur
            Dim iconCollection As New DevExpress.Utils.SvgImageCollection()
            ' Icon loading has its own guard: an exception stops at the failing resource, keeping
            ' the icons added before it, and the alert still shows using the fallback below.
            Try
                iconCollection.Add("Basarili", My.Resources.Resources.svgbasarili)
                iconCollection.Add("Hata", My.Resources.Resources.svgbasarisiz)
                iconCollection.Add("Bilgi", My.Resources.Resources.svgbilgi)
            Catch
            End Try

            ' İkon koleksiyonunu ata
            alertControl.HtmlImages = iconCollection

            ' Renk ve stil ayarları
            Dim borderColor As String = ""
            Dim iconName As String = ""
            Dim resimTanim As DevExpress.Utils.Svg.SvgImage = Nothing
            Dim showOkButton As Boolean = True
            Dim showMarkAsReadButton As Boolean = False

            ' Delays are in milliseconds: 2 s for Hosgeldin, 3 s for Basarili, 5 s for Hata, Bilgi
            ' and Hatirlatma, and 7 s for Uyari. borderColor is used only as the read button's
            ' background in the styles below.
            Select Case tip
                Case BildirimTipi.Basarili
                    borderColor = "#4CAF50" ' Yeşil
                    iconName = "Basarili"
                    System.Media.SystemSounds.Hand.Play()
                    alertControl.AutoFormDelay = 3000 ' 3 saniye
                Case BildirimTipi.Hata
                    borderColor = "#F44336" ' Kırmızı
                    iconName = "Hata"
                    System.Media.SystemSounds.Hand.Play()
                    alertControl.AutoFormDelay = 5000 ' 5 saniye
                    ' Logged with metin as the message, baslik as the title and every reference
                    ' and extra value joined into the detail line; no stack trace is passed.
                    HataLogYaz(metin, , baslik, "BildirimAlert - Kod/Ref: " & (If(KodveyaRef, "0")) & " - BildirimID: " & BildirimID.ToString & " - EkInt1: " & EkInt1.ToString & " - EkInt2: " & EkInt2.ToString & " - EkInt3: " & EkInt3.ToString & " - EkInt4: " & EkInt4.ToString & " - EkString1: " & EkString1 & " - EkString2: " & EkString2 & " - EkString3: " & EkString3 & " - EkString4: " & EkString4)
                Case BildirimTipi.Uyari
                    borderColor = "#FF9800" ' Turuncu
                    iconName = "Hata"
                    System.Media.SystemSounds.Hand.Play()
                    alertControl.AutoFormDelay = 7000 ' 7 saniye
                Case BildirimTipi.Bilgi
                    borderColor = "#2196F3" ' Mavi
                    iconName = "Bilgi"
                    System.Media.SystemSounds.Hand.Play()
                    alertControl.AutoFormDelay = 5000 ' 5 saniye
                Case BildirimTipi.Hatirlatma
                    borderColor = "#673AB7" ' Mor
                    iconName = "Bilgi"
                    System.Media.SystemSounds.Hand.Play()
                    alertControl.AutoFormDelay = 5000
                    ' The mark-as-read button requires a positive ID, matching the click handler,
                    ' which ignores IDs of 0 or less.
                    If BildirimID > 0 Then
                        showMarkAsReadButton = True
                    End If

                ' Hosgeldin has the shortest delay and, below, no OK button, so the welcome alert
                ' simply closes by itself.
                Case BildirimTipi.Hosgeldin
                    borderColor = "#009688" ' Deniz yeşili
                    iconName = "Bilgi"
                    System.Media.SystemSounds.Asterisk.Play()
                    alertControl.AutoFormDelay = 2000


                    ' --- Daha yumuşak hoşgeldin davranışı ---
                    showOkButton = False
                Case Else
                    ' No icon is stored under "Uyari", so the check below replaces it with
                    ' "Basarili" when that icon loaded.
                    iconName = "Uyari"
            End Select

            ' Seçilen ikon koleksiyonda var mı kontrol et, yoksa varsayılan bir ikon kullan
            If iconCollection.ContainsKey(iconName) Then
                ' An icon name missing from the collection falls back to "Basarili" if that one
                ' loaded; otherwise iconName is left as is and resimTanim stays Nothing.
                resimTanim = iconCollection(iconName)
            ElseIf iconCollection.ContainsKey("Basarili") Then
                iconName = "Basarili"
                resimTanim = iconCollection("Basarili")
            End If

            ' Bildirim nesnesi oluştur - sadece metinlerle
            Dim alertInfo As New DevExpress.XtraBars.Alerter.AlertInfo(baslik, metin)
            alertInfo.ImageOptions.SvgImage = resimTanim
            ' Tag holds the ID on the AlertInfo; the click handler, however, reads it back from
            ' the button's element ID.
            alertInfo.Tag = BildirimID ' Bildirim ID'sini saklamak için

            Dim buttonHtml As String = ""

            ' "Okundu Olarak İşaretle" düğmesi - sadece hatırlatmalar için
            If showMarkAsReadButton Then
                ' The ID is embedded in the element ID, e.g. 57 gives "readButton_57", which
                ' AlertControl1_HtmlElementMouseClick strips back to 57.
                buttonHtml &= "<div id='readButton_" & BildirimID & "' class='read-button'>Okundu Olarak İşaretle</div>"
            End If

            ' OK düğmesi eklensin (gerekirse)
            If showOkButton Then
                buttonHtml &= "<div id='okButton' class='ok-button'>OK</div>"
            End If

            ' Hatırlatma meta metni: Yalnızca Bildirim tipi Hatırlatma ise ve KodveyaRef dolu ise göster
            Dim refText As String = (If(KodveyaRef, "").Trim())
            ' Reference text appears only for Hatirlatma, and only when it is non-blank and not
            ' "0", the parameter's default; Nothing is treated as empty.
            Dim showMetaText As Boolean = (tip = BildirimTipi.Hatirlatma AndAlso Not String.IsNullOrWhiteSpace(refText) AndAlso refText <> "0")
            Dim metaHtml As String = ""
            If showMetaText Then
                metaHtml = "<div class='meta-text'>" & refText & "</div>"
            End If

            ' HTML template oluştur - metin içeriği aynı yere yerleşecek
            Dim styles As String = "
.container{
    padding: 8px 10px 10px 8px;
}
.popup{
    width: 292px;
    height: auto;
    padding: 14px 14px 12px 14px;
    background-color: #ffffff;
    border-radius: 10px;
    box-shadow: 0 6px 18px rgba(0,0,0,0.18);
    display: flex;
    flex-direction: column;
    color: #111827;
    font-family: 'Segoe UI';
    text-align: center;
    border: 1px solid #e5e7eb;
}
.image{
    width: 64px;
    height: 64px;
    align-self: center;
}
.caption{
    margin-top: 6px;
    padding: 2px 6px 0 6px;
    font-size: 14pt;
    font-weight: 700;
    line-height: 1.25;
    color: #0f172a;
}
.text{
    padding: 6px 8px 0 8px;
    font-size: 10.5pt;
    line-height: 1.4;
    word-wrap: break-word;
    color: #1f2937;
}
.meta-text{
    margin-top: 7px;
    font-size: 10pt;
    font-weight: 600;
    color: #2d4fb8;
    text-align: center;
    word-break: break-word;
}
.actions{
    margin-top: 10px;
    display:flex;
    flex-direction:column;
    align-items:center;
    gap:8px;
}
.ok-button{
    min-width: 80px;
    padding: 6px 12px;
    color: #ffffff;
    background-color: @Primary;
    border-radius: 7px;
    font-size: 11pt;
    font-weight: 600;
    cursor: pointer;
}
.read-button{
    min-width: 185px;
    padding: 7px 12px;
    color: #ffffff;
    background-color: " & borderColor & ";
    border-radius: 7px;
    font-size: 10.5pt;
    font-weight: 600;
    cursor: pointer;
}
.ok-button:hover{ background-color: @Primary/0.85; }
.read-button:hover{ opacity: 0.9; }"

            ' baslik and metin are HTML-encoded, so markup characters in them show as plain text.
            ' The img src is a key of HtmlImages, which is how the chosen SVG icon reaches the
            ' template.
            Dim template As String = "
<div class='container'>
    <div class='popup'>
        <img src='" & iconName & "' class='image' />
        <div class='caption'>" & System.Net.WebUtility.HtmlEncode(baslik) & "</div>
        <div class='text'>" & System.Net.WebUtility.HtmlEncode(metin) & "</div>
        " & metaHtml & "
        <div class='actions'>
            " & buttonHtml & "
        </div>
    </div>
</div>"

            ' Template and styles are assigned before the click handler is attached and the alert
            ' is shown.
            alertControl.HtmlTemplate.Template = template
            alertControl.HtmlTemplate.Styles = styles

            ' Olay işleyiciyi ekle
            AddHandler alertControl.HtmlElementMouseClick, AddressOf AlertControl1_HtmlElementMouseClick

            ' Bildirimi göster
            alertControl.Show(owner, alertInfo)

        Catch ex As Exception
        End Try
    End Sub

    ' Bildirim form tıklama olayını işle
    Private Sub AlertControl1_HtmlElementMouseClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Alerter.AlertHtmlElementMouseEventArgs)
        ' Clicking okButton or closeButton, or anything inside them, closes the popup. A
        ' readButton_ element marks the notification read and closes the popup only if its ID
        ' parses to a positive number. A click anywhere else toggles the popup's pinned state.
        Try
            ' Kapat veya OK düğmesine tıklandığında kapat
            If Object.Equals(e.ElementId, "closeButton") OrElse e.ParentHasId("closeButton") OrElse
               Object.Equals(e.ElementId, "okButton") OrElse e.ParentHasId("okButton") Then
                CType(e.HtmlPopup, HtmlContentPopup).Close()
            ElseIf e.ElementId IsNot Nothing AndAlso e.ElementId.StartsWith("readButton_") Then
                ' Okundu olarak işaretle düğmesine tıklandı
                Dim bildirimIDStr As String = e.ElementId.Replace("readButton_", "")
                Dim bildirimID As Integer = 0

                ' A failed parse or an ID of 0 or less leaves the popup open and touches no
                ' database row.
                If Integer.TryParse(bildirimIDStr, bildirimID) AndAlso bildirimID > 0 Then
                    ' Bildirimi okundu olarak işaretle
                    MarkBildirimAsRead(bildirimID)
                    CType(e.HtmlPopup, HtmlContentPopup).Close()
                End If
            Else
                e.HtmlPopup.Pinned = Not e.HtmlPopup.Pinned
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' Bildirimi okundu olarak işaretle
    Private Sub MarkBildirimAsRead(aktId As Integer)
        Try
            ' Opens a separate connection built from the connection string of Islemler.Command's
            ' connection; Using closes it again even when the update throws.
            Using connection As New SqlClient.SqlConnection(Islemler.Command.Connection.ConnectionString)
                connection.Open()

                Using command As New SqlClient.SqlCommand()
                    command.Connection = connection
                    ' The table is qualified with the database name from Islemler.SirketName. The
                    ' values go in as parameters: OKUNDU is 1, OKUNMATARIHI is the local current
                    ' time, and ID selects the notification row.
                    command.CommandText = "UPDATE " & Islemler.SirketName & "..TBILDIRIMAKT SET OKUNDU=@OKUNDU, OKUNMATARIHI=@OKUNMATARIHI WHERE ID=@ID"
                    command.Parameters.AddWithValue("@OKUNDU", 1)
                    command.Parameters.AddWithValue("@OKUNMATARIHI", Now)
                    command.Parameters.AddWithValue("@ID", aktId)
                    ' Errors are swallowed, so a failed update leaves the row unchanged without
                    ' any message, and the handler still closes the popup.
                    command.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Shows a borderless 450×110 top-most form that fades in, stays, fades out and closes itself,
    ''' driven by a Windows Forms timer. Show is non-modal, so the method returns at once. If
    ''' building the form fails, a plain information box is shown instead.
    ''' </summary>
    Public Sub ShowSuccessSplash(Optional Message As String = "İşlem Başarıyla Tamamlandı", Optional Tip As BildirimTipi = BildirimTipi.Basarili)
        Try
            ' Form oluştur
            Dim xfrmSuccess As New DevExpress.XtraEditors.XtraForm()
            xfrmSuccess.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            xfrmSuccess.StartPosition = FormStartPosition.CenterScreen
            xfrmSuccess.Size = New System.Drawing.Size(450, 110)
            xfrmSuccess.TopMost = True
            xfrmSuccess.ShowInTaskbar = False
            xfrmSuccess.AllowTransparency = True

            ' Form arkaplan rengi
            xfrmSuccess.BackColor = Color.White

            ' Html içerik kontrolü oluştur
            Dim xHtmlControl As New DevExpress.XtraEditors.HtmlContentControl()
            xHtmlControl.Dock = Windows.Forms.DockStyle.Fill

            ' Renkler
            Dim AccentColor As String = "#4CAF50"
            Dim IconChar As String = "✓"
            Dim TitleText As String = "BAŞARILI"
            Dim BackColor As String = "rgba(76, 175, 80, 0.1)"

            Select Case Tip
                Case BildirimTipi.Hata
                    AccentColor = "#F44336"
                    BackColor = "rgba(244, 67, 54, 0.1)"
                    IconChar = "✕"
                    TitleText = "HATA"
                Case BildirimTipi.Uyari
                    AccentColor = "#FF9800"
                    BackColor = "rgba(255, 152, 0, 0.1)"
                    IconChar = "!"
                    TitleText = "UYARI"
                Case BildirimTipi.Bilgi
                    AccentColor = "#2196F3"
                    BackColor = "rgba(33, 150, 243, 0.1)"
                    IconChar = "i"
                    TitleText = "BİLGİ"
            End Select

            Dim xStyles As String = "
                    body {
                        font-family: 'Segoe UI Semibold', 'Segoe UI', sans-serif;
                        padding: 0;
                        margin: 0;
                    }
                    .container {
                        display: flex;
                        flex-direction: row;
                        align-items: center;
                        height: 100%;
                        padding: 0 20px;
                        background-color: #FFFFFF;
                        border: 1px solid #E0E0E0;
                        border-left: 8px solid " & AccentColor & ";
                        box-sizing: border-box;
                    }
                    .icon-box {
                        width: 48px;
                        height: 48px;
                        border-radius: 50%;
                        background-color: " & BackColor & ";
                        color: " & AccentColor & ";
                        display: flex;
                        align-items: center;
                        justify-content: center;
                        font-size: 24px;
                        margin-right: 15px;
                    }
                    .content {
                        display: flex;
                        flex-direction: column;
                        justify-content: center;
                    }
                    .title {
                        color: " & AccentColor & ";
                        font-size: 12px;
                        font-weight: bold;
                        letter-spacing: 1px;
                        margin-bottom: 2px;
                        text-transform: uppercase;
                    }
                    .message {
                        color: #333333;
                        font-size: 16px;
                        font-weight: 600;
                    }
                "

            ' Only Message is HTML-encoded; the icon character and title come from the fixed
            ' values chosen above.
            Dim xTemplate As String = "
                    <div class='container'>
                        <div class='icon-box'>" & IconChar & "</div>
                        <div class='content'>
                            <div class='title'>" & TitleText & "</div>
                            <div class='message'>" & System.Net.WebUtility.HtmlEncode(Message) & "</div>
                        </div>
                    </div>
                "

            xHtmlControl.HtmlTemplate.Template = xTemplate
            xHtmlControl.HtmlTemplate.Styles = xStyles

            xfrmSuccess.Controls.Add(xHtmlControl)

            ' Animasyon değişkenleri ve timer
            Dim AnimationTimer As New System.Windows.Forms.Timer()
            ' Each tick is one step at a nominal 15 ms. Steps 0–19 raise opacity by 0.05, reaching
            ' 1 after 20 ticks (about 0.3 s). Steps 20–199 hold for 180 ticks (about 2.7 s), steps
            ' 200–219 fade back to 0, and step 220 stops the timer and closes the form, about 3.3
            ' s in all.
            AnimationTimer.Interval = 15 ' Daha akıcı bir animasyon için kısa interval

            ' step and currentOpacity are captured by the lambda, so they persist between ticks
            ' and belong to this one form's animation.
            Dim [step] As Integer = 0
            Dim currentOpacity As Double = 0.0
            xfrmSuccess.Opacity = currentOpacity

            ' Animasyon Tick olayı
            AddHandler AnimationTimer.Tick, Sub(Atick, Etick)
                                                If [step] < 20 Then
                                                    ' Açılma fazı (Fade In)
                                                    currentOpacity += 0.05
                                                    ' The clamps keep Opacity within 0 to 1 despite
                                                    ' floating-point drift from adding or subtracting
                                                    ' 0.05 twenty times.
                                                    If currentOpacity > 1 Then currentOpacity = 1
                                                    xfrmSuccess.Opacity = currentOpacity
                                                ElseIf [step] < 200 Then
                                                    ' Gösterim fazı (Bekleme)
                                                ElseIf [step] < 220 Then
                                                    ' Kapanma fazı (Fade Out)
                                                    currentOpacity -= 0.05
                                                    If currentOpacity < 0 Then currentOpacity = 0
                                                    xfrmSuccess.Opacity = currentOpacity
                                                Else
                                                    AnimationTimer.Stop()
                                                    xfrmSuccess.Close()
                                                End If

                                                [step] += 1
                                            End Sub

            ' Opacity is already 0 when the timer starts and the form is shown, so the form first
            ' appears invisible and then fades in.
            AnimationTimer.Start()
            xfrmSuccess.Show()
        Catch oErr As Exception
            ' Eski yöntemle göster
            XtraMessageBox.Show(Message, "Bilgi", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

End Class
End Namespace
