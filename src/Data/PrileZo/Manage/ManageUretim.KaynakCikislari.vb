' Chooses the source-warehouse lots that a work order's stock output draws from, turns them into
' stock movement rows, and checks the saved stock slip against those rows. KaynakBakiyeleriniOku
' sums net balances per lot with update locks inside the caller's transaction.
' KaynakPartileriniSec, called directly or through SerbestKaynakCikislariniOlustur after pending
' outputs are subtracted, then picks quantities with the work order lot first, and
' CikisSatirlariniOlustur builds the rows. After saving, StokFisSonucunuDogrula reads the slip's
' rows back and StokHareketListesiniDogrula compares grouped totals. TransferPartileriniSec picks
' lots for transfers, and AcikIsEmriMiktari returns the open quantity of an operation tracking
' number.
Imports System.Data.SqlClient
Imports System.Linq
Imports ElleVel.Obredex.Data.SQL
Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models

Namespace Data.PrileZo.Manage
    Partial Public Class ManageUretim
        Inherits Models.ModelUretimGrup

        ''' <summary>
        ''' Stok fişi kendi işlem kapsamında kaydedildiği için sonucu beklenen hareketlerle birlikte doğrular.
        ''' </summary>
        Public Sub StokFisSonucunuDogrula(anaKomut As SqlCommand,
                                             sonuclar As List(Of ManageStok.IResultStk),
                                             beklenenHareketler As List(Of ModelStokGrup.STKHAR),
                                             girisCikis As Integer)

            ' Exactly one result with a positive reference number is accepted; an empty list,
            ' several results or a reference of zero or below stops the check before anything is
            ' read.
            If sonuclar Is Nothing OrElse sonuclar.Count <> 1 OrElse sonuclar(0).RefNo <= 0 Then
                Throw New InvalidOperationException("İş emrinin stok fişi kaydedilemedi.")
            End If

            Dim kaydedilenHareketler As New List(Of ModelStokGrup.STKHAR)
            ' The read uses the caller's connection and transaction, so rows the slip has just
            ' written and not yet committed are visible. Only rows with the given direction flag
            ' and a STKHAROZELFIS of null or 0 are compared.
            Using harekatKomut As New SqlCommand("SELECT STKHARSTKKOD, STKHARANADEPO, ISNULL(STKHARPARTINO,'') AS PARTINO, STKHARMIKTAR " &
                                                 "FROM " & Islemler.SirketName & "..STKHAR WHERE STKHARREFNO=@RefNo AND STKHARGCFLAG=@GirisCikis AND ISNULL(STKHAROZELFIS,0)=0",
                                                 anaKomut.Connection,
                                                 anaKomut.Transaction)
                harekatKomut.Parameters.Add("@RefNo", SqlDbType.Int).Value = sonuclar(0).RefNo
                harekatKomut.Parameters.Add("@GirisCikis", SqlDbType.Int).Value = girisCikis

                Using reader = harekatKomut.ExecuteReader
                    Do While reader.Read
                        kaydedilenHareketler.Add(New ModelStokGrup.STKHAR With {
                            .STKHARSTKKOD = reader("STKHARSTKKOD").ToString(),
                            .STKHARANADEPO = reader("STKHARANADEPO").ToString(),
                            .STKHARPARTINO = reader("PARTINO").ToString(),
                            .STKHARMIKTAR = CDec(reader("STKHARMIKTAR"))})
                    Loop
                End Using
            End Using

            ' Throws if the rows read back differ from the expected rows in stock, warehouse, lot
            ' or summed quantity, or if either list is empty.
            StokHareketListesiniDogrula(beklenenHareketler, kaydedilenHareketler)
        End Sub

        ''' <summary>
        ''' Kaynak depodaki mevcut bakiyeleri partizsiz stok hareketini ve iş emri partisini toplayarak okur.
        ''' </summary>
        Public Shared Function KaynakBakiyeleriniOku(anaKomut As SqlCommand,
                                                      stokKodu As String,
                                                      depoKodu As String,
                                                      isEmriNo As String,
                                                      Optional partiTuketimiKapali As Boolean = False) As Dictionary(Of String, Decimal)
            ' A transaction is required because the UPDLOCK and HOLDLOCK hints keep the read rows
            ' locked until that transaction ends. This keeps the balances from changing between
            ' selection and saving the output.
            If anaKomut Is Nothing OrElse anaKomut.Transaction Is Nothing Then
                Throw New InvalidOperationException("Stok seçimi aynı veritabanı işlemi içinde yapılmalıdır.")
            End If

            ' Flag 1 adds and flag 2 subtracts, and other flags count as zero. Lot numbers are
            ' trimmed and null becomes an empty string. For example, rows +10 and -3 on lot A give
            ' a balance of 7 for A.
            Dim sorgu As String = "SELECT ISNULL(LTRIM(RTRIM(STKHARPARTINO)),'') AS PARTINO, " &
                "SUM(CASE WHEN STKHARGCFLAG=1 THEN STKHARMIKTAR WHEN STKHARGCFLAG=2 THEN -STKHARMIKTAR ELSE 0 END) AS BAKIYE " &
                "FROM " & Islemler.SirketName & "..STKHAR WITH(UPDLOCK,HOLDLOCK) " &
                "WHERE STKHARSTKKOD=@StokKodu AND STKHARANADEPO=@DepoKodu AND ISNULL(STKHAROZELFIS,0)=0 "
            ' With lot consumption on, only the work order lot and lotless rows are read. With
            ' partiTuketimiKapali set to True, every lot of the stock in that warehouse is read.
            If Not partiTuketimiKapali Then
                sorgu &= "AND ISNULL(LTRIM(RTRIM(STKHARPARTINO)),'') IN (@PartiNo,'') "
            End If
            sorgu &= "GROUP BY ISNULL(LTRIM(RTRIM(STKHARPARTINO)),'')"

            ' Keys ignore letter case, and each row is added into any existing entry, so lot
            ' numbers that differ only in case end up in one total.
            Dim bakiyeler As New Dictionary(Of String, Decimal)(StringComparer.OrdinalIgnoreCase)
            Using komut As New SqlCommand(sorgu, anaKomut.Connection, anaKomut.Transaction)
                komut.Parameters.Add("@StokKodu", SqlDbType.VarChar, 100).Value = stokKodu
                komut.Parameters.Add("@DepoKodu", SqlDbType.VarChar, 100).Value = depoKodu
                If Not partiTuketimiKapali Then
                    ' A null work order number becomes an empty string, and the filter then
                    ' matches only lotless rows.
                    komut.Parameters.Add("@PartiNo", SqlDbType.VarChar, 100).Value = If(isEmriNo, "").Trim()
                End If

                Using reader = komut.ExecuteReader()
                    While reader.Read()
                        Dim partiNo = reader.GetString(0)
                        If Not bakiyeler.ContainsKey(partiNo) Then bakiyeler.Add(partiNo, 0D)
                        bakiyeler(partiNo) += CDec(reader("BAKIYE"))
                    End While
                End Using
            End Using
            Return bakiyeler
        End Function

        ''' <summary>
        ''' İş emrinin partisini önce kullanır; eksik kalan kısmı diğer kullanılabilir stoklardan tamamlar.
        ''' </summary>
        Public Shared Function KaynakPartileriniSec(bakiyeler As IDictionary(Of String, Decimal),
                                                       isEmriNo As String,
                                                       miktar As Decimal,
                                                       Optional partiTuketimiKapali As Boolean = False) As List(Of KeyValuePair(Of String, Decimal))
            ' The work order number serves as the target lot name.
            Dim hedefParti = isEmriNo
            If String.IsNullOrWhiteSpace(hedefParti) Then
                Throw New InvalidOperationException("Hedef TF partisi boş olamaz.")
            End If
            If miktar <= 0D Then
                Throw New InvalidOperationException("Stok çıkış miktarı sıfırdan büyük olmalıdır.")
            End If

            hedefParti = hedefParti.Trim()
            Dim kullanilabilirBakiyeler As New Dictionary(Of String, Decimal)(StringComparer.OrdinalIgnoreCase)
            For Each kayit In bakiyeler
                ' Keys are trimmed before matching, so a target lot stored with surrounding spaces
                ' still counts as the target.
                Dim partiNo = If(kayit.Key, "").Trim()
                Dim hedefMi = String.Equals(partiNo, hedefParti, StringComparison.OrdinalIgnoreCase)
                ' With lot consumption on, any lot that is neither the target nor lotless is
                ' skipped. With it off, every lot stays usable.
                If Not partiTuketimiKapali AndAlso Not hedefMi AndAlso partiNo <> "" Then Continue For
                ' Using the target's own spelling merges case or spacing variants of the target
                ' into one entry.
                If hedefMi Then partiNo = hedefParti
                If Not kullanilabilirBakiyeler.ContainsKey(partiNo) Then kullanilabilirBakiyeler.Add(partiNo, 0D)
                kullanilabilirBakiyeler(partiNo) += kayit.Value
            Next

            Dim secimler As New List(Of KeyValuePair(Of String, Decimal))
            Dim kalan = miktar

            ' The target lot comes first, then the rest by key ignoring case, so the lotless entry
            ' "" precedes named lots. For example, target TF1 with {TF1: 3, "": 5, A: 4} and a
            ' quantity of 6 gives TF1 3 and "" 3, and A is not used.
            For Each parti In kullanilabilirBakiyeler.OrderBy(Function(kayit) If(String.Equals(kayit.Key, hedefParti, StringComparison.OrdinalIgnoreCase), 0, 1)).ThenBy(Function(kayit) kayit.Key, StringComparer.OrdinalIgnoreCase)
                If kalan = 0D Then Exit For
                ' Zero or negative balances, such as those left after pending outputs are
                ' subtracted, give nothing.
                If parti.Value <= 0D Then Continue For

                Dim alinacak = Math.Min(kalan, parti.Value)
                secimler.Add(New KeyValuePair(Of String, Decimal)(parti.Key, alinacak))
                kalan -= alinacak
            Next

            ' Any shortfall throws with the missing amount. For example, a need of 10 against 7
            ' available reports 3 in N4 format.
            If kalan <> 0D Then
                Throw New InvalidOperationException("Kaynak depodaki kullanılabilir stok yetersiz. Eksik miktar: " & kalan.ToString("N4"))
            End If

            Return secimler
        End Function

        ''' <summary>
        ''' Zorunlu yükleme varken bekleyen kaynak çıkışlarını düşerek TF parti öncelikli toplam miktarı karşılar.
        ''' </summary>
        Public Shared Function SerbestKaynakCikislariniOlustur(anaKomut As SqlCommand,
                                                               isEmriNo As String,
                                                               operasyonTakipNo As String,
                                                               stokKodu As String,
                                                               stokCinsi As String,
                                                               stokBirimi As String,
                                                               depoKodu As String,
                                                               miktar As Decimal,
                                                               bekleyenCikislar As IEnumerable(Of ModelStokGrup.STKHAR)) As List(Of ModelStokGrup.STKHAR)
            ' Passing True reads every lot of the stock in the warehouse, not just the target and
            ' lotless ones.
            Dim bakiyeler = KaynakBakiyeleriniOku(anaKomut, stokKodu, depoKodu, isEmriNo, True)
            ' Outputs already planned but not yet saved are taken off the matching stock and
            ' warehouse balances so the same quantity is not picked twice. A pending lot with no
            ' balance entry is ignored, and lot matching ignores case.
            For Each cikis In bekleyenCikislar
                If If(cikis.STKHARSTKKOD, "").Trim().Equals(stokKodu.Trim(), StringComparison.OrdinalIgnoreCase) AndAlso
                   If(cikis.STKHARANADEPO, "").Trim().Equals(depoKodu.Trim(), StringComparison.OrdinalIgnoreCase) Then
                    Dim partiNo = If(cikis.STKHARPARTINO, "").Trim()
                    If bakiyeler.ContainsKey(partiNo) Then bakiyeler(partiNo) -= cikis.STKHARMIKTAR
                End If
            Next

            ' With True, any lot with a positive remaining balance can fill the gap after the
            ' target lot.
            Dim secimler = KaynakPartileriniSec(bakiyeler, isEmriNo, miktar, True)
            Return CikisSatirlariniOlustur(secimler, isEmriNo, operasyonTakipNo,
                                           stokKodu, stokCinsi, stokBirimi, depoKodu)
        End Function

        ''' <summary>
        ''' Kaynak parti seçimlerini iş emri çıkış/devir hareketlerine dönüştürür.
        ''' </summary>
        Public Shared Function CikisSatirlariniOlustur(secilenPartiler As IEnumerable(Of KeyValuePair(Of String, Decimal)),
                                                       isEmriNo As String,
                                                       operasyonTakipNo As String,
                                                       stokKodu As String,
                                                       stokCinsi As String,
                                                       stokBirimi As String,
                                                       depoKodu As String) As List(Of ModelStokGrup.STKHAR)
            Dim hareketler As New List(Of ModelStokGrup.STKHAR)
            For Each parti In secilenPartiler
                ' Rows follow selection order. STKHARSIRANO reads the count before the add, so
                ' rows are numbered 1, 2, 3 and so on.
                hareketler.Add(New ModelStokGrup.STKHAR With {
                    .STKHARSTKKOD = stokKodu,
                    .STKHARSTKCINS = stokCinsi,
                    .STKHARSTKBRM = stokBirimi,
                    .STKHARANADEPO = depoKodu,
                    .STKHARPARTINO = parti.Key,
                    .STKHARMIKTAR = parti.Value,
                    .STKHARSIRANO = hareketler.Count + 1,
                    .STKHARACIKLAMA = "İş emri stok çıkışı",
                    .STKHARACIKLAMA1 = isEmriNo,
                    .STKHARACIKLAMA2 = operasyonTakipNo
                })
            Next
            Return hareketler
        End Function

        ''' <summary>
        ''' Beklenen stok hareketlerinin fiş üzerinde stok, depo, parti ve miktarıyla birebir kaydedildiğini doğrular.
        ''' </summary>
        Public Shared Sub StokHareketListesiniDogrula(beklenenHareketler As List(Of ModelStokGrup.STKHAR),
                                                      kaydedilenHareketler As List(Of ModelStokGrup.STKHAR))
            ' Either list being empty throws, so a slip with no rows never passes.
            If beklenenHareketler.Count = 0 OrElse kaydedilenHareketler.Count = 0 Then
                Throw New InvalidOperationException("Stok hareketi oluşmadan iş emri kapatılamaz.")
            End If

            Dim beklenen = StokHareketleriniTopla(beklenenHareketler)
            Dim kaydedilen = StokHareketleriniTopla(kaydedilenHareketler)
            ' The count check and the per-key check together mean neither side may hold a group
            ' the other lacks. Since totals are compared per group, expected rows 2 and 3 for the
            ' same stock, warehouse and lot match one saved row of 5.
            If beklenen.Count <> kaydedilen.Count OrElse
               beklenen.Any(Function(hareket) Not kaydedilen.ContainsKey(hareket.Key) OrElse kaydedilen(hareket.Key) <> hareket.Value) Then
                Throw New InvalidOperationException("Stok fişi beklenen stok, depo, parti ve miktarla kaydedilemedi.")
            End If
        End Sub

        ''' <summary>
        ''' Aynı stok/depo/parti grubundaki hareketleri toplarak miktar karşılaştırmasını güvenilir hale getirir.
        ''' </summary>
        Private Shared Function StokHareketleriniTopla(hareketler As List(Of ModelStokGrup.STKHAR)) As Dictionary(Of Tuple(Of String, String, String), Decimal)
            ' Tuple keys compare by value. The parts are trimmed and upper-cased, so "tf1 " and
            ' "TF1" fall in the same group.
            Dim toplamlar As New Dictionary(Of Tuple(Of String, String, String), Decimal)
            For Each hareket In hareketler
                ' A zero or negative quantity in either list throws instead of being summed.
                If hareket.STKHARMIKTAR <= 0D Then
                    Throw New InvalidOperationException("Stok hareketi miktarı sıfırdan büyük olmalıdır.")
                End If

                Dim kayit = Tuple.Create(
                    If(hareket.STKHARSTKKOD, "").Trim().ToUpperInvariant(),
                    If(hareket.STKHARANADEPO, "").Trim().ToUpperInvariant(),
                    If(hareket.STKHARPARTINO, "").Trim().ToUpperInvariant())
                If Not toplamlar.ContainsKey(kayit) Then toplamlar.Add(kayit, 0D)
                toplamlar(kayit) += hareket.STKHARMIKTAR
            Next
            Return toplamlar
        End Function

        ''' <summary>
        ''' TF parti bakiyesini önce kullanır; eksik kalan kısmı kullanılabilir bakiyelerden tamamlar.
        ''' </summary>
        Public Shared Function TransferPartileriniSec(bakiyeler As IDictionary(Of String, Decimal),
                                                       miktar As Decimal,
                                                       seriZorunlu As Boolean) As List(Of KeyValuePair(Of String, Decimal))
            If miktar <= 0D Then
                Throw New InvalidOperationException("Transfer miktari pozitif olmalidir.")
            End If
            ' With serials required the quantity must be whole, so 2.5 throws while 3 passes.
            If seriZorunlu AndAlso miktar <> Math.Truncate(miktar) Then
                Throw New InvalidOperationException("Serili mamul miktari tam sayi olmalidir.")
            End If

            Dim secimler As New List(Of KeyValuePair(Of String, Decimal))
            Dim kalan = miktar
            ' False sorts before True, so named lots come first and lotless entries last, each
            ' group ordered by key.
            For Each kayit In bakiyeler.OrderBy(Function(p) String.IsNullOrWhiteSpace(p.Key)).ThenBy(Function(p) p.Key)
                If kalan = 0D Then Exit For
                ' With serials required, lotless entries and lots holding less than 1 are skipped.
                If kayit.Value <= 0D OrElse (seriZorunlu AndAlso String.IsNullOrWhiteSpace(kayit.Key)) Then Continue For
                If seriZorunlu AndAlso kayit.Value < 1D Then Continue For

                ' With serials required, each lot gives at most 1. For example, a quantity of 3
                ' with S1:1, S2:1 and S3:2 gives S1 1, S2 1 and S3 1. Without serials, a lot gives
                ' up to its whole balance.
                Dim alinacak = Math.Min(kalan, If(seriZorunlu, 1D, kayit.Value))
                secimler.Add(New KeyValuePair(Of String, Decimal)(kayit.Key, alinacak))
                kalan -= alinacak
            Next

            ' A shortfall throws with the missing amount, as in the source lot selection.
            If kalan <> 0D Then
                Throw New InvalidOperationException("Kaynak depoda iş emrinin partisi için yeterli bakiye bulunamadı. Eksik miktar: " & kalan.ToString("N4"))
            End If
            Return secimler
        End Function

        ''' <summary>
        ''' Returns the sum of non-cancelled line quantities on slips whose type belongs to fixed
        ''' type 1, minus the same sum for type 2, for one operation tracking number. It runs on the
        ''' class's shared Command with update locks on the line and slip tables.
        ''' </summary>
        Public Function AcikIsEmriMiktari(OperasyonTakipNo As String) As Decimal
            Try
                Command.CommandText = "SELECT (SELECT ISNULL(SUM(URTISHARMIKTAR),0 ) FROM " & Islemler.SirketName & "..TURTISHAR T1 WITH(UPDLOCK,HOLDLOCK)
                        LEFT JOIN " & Islemler.SirketName & "..TURTISFIS T2 WITH(UPDLOCK,HOLDLOCK) ON(T1.URTISHARFISID=T2.URTISID)
                        WHERE URTISHAROPRTAKIPNO=@OperasyonTakipNo AND T1.URTISHARIPTALFLAG=0 AND T2.URTISTIPNO IN (
                        SELECT URTGENFTNO FROM " & Islemler.MasterName & "..TURTGENFISTIP WITH(HOLDLOCK)
                        WHERE URTGENFTTIP = '" & 1 & "')) - (SELECT ISNULL(SUM(URTISHARMIKTAR),0) FROM " & Islemler.SirketName & "..TURTISHAR T1 WITH(UPDLOCK,HOLDLOCK)
                        LEFT JOIN " & Islemler.SirketName & "..TURTISFIS T2 WITH(UPDLOCK,HOLDLOCK) ON(T1.URTISHARFISID=T2.URTISID)
                        WHERE URTISHAROPRTAKIPNO=@OperasyonTakipNo AND T1.URTISHARIPTALFLAG=0 AND T2.URTISTIPNO IN (
                        SELECT URTGENFTNO FROM " & Islemler.MasterName & "..TURTGENFISTIP WITH(HOLDLOCK)
                        WHERE URTGENFTTIP = '" & 2 & "'))"
                ' Command is reused across calls, so earlier parameters are removed before this
                ' query's parameter is added.
                Command.Parameters.Clear()
                ' A null tracking number is sent as an empty string.
                Command.Parameters.Add("@OperasyonTakipNo", SqlDbType.VarChar).Value = If(OperasyonTakipNo, "")
                ' Each SUM is wrapped in ISNULL, so a tracking number with no lines gives 0
                ' instead of null. For example, 100 under type 1 and 40 under type 2 give 60.
                Dim _AcikIsMik = CDec(Command.ExecuteScalar)
                Return _AcikIsMik
            Catch ex As Exception
                Throw
            End Try
        End Function
    End Class
End Namespace
