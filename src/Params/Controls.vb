Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports ElleVel.Obredex.Enums
Imports System.Windows.Forms
Imports System.Web
Imports ElleVel.Obredex.Editors


Namespace Params
''' <summary>
''' Holds the shared period check that decides whether a record date falls inside a module's allowed
''' period; it keeps no instance state of its own.
''' </summary>
Public Class Controls
    Inherits ParamList

    ''' <summary>
    ''' Returns True when a record dated GelenTarih may be saved in module Mdl. It may show a
    ''' blocking message or a confirmation prompt first. Flag 0 blocks, flag 2 asks, and any other
    ''' flag lets the date through.
    ''' </summary>
    Public Shared Function DonemKontrol(GelenTarih As Date, Mdl As Moduller) As Boolean
        Dim BasTar, BitTar As Date
        Dim BasDurum, BitDurum As Integer

        Try
            ' All blocking messages and confirmation prompts below go through this one instance,
            ' so a single call can show at most one start and one end dialog.
            Dim msg As New Editors.Messages(Islemler.ApplicationName)

            ' For a module not listed here, the dates stay at 01/01/0001 and the flags at 0. Any
            ' later date then fails the end check and is blocked.
            Select Case Mdl
                ' The module's shared period values are read again on every call, so a changed
                ' setting takes effect on the next check without any reset here.
                Case Moduller.Cari
                    BasTar = Cari.GDonemBasTar
                    BitTar = Cari.GDonemBitTar
                    BasDurum = Cari.GDonemBasFlag
                    BitDurum = Cari.GDonemBitFlag
                Case Moduller.Stok
                    BasTar = Stok.GDonemBasTar
                    BitTar = Stok.GDonemBitTar
                    BasDurum = Stok.GDonemBasFlag
                    BitDurum = Stok.GDonemBitFlag
                Case Moduller.Fatura
                    BasTar = Fatura.GDonemBasTar
                    BitTar = Fatura.GDonemBitTar
                    BasDurum = Fatura.GDonemBasFlag
                    BitDurum = Fatura.GDonemBitFlag
                Case Moduller.Muhasebe
                    BasTar = Muhasebe.GDonemBasTar
                    BitTar = Muhasebe.GDonemBitTar
                    BasDurum = Muhasebe.GDonemBasFlag
                    BitDurum = Muhasebe.GDonemBitFlag
                Case Moduller.Irsaliye
                    BasTar = Irsaliye.GDonemBasTar
                    BitTar = Irsaliye.GDonemBitTar
                    BasDurum = Irsaliye.GDonemBasFlag
                    BitDurum = Irsaliye.GDonemBitFlag
                Case Moduller.Siparis
                    ' Siparis, Satinalma, Teklif and ServisTeklif expose their period as
                    ' GDonemBas, GDonemBit, GDonemBasDurum and GDonemBitDurum, not the Tar and
                    ' Flag names the other modules use; Moduller.TeklifServis reads from
                    ' ServisTeklif.
                    BasTar = Siparis.GDonemBas
                    BitTar = Siparis.GDonemBit
                    BasDurum = Siparis.GDonemBasDurum
                    BitDurum = Siparis.GDonemBitDurum
                Case Moduller.Uretim
                    BasTar = Uretim.GDonemBasTar
                    BitTar = Uretim.GDonemBitTar
                    BasDurum = Uretim.GDonemBasFlag
                    BitDurum = Uretim.GDonemBitFlag
                Case Moduller.SatinAlma
                    BasTar = Satinalma.GDonemBas
                    BitTar = Satinalma.GDonemBit
                    BasDurum = Satinalma.GDonemBasDurum
                    BitDurum = Satinalma.GDonemBitDurum
                Case Moduller.Kasa
                    BasTar = Kasa.GDonemBasTar
                    BitTar = Kasa.GDonemBitTar
                    BasDurum = Kasa.GDonemBasFlag
                    BitDurum = Kasa.GDonemBitFlag
                Case Moduller.Banka
                    BasTar = Banka.GDonemBasTar
                    BitTar = Banka.GDonemBitTar
                    BasDurum = Banka.GDonemBasFlag
                    BitDurum = Banka.GDonemBitFlag
                Case Moduller.Teklif
                    BasTar = Teklif.GDonemBas
                    BitTar = Teklif.GDonemBit
                    BasDurum = Teklif.GDonemBasDurum
                    BitDurum = Teklif.GDonemBitDurum
                Case Moduller.TeklifServis
                    BasTar = ServisTeklif.GDonemBas
                    BitTar = ServisTeklif.GDonemBit
                    BasDurum = ServisTeklif.GDonemBasDurum
                    BitDurum = ServisTeklif.GDonemBitDurum
            End Select

            ' Each check below assigns Donem outright. A confirmed end prompt can overwrite a
            ' start block, but only when the start date lies after the end date.
            Dim Donem As Boolean = True

            If GelenTarih.ToString = "" Then
                msg.Mesaj("Kayıt Tarihi Girilmemiş, Lütfen Kayıt Tarihi Giriniz...", True)
                Donem = False
            End If

            ''Dönem Başlangıç Kontrolleri
            If GelenTarih.ToString("yyyyMMdd") < BasTar.ToString("yyyyMMdd") And BasDurum = 0 And BasTar.Year <> 1900 Then
                ' Dates are compared as eight-digit yyyyMMdd strings, which order the same way as
                ' the dates and ignore the time of day. For example, "20240215" < "20240301" puts
                ' 15 Feb 2024 before a 1 Mar 2024 start, while any time on 1 Mar itself passes. A
                ' start date in year 1900 switches the whole start check off, whatever its flag.
                msg.Mesaj("Dönem Başlangıç Tarihinden (" & BasTar.ToShortDateString & ") Önceye Fiş Kayıt Edilemez ...", True)
                Donem = False
            ElseIf GelenTarih.ToString("yyyyMMdd") < BasTar.ToString("yyyyMMdd") And BasDurum = 2 And BasTar.Year <> 1900 Then
                ' Only DialogResult.OK accepts the early date. Any other answer turns the result
                ' to False. For example, with BasTar 01/03/2024, BasDurum 2 and GelenTarih
                ' 15/02/2024, the user is asked and OK gives True, unless the end check below then
                ' blocks the date.
                If msg.Sor("Dönem Başlangıç Tarihinden (" & BasTar.ToShortDateString & ") Önceye Fiş Kayıt Etmek İstediğinizde Emin Misiniz ...", True) = DialogResult.OK Then
                    Donem = True
                Else
                    Donem = False
                End If
            End If

            ''Dönem Bitiş Kontrolleri
            If GelenTarih.ToString("yyyyMMdd") > BitTar.ToString("yyyyMMdd") And BitDurum = 0 And BitTar.Year <> 1900 Then
                ' The end check mirrors the start check. A date after BitTar is refused when the
                ' flag is 0, and a BitTar in year 1900 turns this check off.
                msg.Mesaj("Dönem Bitiş Tarihinden (" & BitTar.ToShortDateString & ") Sonraya Fiş Kayıt Edilemez ...", True)
                Donem = False
            ElseIf GelenTarih.ToString("yyyyMMdd") > BitTar.ToString("yyyyMMdd") And BitDurum = 2 And BitTar.Year <> 1900 Then
                ' This prompt runs even when the start check has already refused the date, and its
                ' answer replaces that earlier result.
                If msg.Sor("Dönem Bitiş Tarihinden (" & BitTar.ToShortDateString & ") Sonraya Fiş Kayıt Etmek İstediğinizde Emin Misiniz ...", True) = DialogResult.OK Then
                    Donem = True
                Else
                    Donem = False
                End If
            End If

            ' False always follows a message or a declined prompt, so callers only have to abort
            ' the save and need not tell the user anything more.
            Return Donem

        Catch ex As Exception
            ' Failures, such as an error raised while building the message object or reading
            ' module settings, go to the caller as exceptions instead of being turned into a False
            ' result.
            Throw ex
        End Try
    End Function
End Class


End Namespace
