Imports System.Globalization
Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models.ModelRota

Public Class ManageRotaTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani
    ''' <summary>
    ''' m is built in the constructor once the counter row exists, so every test starts from number
    ''' 5.
    ''' </summary>
    Private ReadOnly m As ManageRota

    Public Sub New()
        ' Tracking numbers come from the route module's series 1.
        db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (@0, @1, @2, @3, @4)", 141, 1, "RT", 5, 4)
        ' Takes a user code and a display name; the display name appears in the activity text.
        m = New ManageRota(db.Command, db.Master, "AYSE", "Ayşe", db.Sirket)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    Private Function Satirlar(sql As String, ParamArray p As Object()) As String()
        ' Values are joined with ":", decimals appear in invariant form without trailing zeros,
        ' dates as yyyy-MM-dd HH.mm, and NULL as empty.
        Return db.Oku(sql, p).AsEnumerable().Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", CultureInfo.InvariantCulture), If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH.mm"), CStr(If(IsDBNull(v), "", v))))))).ToArray()
    End Function

    Private Shared Function Rota(ad As String, ParamArray duraklar As TROTAHAR()) As TROTAFIS
        Return New TROTAFIS With {.ROTATAR = #6/3/2024 8:30:00 AM#, .ROTAADI = ad, .ROTATIPI = 1, .ROTATOPMESAFE = 12.5D, .ROTAPLAKA = "34 AB 12", .ROTAEKLEYEN = "AYSE", .ROTAHAREKET = duraklar.ToList()}
    End Function

    ''' <summary>
    ''' ROTAFISID 99 is replaced by the route's own id on save. The source ref is sira × 10, so stop
    ''' 2 gets 20.
    ''' </summary>
    Private Shared Function Durak(sira As Integer, carKod As String, Optional takip As String = "") As TROTAHAR
        Return New TROTAHAR With {.ROTASIRANO = sira, .ROTACARKOD = carKod, .ROTATAKIPNO = takip, .ROTAKAYNAK = 17, .ROTAKAYNAKREFNO = sira * 10, .ROTAFISID = 99}
    End Function

    <Fact>
    Public Sub InsertRotaFis_DuraklarTakipNolariVeAktiviteler()
        Dim fis = Rota("Kuzey", Durak(1, "C1"), Durak(2, "C2", "ELLE-9"))
        Dim r = m.InsertRotaFis(New List(Of TROTAFIS) From {fis}).Single()
        ' RefNo is 1, the call sets the model's ID to 1, and only RT0005 is issued because the
        ' second stop brings its own number.
        Assert.Equal("1:1:RT0005", $"{r.RefNo}:{fis.ID}:{String.Join(",", r.TakipNoları.Select(Function(t) t.TakipNo))}")
        ' An unset cancel flag is stored as 0.
        Assert.Equal({"1:2024-06-03 08.30:Kuzey:1:12.5:34 AB 12:0:AYSE"}, Satirlar("SELECT ID, ROTATAR, ROTAADI, ROTATIPI, ROTATOPMESAFE, ROTAPLAKA, ROTAIPTALFLAG, ROTAEKLEYEN FROM TROTAFIS"))
        ' Stops belong to the new route; only the stop without a number draws one, and gets the one activity.
        Assert.Equal({"1:1:RT0005:C1:17:10", "1:2:ELLE-9:C2:17:20"}, Satirlar("SELECT ROTAFISID, ROTASIRANO, ROTATAKIPNO, ROTACARKOD, ROTAKAYNAK, ROTAKAYNAKREFNO FROM TROTAHAR ORDER BY 2"))
        Assert.Equal({"2024-06-03 08.30:RT0005:0:1:Rota Oluşturuldu:AYSE:Ayşe Tarafından Rota Oluşturuldu:"},
                     Satirlar("SELECT ROTAAKTTAR, ROTATAKIPNO, ROTAAKTTIPI, ROTAAKTREFNO, ROTAAKTDURUM, ROTAAKTKULKOD, ROTAAKTACIKLAMA, ROTAAKTNEDEN FROM TROTAAKT"))
        ' One number was drawn, so the counter moved from 5 to 6.
        Assert.Equal(6, CInt(db.Deger("SELECT EVRNO FROM EVRAKNO")))
    End Sub

    <Fact>
    Public Sub InsertRotaFis_GuncellemeListelerVeDurakSilme()
        Dim kuzey = Rota("Kuzey", Durak(1, "C1"))
        Dim iptal = Rota("İptal", Durak(1, "C3"))
        ' This route is flagged cancelled, so the list read below leaves it out.
        iptal.ROTAIPTALFLAG = 1
        ' Every result of one call carries the numbers issued for all its routes.
        Dim r = m.InsertRotaFis(New List(Of TROTAFIS) From {kuzey, iptal})
        ' The routes draw RT0005 and RT0006 in list order, and both results list both numbers.
        Assert.Equal({"1:RT0005,RT0006", "2:RT0005,RT0006"}, r.Select(Function(x) $"{x.RefNo}:{String.Join(",", x.TakipNoları.Select(Function(t) t.TakipNo))}").ToArray())

        ' An update keeps date and creator, rewrites the stops, and draws a number only for the new stop.
        kuzey.ROTAADI = "Güney" : kuzey.ROTATAR = #7/1/2024# : kuzey.ROTAEKLEYEN = "ALI" : kuzey.ROTAGUNCELLEYEN = "ALI"
        kuzey.ROTAHAREKET = New List(Of TROTAHAR) From {Durak(1, "C1", "RT0005"), Durak(2, "C4")}
        ' Only the new stop C4 draws a number, RT0007; the first stop keeps the RT0005 it carries.
        Assert.Equal("1:RT0007", String.Join(":", m.InsertRotaFis(New List(Of TROTAFIS) From {kuzey}).Select(Function(x) $"{x.RefNo}:{String.Join(",", x.TakipNoları.Select(Function(t) t.TakipNo))}")))
        ' The new name and updater are stored, but the original date and creator stay even though
        ' the model gave others.
        Assert.Equal({"1:Güney:2024-06-03 08.30:AYSE:ALI"}, Satirlar("SELECT ID, ROTAADI, ROTATAR, ROTAEKLEYEN, ROTAGUNCELLEYEN FROM TROTAFIS WHERE ID=@0", 1))
        ' RT0005 gets no second activity: each number has one activity row, keyed by its route.
        Assert.Equal({"RT0005:1", "RT0006:2", "RT0007:1"}, Satirlar("SELECT ROTATAKIPNO, ROTAAKTREFNO FROM TROTAAKT ORDER BY 1"))

        ' The list leaves out cancelled routes; stops are read and deleted per route.
        Assert.Equal({"1:Güney:12.5"}, m.GetRotaFisList().Select(Function(x) $"{x.ID}:{x.ROTAADI}:{x.ROTATOPMESAFE.ToString("0.##", CultureInfo.InvariantCulture)}").ToArray())
        ' Route 1 now has its two rewritten stops, the second holding the newly drawn RT0007.
        Assert.Equal({"1:1:RT0005:C1:17:10", "1:2:RT0007:C4:17:20"}, m.GetRotaHarList(1).OrderBy(Function(x) x.ROTASIRANO).Select(Function(x) $"{x.ROTAFISID}:{x.ROTASIRANO}:{x.ROTATAKIPNO}:{x.ROTACARKOD}:{x.ROTAKAYNAK}:{x.ROTAKAYNAKREFNO}").ToArray())
        Assert.Equal("C3", m.GetRotaHarList(2).Single().ROTACARKOD)
        ' Deleting by route id removes only route 2's stops.
        m.DeleteRotaHar(2)
        Assert.Empty(m.GetRotaHarList(2))
        Assert.Equal(2, m.GetRotaHarList(1).Count)
    End Sub

End Class
