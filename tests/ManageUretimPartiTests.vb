Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models

''' <summary>The lot helpers of work order closing: balances read on the caller's transaction and the lot choices.</summary>
Public Class ManageUretimPartiTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>Balances from lot/quantity pairs; keys kept as given (case and spaces count).</summary>
    Private Shared Function B(ParamArray kv As Object()) As Dictionary(Of String, Decimal)
        Dim d As New Dictionary(Of String, Decimal)
        For i = 0 To kv.Length - 1 Step 2
            d.Add(CStr(kv(i)), CDec(kv(i + 1)))
        Next
        Return d
    End Function

    Private Shared Function Yaz(secim As IEnumerable(Of KeyValuePair(Of String, Decimal))) As String
        Return String.Join(",", secim.Select(Function(p) p.Key & "=" & p.Value.ToString(Globalization.CultureInfo.InvariantCulture)))
    End Function

    Private Shared Function Hata(f As Action) As String
        Return Assert.ThrowsAny(Of Exception)(f).Message
    End Function

    <Fact>
    Public Sub KaynakBakiyeleriniOku_VeTakiptenIsEmriPartisiGetir()
        For Each h In {({" TF01 ", "D1", 1, 5, 0}), ({"TF01", "D1", 2, 2, 0}), ({"", "D1", 1, 4, 0}), ({Nothing, "D1", 1, 1, 0}), ({"X9", "D1", 1, 3, 0}), ({"TF01", "D1", 1, 100, 1}), ({"TF01", "D2", 1, 7, 0})}
            db.Yaz("INSERT INTO STKHAR(STKHARSTKKOD, STKHARPARTINO, STKHARANADEPO, STKHARGCFLAG, STKHARMIKTAR, STKHAROZELFIS) VALUES ('H1', @0, @1, @2, @3, @4)", h)
        Next
        For Each h In {({"EA1", "TF01 ", 0}), ({"EA1", "TF01", 0}), ({"EA1", "TF99", 1}), ({"EA2", "TF01", 0}), ({"EA2", "TF02", 0})}
            db.Yaz("INSERT INTO TURTISHAR(URTISHAROPRTAKIPNO, URTISHARSTKKOD, URTISHARISEMRNO, URTISHARIPTALFLAG) VALUES (@0, 'M1', @1, @2)", h)
        Next
        Assert.Equal("Stok seçimi aynı veritabanı işlemi içinde yapılmalıdır.", Hata(Sub() ManageUretim.KaynakBakiyeleriniOku(db.Command, "H1", "D1", "TF01")))
        Dim m As New ManageUretim(db.Command, db.Master, "TEST", db.Sirket)
        Dim tr = db.Command.Connection.BeginTransaction()
        db.Command.Transaction = tr
        Try
            ' An exit written earlier in the same transaction counts.
            Call New SqlCommand("INSERT INTO STKHAR(STKHARSTKKOD, STKHARPARTINO, STKHARANADEPO, STKHARGCFLAG, STKHARMIKTAR, STKHAROZELFIS) VALUES ('H1', 'X9', 'D1', 2, 1, 0)", tr.Connection, tr).ExecuteNonQuery()
            ' Lots trimmed, NULL as blank, special vouchers and other depots left out; only the work order's lot and blank unless lot consumption is off.
            Assert.Equal(",5|TF01,3", String.Join("|", ManageUretim.KaynakBakiyeleriniOku(db.Command, "H1", "D1", " TF01").OrderBy(Function(p) p.Key).Select(Function(p) p.Key & "," & CDec(p.Value).ToString("0.##"))))
            Assert.Equal(",5|TF01,3|X9,2", String.Join("|", m.PartiTransferBakiyeleriniGetir(db.Command, "H1", "D1", "TF01", True).OrderBy(Function(p) p.Key).Select(Function(p) p.Key & "," & CDec(p.Value).ToString("0.##"))))
            ' The operation's work order lot: cancelled lines left out; none is an error only for an EA tracking number.
            Assert.Equal("TF01", m.TakiptenIsEmriPartisiGetir(db.Command, "EA1", "M1"))
            Assert.Null(m.TakiptenIsEmriPartisiGetir(db.Command, "OP3", "M1"))
            Assert.Equal("EA3 operasyon takibinin stokla eşleşen iş emri partisi bulunamadı.", Hata(Sub() m.TakiptenIsEmriPartisiGetir(db.Command, "EA3", "M1")))
            Assert.Equal("Operasyon takip numarası tek bir iş emri partisiyle eşleştirilemedi.", Hata(Sub() m.TakiptenIsEmriPartisiGetir(db.Command, "EA2", "M1")))
        Finally
            tr.Rollback()
        End Try
    End Sub

    <Fact>
    Public Sub KaynakVeIsEmriPartisiSecimi()
        ' The work order's lot first, then the rest; other named lots only with lot consumption off; negative balances give nothing.
        Assert.Equal("TF01=3,=2", Yaz(ManageUretim.KaynakPartileriniSec(B("", 10, "TF01", 3), "TF01", 5)))
        Dim bakiye = B("B", 5, " tf01 ", 2, "TF01", 1, "", -1, "A", 4)
        Assert.Equal("TF01=3", Yaz(ManageUretim.KaynakPartileriniSec(bakiye, "TF01", 3)))
        Assert.Equal("Kaynak depodaki kullanılabilir stok yetersiz. Eksik miktar: 1,0000", Hata(Sub() ManageUretim.KaynakPartileriniSec(bakiye, "TF01", 4)))
        Assert.Equal("TF01=3,A=4,B=1", Yaz(ManageUretim.KaynakPartileriniSec(bakiye, " TF01", 8, True)))
        Assert.Equal("Hedef TF partisi boş olamaz.", Hata(Sub() ManageUretim.KaynakPartileriniSec(bakiye, " ", 1)))
        Assert.Equal("Stok çıkış miktarı sıfırdan büyük olmalıdır.", Hata(Sub() ManageUretim.KaynakPartileriniSec(bakiye, "TF01", 0)))
        ' The work order's lot in any spelling and blank stock are merged; X only when lot consumption is off.
        Dim isEmri = B("ab1 ", 5, "AB1", 3, "", 2, "X", 4)
        Assert.Equal("AB1=8,=1", Yaz(ManageUretim.IsEmriPartisiniSec(isEmri, "AB1", 9)))
        Assert.Equal("AB1=8,=2,X=2", Yaz(ManageUretim.IsEmriPartisiniSec(isEmri, "AB1", 12, True)))
        Assert.Equal("İş emrinin parti numarası boş olamaz.", Hata(Sub() ManageUretim.IsEmriPartisiniSec(isEmri, "", 1)))
        ' The chosen lots become numbered exit lines.
        Dim satirlar = ManageUretim.CikisSatirlariniOlustur(ManageUretim.IsEmriPartisiniSec(isEmri, "AB1", 9), "AB1", "EA1", "H1", "Çubuk", "KG", "D1")
        Assert.Equal({"1/H1/Çubuk/KG/D1/AB1/8/AB1/EA1", "2/H1/Çubuk/KG/D1//1/AB1/EA1"},
                     satirlar.Select(Function(s) String.Join("/", s.STKHARSIRANO, s.STKHARSTKKOD, s.STKHARSTKCINS, s.STKHARSTKBRM, s.STKHARANADEPO, s.STKHARPARTINO, s.STKHARMIKTAR, s.STKHARACIKLAMA1, s.STKHARACIKLAMA2)))
    End Sub

    <Fact>
    Public Sub TransferPartileriniSec_AdliPartilerOnceSeriBirerBirer()
        Assert.Equal("A=1,B=2,=1", Yaz(ManageUretim.TransferPartileriniSec(B("", 5, "B", 2, "A", 1), 4, False)))
        ' A serial product takes one from each named lot; blank lots and lots under one are passed over.
        Dim seri = B("", 5, "S2", 2, "S1", 1, "S4", 0.5D, "S3", 1)
        Assert.Equal("S1=1,S2=1,S3=1", Yaz(ManageUretim.TransferPartileriniSec(seri, 3, True)))
        Assert.Equal("Kaynak depoda iş emrinin partisi için yeterli bakiye bulunamadı. Eksik miktar: 1,0000", Hata(Sub() ManageUretim.TransferPartileriniSec(seri, 4, True)))
        Assert.Equal("Serili mamul miktari tam sayi olmalidir.", Hata(Sub() ManageUretim.TransferPartileriniSec(seri, 2.5D, True)))
        Assert.Equal("Transfer miktari pozitif olmalidir.", Hata(Sub() ManageUretim.TransferPartileriniSec(seri, 0, False)))
    End Sub

    <Fact>
    Public Sub TakipPartisiVeHareketDogrulama()
        Assert.Equal("A", ManageUretim.TakipPartisiniSec({"A", "a "}))
        For Each partiler In {({"A", ""}), ({"A", "B"}), ({" "})}
            Assert.Equal("Operasyon takip numarası tek bir iş emri partisiyle eşleştirilemedi.", Hata(Sub() ManageUretim.TakipPartisiniSec(partiler)))
        Next
        ' Saved lines must match the expected ones by stock, depot and lot totals, whatever the case and spaces.
        Dim H = Function(stk As String, depo As String, parti As String, miktar As Decimal) New ModelStokGrup.STKHAR With {.STKHARSTKKOD = stk, .STKHARANADEPO = depo, .STKHARPARTINO = parti, .STKHARMIKTAR = miktar}
        Dim beklenen = New List(Of ModelStokGrup.STKHAR) From {H("H1", "D1", "L1", 2), H("H1", "D1", "L1", 3), H("H1", "D1", Nothing, 1)}
        ManageUretim.StokHareketListesiniDogrula(beklenen, New List(Of ModelStokGrup.STKHAR) From {H("h1 ", "d1", "l1", 5), H("H1", "D1", "", 1)})
        Assert.Equal("Stok fişi beklenen stok, depo, parti ve miktarla kaydedilemedi.", Hata(Sub() ManageUretim.StokHareketListesiniDogrula(beklenen, New List(Of ModelStokGrup.STKHAR) From {H("H1", "D1", "L1", 4), H("H1", "D1", "", 2)})))
        Assert.Equal("Stok hareketi miktarı sıfırdan büyük olmalıdır.", Hata(Sub() ManageUretim.StokHareketListesiniDogrula(beklenen, New List(Of ModelStokGrup.STKHAR) From {H("H1", "D1", "L1", 5), H("H1", "D1", "", 1), H("H1", "D1", "L2", 0)})))
        Assert.Equal("Stok hareketi oluşmadan iş emri kapatılamaz.", Hata(Sub() ManageUretim.StokHareketListesiniDogrula(beklenen, New List(Of ModelStokGrup.STKHAR))))
        ' The receipt line needs the work order's lot (trimmed), stock, depot and a positive quantity.
        Dim giris = ManageUretim.IsEmriGirisHareketiOlustur(New ModelUretimGrup.TURTISHAR With {.URTISHARISEMRNO = " TF01 ", .URTISHARSTKKOD = "M1", .URTISHARDEPOKOD = "D2", .URTISHARMIKTAR = 4, .URTISHAROPRTAKIPNO = "EA1"})
        Assert.Equal("M1/D2/TF01/4/EA1 takip numaralı operasyon için oluşturulmuştur.", String.Join("/", giris.STKHARSTKKOD, giris.STKHARANADEPO, giris.STKHARPARTINO, giris.STKHARMIKTAR, giris.STKHARACIKLAMA))
        Assert.Equal("Stok girişi için iş emri partisi, stok, depo ve pozitif miktar zorunludur.",
                     Hata(Sub() ManageUretim.IsEmriGirisHareketiOlustur(New ModelUretimGrup.TURTISHAR With {.URTISHARISEMRNO = " ", .URTISHARSTKKOD = "M1", .URTISHARDEPOKOD = "D2", .URTISHARMIKTAR = 4})))
    End Sub

End Class
