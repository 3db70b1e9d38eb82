' Records a production work order's stock move from one depot to another as a pair of stock
' vouchers, all inside the caller's open database transaction. IsEmriDepoAktariminiKaydet reads
' lot balances in the source depot, chooses the lots to draw from, builds exit lines from them and
' a single entry line under the work-order lot in the target depot. It then resolves the exit and
' entry voucher types from the work-order closing voucher type, inserts both vouchers through
' ManageStok on the same command, checks them, and links the two results.
' TakiptenIsEmriPartisiGetir and TakipPartisiniSec turn an operation tracking number into exactly
' one work-order lot, and the nested classes carry results and cost totals.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Params

Namespace Data.PrileZo.Manage
    Partial Public Class ManageUretim
        Inherits ModelUretimGrup

        ''' <summary>
        ''' Returns the exit voucher's insert result, with KarRefNo pointing at the entry voucher.
        ''' Every read and insert below reuses komut, so the whole transfer lives or dies with the
        ''' caller's transaction.
        ''' </summary>
        Public Function IsEmriDepoAktariminiKaydet(komut As SqlCommand, isEmriPartisi As String, takipNo As String, stokKodu As String, stokCinsi As String, stokBirimi As String, kaynakDepo As String, hedefDepo As String, miktar As Decimal, Optional partiTuketimiKapali As Boolean = False) As List(Of ManageStok.IResultStk)
            ' Without a transaction the exit and entry vouchers could commit separately, leaving
            ' stock taken out of one depot but never put into the other.
            If komut Is Nothing OrElse komut.Transaction Is Nothing Then Throw New InvalidOperationException("Stok aktarımı aynı veritabanı işlemi içinde kaydedilmelidir.")
            Dim bakiyeler As Dictionary(Of String, Decimal) = PartiTransferBakiyeleriniGetir(komut, stokKodu, kaynakDepo, isEmriPartisi, partiTuketimiKapali)
            ' When partiTuketimiKapali is False, only balances under the work-order lot or under a
            ' blank lot are eligible. When it is True, the full balance set is passed through
            ' unfiltered.
            Dim secilenPartiler As List(Of KeyValuePair(Of String, Decimal)) = IsEmriPartisiniSec(bakiyeler, isEmriPartisi, miktar, partiTuketimiKapali)
            Dim cikisHareketleri As List(Of ModelStokGrup.STKHAR) = CikisSatirlariniOlustur(secilenPartiler, isEmriPartisi, takipNo, stokKodu, stokCinsi, stokBirimi, kaynakDepo)
            ' This work-order movement is built only in memory to feed IsEmriGirisHareketiOlustur;
            ' it is not inserted here. Its lot is the work-order number and its depot is the
            ' target depot.
            Dim isHareketi As New ModelUretimGrup.TURTISHAR With {
                .URTISHARISEMRNO = isEmriPartisi,
                .URTISHAROPRTAKIPNO = takipNo,
                .URTISHARSTKKOD = stokKodu,
                .URTISHARSTKCINS = stokCinsi,
                .URTISHARSTKBRM = stokBirimi,
                .URTISHARDEPOKOD = hedefDepo,
                .URTISHARMIKTAR = miktar
            }
            Dim girisHareketleri As New List(Of ModelStokGrup.STKHAR) From {IsEmriGirisHareketiOlustur(isHareketi)}
            ' The exit and entry voucher type numbers are not passed in. They are read from the
            ' production voucher type configured for closing work orders, through URTFTSTKCIKFTNO
            ' and URTFTSTKGIRFTNO.
            Dim uretimFisTip As New ManageFisTip(komut, ParamList.Uretim.KIsEmriKapamaFisTipi, Moduller.Uretim, Islemler.MasterName, Islemler.SirketName)
            Dim cikisFisTip As New ManageFisTip(komut, uretimFisTip.ParamFisTip().Uretim.URTFTSTKCIKFTNO, Moduller.Stok, Islemler.MasterName, Islemler.SirketName)
            Dim girisFisTip As New ManageFisTip(komut, uretimFisTip.ParamFisTip().Uretim.URTFTSTKGIRFTNO, Moduller.Stok, Islemler.MasterName, Islemler.SirketName)
            Dim cikisTipi As MdlFisTip.StokGenel = cikisFisTip.ParamFisTip().StokGenel
            Dim girisTipi As MdlFisTip.StokGenel = girisFisTip.ParamFisTip().StokGenel
            ' The exit type must have in/out flag 2 and the entry type flag 1, and both must have
            ' special-voucher and depot flags of 0. In other words, two separate ordinary voucher
            ' types are required rather than a single combined one, as the message states.
            If Not (cikisTipi.STKGENFTTIP = 2 AndAlso girisTipi.STKGENFTTIP = 1 AndAlso cikisTipi.STKGENFTOZELFIS = 0 AndAlso girisTipi.STKGENFTOZELFIS = 0 AndAlso cikisTipi.STKGENFTDEPO = 0 AndAlso girisTipi.STKGENFTDEPO = 0) Then
                Throw New InvalidOperationException("TF partili aktarım için ayrı stok çıkış ve giriş fiş tipleri seçilmelidir.")
            End If
            ' The exit voucher takes the source as its main depot and the target as its counter
            ' depot. The entry voucher on the next line swaps the two.
            Dim cikisFisi As ModelStokGrup.STKFIS = PartiAktarimFisiOlustur(cikisTipi, cikisFisTip.ParamFisTip().Stok.STKFTOTVFLAG, cikisHareketleri, kaynakDepo, hedefDepo, takipNo, isEmriPartisi)
            Dim girisFisi As ModelStokGrup.STKFIS = PartiAktarimFisiOlustur(girisTipi, girisFisTip.ParamFisTip().Stok.STKFTOTVFLAG, girisHareketleri, hedefDepo, kaynakDepo, takipNo, isEmriPartisi)
            Dim stokYonetimi As New ManageStok(komut, Islemler.MasterName, Islemler.KulKod)
            ' The exit voucher is inserted before the entry voucher. Because both use the same
            ' command, a rollback by the caller discards both.
            Dim cikisSonucu As List(Of ManageStok.IResultStk) = stokYonetimi.InsertStokFis(Islemler.SirketName, New List(Of ModelStokGrup.STKFIS) From {cikisFisi})
            Dim girisSonucu As List(Of ManageStok.IResultStk) = stokYonetimi.InsertStokFis(Islemler.SirketName, New List(Of ModelStokGrup.STKFIS) From {girisFisi})
            ' The 2 and 1 passed here are the same in/out flags required by the type check above.
            StokFisSonucunuDogrula(komut, cikisSonucu, cikisHareketleri, 2)
            StokFisSonucunuDogrula(komut, girisSonucu, girisHareketleri, 1)
            ' Only the first element of each result list is used. The entry voucher's RefNo is
            ' stored on the exit result so the caller can reach both vouchers.
            cikisSonucu(0).KarRefNo = girisSonucu(0).RefNo
            Return cikisSonucu
        End Function

        ''' <summary>
        ''' Copies the voucher-type flags onto the header, stamps the local clock time and fixes the
        ''' source field at 1. For example, lot "P1" with tracking "T9" gives the description "P1 iş
        ''' emrinin T9 takip numaralı depo aktarımı."
        ''' </summary>
        Private Function PartiAktarimFisiOlustur(fisTipi As MdlFisTip.StokGenel, otvBayragi As Integer, hareketler As List(Of ModelStokGrup.STKHAR), anaDepo As String, karsiDepo As String, takipNo As String, isEmriPartisi As String) As ModelStokGrup.STKFIS
            Return New ModelStokGrup.STKFIS With {
                .STKFISTAR = Now,
                .STKFISTIPI = fisTipi.STKGENFTNO,
                .STKFISGCFLAG = fisTipi.STKGENFTTIP,
                .STKFISDEPO = fisTipi.STKGENFTDEPO,
                .STKFISKAYONC = fisTipi.STKGENFTKAYONC,
                .STKFISIADE = fisTipi.STKGENFTIADE,
                .STKFISOZELFIS = fisTipi.STKGENFTOZELFIS,
                .STKFISOTVFLAG = otvBayragi,
                .STKFISKAYNAK = 1,
                .STKFISISYKOD = Islemler.Ozellikler.IsyeriKodu,
                .STKFISSEVNO = Islemler.KulSevNo,
                .STKFISMASMER = Islemler.Ozellikler.MasrafMerkezi,
                .STKFISANADEPO = anaDepo,
                .STKFISKARDEPO = karsiDepo,
                .STKHARLIST = hareketler,
                .STKFISEVRAKNO2 = takipNo,
                .STKFISACIKLAMA1 = isEmriPartisi & " iş emrinin " & takipNo & " takip numaralı depo aktarımı."
            }
        End Function

        ''' <summary>
        ''' A thin public entry point that forwards its arguments unchanged to
        ''' KaynakBakiyeleriniOku, so callers can read balances on their own transaction.
        ''' </summary>
        Public Function PartiTransferBakiyeleriniGetir(anaKomut As SqlCommand, stokKodu As String, depoKodu As String, isEmriPartisi As String, Optional partiTuketimiKapali As Boolean = False) As Dictionary(Of String, Decimal)
            Return KaynakBakiyeleriniOku(anaKomut, stokKodu, depoKodu, isEmriPartisi, partiTuketimiKapali)
        End Function

        ''' <summary>
        ''' Shared and free of database access, so it can be called with any balance map. A blank
        ''' work-order number is rejected before any selection happens.
        ''' </summary>
        Public Shared Function IsEmriPartisiniSec(bakiyeler As IDictionary(Of String, Decimal), isEmriNo As String, miktar As Decimal, Optional partiTuketimiKapali As Boolean = False) As List(Of KeyValuePair(Of String, Decimal))
            If String.IsNullOrWhiteSpace(isEmriNo) Then Throw New InvalidOperationException("İş emrinin parti numarası boş olamaz.")
            If partiTuketimiKapali Then
                Return KaynakPartileriniSec(bakiyeler, isEmriNo, miktar, True)
            Else
                ' Case-insensitive keys let differently cased spellings of the same lot merge into
                ' one entry.
                Dim uygunBakiyeler As New Dictionary(Of String, Decimal)(StringComparer.OrdinalIgnoreCase)
                For Each kayit As KeyValuePair(Of String, Decimal) In bakiyeler
                    Dim partiNo As String = If(kayit.Key, "").Trim()
                    ' Keys are trimmed before comparing. For work order "P1", the balances {"P1
                    ' ":5, "p1":3, "":2, "P2":4} become {"P1":8, "":2}, and P2 is dropped.
                    If String.Equals(partiNo, isEmriNo.Trim(), StringComparison.OrdinalIgnoreCase) OrElse partiNo = "" Then
                        Dim anahtar As String = If(partiNo = "", "", isEmriNo.Trim())
                        If Not uygunBakiyeler.ContainsKey(anahtar) Then uygunBakiyeler.Add(anahtar, 0D)
                        uygunBakiyeler(anahtar) += kayit.Value
                    End If
                Next
                Return KaynakPartileriniSec(uygunBakiyeler, isEmriNo, miktar, False)
            End If
        End Function

        ''' <summary>
        ''' Shared builder for the single entry line. The lot, stock code and depot must be
        ''' non-blank and the quantity must be above zero, otherwise it throws. The lot is stored
        ''' trimmed.
        ''' </summary>
        Public Shared Function IsEmriGirisHareketiOlustur(isHareketi As ModelUretimGrup.TURTISHAR) As ModelStokGrup.STKHAR
            Dim partiNo As String = If(isHareketi.URTISHARISEMRNO, "").Trim()
            If String.IsNullOrWhiteSpace(partiNo) OrElse isHareketi.URTISHARMIKTAR <= 0 OrElse String.IsNullOrWhiteSpace(isHareketi.URTISHARSTKKOD) OrElse String.IsNullOrWhiteSpace(isHareketi.URTISHARDEPOKOD) Then
                Throw New InvalidOperationException("Stok girişi için iş emri partisi, stok, depo ve pozitif miktar zorunludur.")
            End If
            Return New ModelStokGrup.STKHAR With {
                .STKHARSTKKOD = isHareketi.URTISHARSTKKOD,
                .STKHARSTKCINS = isHareketi.URTISHARSTKCINS,
                .STKHARSTKBRM = isHareketi.URTISHARSTKBRM,
                .STKHARANADEPO = isHareketi.URTISHARDEPOKOD,
                .STKHARPARTINO = partiNo,
                .STKHARMIKTAR = isHareketi.URTISHARMIKTAR,
                .STKHARACIKLAMA = isHareketi.URTISHAROPRTAKIPNO & " takip numaralı operasyon için oluşturulmuştur.",
                .STKHARACIKLAMA1 = partiNo & " Takip Numarali Is Emri Icin Olusturulmustur.."
            }
        End Function

        Public Function TakiptenIsEmriPartisiGetir(anaKomut As SqlCommand, takipNo As String, stokKodu As String) As String
            ' Returns distinct trimmed lot numbers for the tracking number and stock code,
            ' skipping cancelled rows. Only the company database prefix is concatenated into the
            ' SQL; the values go in as parameters.
            Using komut As New SqlCommand("SELECT DISTINCT LTRIM(RTRIM(ISNULL(URTISHARISEMRNO,''))) AS PARTINO FROM " & Islemler.SirketName & "..TURTISHAR WHERE URTISHAROPRTAKIPNO=@TakipNo AND URTISHARSTKKOD=@StokKodu AND ISNULL(URTISHARIPTALFLAG,0)=0", anaKomut.Connection, anaKomut.Transaction)
                komut.Parameters.Add("@TakipNo", SqlDbType.VarChar, 100).Value = takipNo
                komut.Parameters.Add("@StokKodu", SqlDbType.VarChar, 100).Value = stokKodu
                Dim partiler As New List(Of String)
                Using okuyucu As SqlDataReader = komut.ExecuteReader()
                    While okuyucu.Read()
                        partiler.Add(okuyucu.GetString(0))
                    End While
                End Using
                ' With no match, tracking numbers starting with "EA" must have a lot, so the
                ' method throws. Any other tracking number returns Nothing and leaves the decision
                ' to the caller.
                If partiler.Count = 0 Then
                    If takipNo.StartsWith("EA", StringComparison.OrdinalIgnoreCase) Then Throw New InvalidOperationException(takipNo & " operasyon takibinin stokla eşleşen iş emri partisi bulunamadı.")
                    Return Nothing
                End If
                ' Having several rows is not enough; TakipPartisiniSec still requires them to
                ' collapse to one non-blank lot.
                Return TakipPartisiniSec(partiler)
            End Using
        End Function

        Public Shared Function TakipPartisiniSec(bulunanPartiler As IEnumerable(Of String)) As String
            ' Nulls become "", values are trimmed and duplicates are removed ignoring case. So
            ' ["P1","p1 "] yields "P1", while ["P1","P2"] or [""] throws.
            Dim partiler As List(Of String) = bulunanPartiler.Select(Function(parti As String) If(parti, "").Trim()).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
            If partiler.Count <> 1 OrElse String.IsNullOrWhiteSpace(partiler(0)) Then Throw New InvalidOperationException("Operasyon takip numarası tek bir iş emri partisiyle eşleştirilemedi.")
            Return partiler(0)
        End Function

        ''' <summary>
        ''' Defaults are empty strings, zero and an empty list, so readers never meet a null here.
        ''' </summary>
        Public Class IResultUretim
            Public Property IsEmriEvrNo As String = ""
            Public Property IsEmriId As Integer = 0
            Public Property Hareketler As List(Of IResultUretimHar) = New List(Of IResultUretimHar)
        End Class


        Public Class IResultUretimHar
            Public Property DepoKodu As String = ""
            Public Property SonrakiDepoKodu As String = ""
            Public Property Operasyon As String = ""
            Public Property SonrakiOperasyon As String = ""
        End Class

        ''' <summary>
        ''' Each cost appears three times: unsuffixed, Euro and Usd. EurKur and UsdKur hold the
        ''' exchange rates used, and KurTarihi holds their date.
        ''' </summary>
        Public Class MaliyetToplam
            Public Property SatinalmaMaliyet As Decimal = 0
            Public Property SatinalmaMaliyetEuro As Decimal = 0
            Public Property SatinalmaMaliyetUsd As Decimal = 0
            Public Property IscilikMaliyet As Decimal = 0
            Public Property IscilikMaliyetEuro As Decimal = 0
            Public Property IscilikMaliyetUsd As Decimal = 0
            Public Property GenelUretimMaliyet As Decimal = 0
            Public Property GenelUretimMaliyetEuro As Decimal = 0
            Public Property GenelUretimMaliyetUsd As Decimal = 0
            Public Property ToplamMaliyet As Decimal = 0
            Public Property ToplamMaliyetEuro As Decimal = 0
            Public Property ToplamMaliyetUsd As Decimal = 0
            Public Property BirimMaliyet As Decimal = 0
            Public Property BirimMaliyetEuro As Decimal = 0
            Public Property BirimMaliyetUsd As Decimal = 0
            Public Property ToplamSure As Decimal = 0
            Public Property SonHareketTarihi As DateTime?
            Public Property IsEmriKapamaTarihi As DateTime?
            Public Property KurTarihi As DateTime?
            Public Property EurKur As Decimal = 0
            Public Property UsdKur As Decimal = 0
            Public Property MaliyetsizSaha As Boolean = False
        End Class

        Private Class PartiTuketimSatiri
            Public Property PartiNo As String
            Public Property Miktar As Decimal
        End Class

    End Class
End Namespace
