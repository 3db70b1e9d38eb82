Imports ElleVel.Obredex.Data.Eta.Manage
Imports ElleVel.Obredex.Data.Eta.Models

Public Class ManageHizmetPartiTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Every card gets unit SAAT, VAT number 3 and date 2024-03-15. HIZEKDATE2 is left unset and
    ''' reads back as 1900-01-01.
    ''' </summary>
    Private Shared Function Kart(kod As String, adi As String, fiyat As Decimal) As ModelYardimciAraclarGrup.HIZMET
        Return New ModelYardimciAraclarGrup.HIZMET With {.HIZKOD = kod, .HIZADI = adi, .HIZBIRIM = "SAAT", .HIZBRMFIYAT = fiyat, .HIZGENKDVNO = 3, .HIZEKDATE1 = #3/15/2024#}
    End Function

    <Fact>
    Public Sub InsertHizmet_YazarDegistirirVeLoglar()
        Dim m As New ManageHizmet(db.Command, db.Master, "AYSE", db.Sirket)
        m.InsertHizmet(New List(Of ModelYardimciAraclarGrup.HIZMET) From {Kart("H1", "Montaj", 12.5D), Kart("H2", "Nakliye", 40D)})
        ' H1 is written a second time, so its row is updated rather than duplicated and the table
        ' still has two rows.
        m.InsertHizmet(New List(Of ModelYardimciAraclarGrup.HIZMET) From {Kart("H1", "Montaj Yeni", 15.25D)})
        Dim t = db.Oku("SELECT HIZKOD, HIZADI, HIZBIRIM, HIZBRMFIYAT, HIZGENKDVNO, HIZEKDATE1, HIZEKDATE2 FROM HIZMET ORDER BY HIZKOD")
        Assert.Equal(2, t.Rows.Count)
        Assert.Equal("Montaj Yeni", t.Rows(0)("HIZADI"))
        Assert.Equal(15.25D, CDec(t.Rows(0)("HIZBRMFIYAT")))
        Assert.Equal(3, CInt(t.Rows(0)("HIZGENKDVNO")))
        Assert.Equal(#3/15/2024#, CDate(t.Rows(0)("HIZEKDATE1")))
        Assert.Equal(#1/1/1900#, CDate(t.Rows(0)("HIZEKDATE2")))
        Assert.Equal(40D, CDec(t.Rows(1)("HIZBRMFIYAT")))
        ' One log row per card code (the second write of H1 updates its row), module Fatura2, card type.
        Dim log = db.Oku("SELECT SIRLOGKYTKODU, SIRLOGMODUL, SIRLOGKYTREFNO, SIRLOGILKKULKOD FROM SIRKETLOG ORDER BY SIRLOGKYTKODU")
        Assert.Equal({"H1", "H2"}, log.AsEnumerable().Select(Function(r) CStr(r(0))))
        ' Every log row has module 41 and record reference 0.
        Assert.All(log.AsEnumerable(), Sub(r) Assert.Equal({41, 0}, {CInt(r(1)), CInt(r(2))}))
        ' After the writes, module 41 has exactly one lock row.
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=41").Rows.Count)

        ' DeleteHizmet returns True and removes only H2.
        Assert.True(m.DeleteHizmet("H2", db.Sirket, db.Command))
        Assert.Equal({"H1"}, db.Oku("SELECT HIZKOD FROM HIZMET").AsEnumerable().Select(Function(r) CStr(r(0))))
    End Sub

    <Fact>
    Public Sub InsertHizmet_KodsuzKartDurdurur_OncekilerKalir()
        Dim m As New ManageHizmet(db.Command, db.Master, "AYSE")
        ' The second card has no code. H1 was already written before the error and H3 is never
        ' reached, so cards are written one at a time as the list is walked.
        Dim hata = Assert.Throws(Of Exception)(Sub() m.InsertHizmet(New List(Of ModelYardimciAraclarGrup.HIZMET) From {Kart("H1", "Montaj", 1), Kart(Nothing, "Kodsuz", 2), Kart("H3", "Son", 3)}))
        Assert.Equal("Lütfen Hizmet Kodu Belirtiniz ...", hata.Message)
        Assert.Equal({"H1"}, db.Oku("SELECT HIZKOD FROM HIZMET").AsEnumerable().Select(Function(r) CStr(r(0))))
        ' The module's lock row is set back.
        Assert.Equal(1, db.Oku("SELECT * FROM LOCKTABLE WHERE LOCKMODUL=41").Rows.Count)
    End Sub

    ''' <summary>
    ''' Inserts a stock movement with unit KG. The balances below count gc 1 as in and gc 2 as out.
    ''' </summary>
    Private Sub Hareket(parti As String, stk As String, depo As String, gc As Integer, miktar As Decimal)
        db.Yaz("INSERT INTO STKHAR(STKHARPARTINO, STKHARSTKKOD, STKHARSTKBRM, STKHARANADEPO, STKHARGCFLAG, STKHARMIKTAR) VALUES (@0, @1, 'KG', @2, @3, @4)", parti, stk, depo, gc, miktar)
    End Sub

    <Fact>
    Public Sub Parti_ListeVeBakiyeler()
        ' P1 is tied to stock S1 (program 1) with depot D1. P2 is tied to account C1 (program 2).
        ' P3 points to X under program 3 and has no movements.
        db.Yaz("INSERT INTO PARTI(PARTIKOD, PARTIACIKLAMA, PARTIKAYKOD, PARTIKAYPROG, PARTIEBTEN, PARTIDEPKOD) VALUES ('P1', 'Bobin', 'S1', 1, 2.5, 'D1')")
        db.Yaz("INSERT INTO PARTI(PARTIKOD, PARTIACIKLAMA, PARTIKAYKOD, PARTIKAYPROG) VALUES ('P2', 'Rulo', 'C1', 2)")
        db.Yaz("INSERT INTO PARTI(PARTIKOD, PARTIACIKLAMA, PARTIKAYKOD, PARTIKAYPROG) VALUES ('P3', 'Hareketsiz', 'X', 3)")
        db.Yaz("INSERT INTO STKKART(STKKOD, STKCINSI) VALUES ('S1', 'Sac')")
        db.Yaz("INSERT INTO STKKART(STKKOD, STKCINSI) VALUES ('S2', 'Tel')")
        db.Yaz("INSERT INTO CARKART(CARKOD, CARUNVAN) VALUES ('C1', 'Acme Ltd')")
        ' For P1: in 10 and out 3 at D1, in 4 at D2, giving 10 - 3 + 4 = 11. The gc 5 movement of
        ' 100 below is not counted.
        Hareket("P1", "S1", "D1", 1, 10) : Hareket("P1", "S1", "D1", 2, 3) : Hareket("P1", "S1", "D2", 1, 4)
        Hareket("P1", "S1", "D1", 5, 100)
        ' For P2: in 6, out 8, so the balance is -2; a negative balance is kept as it is.
        Hareket("P2", "S2", "D1", 1, 6) : Hareket("P2", "S2", "D1", 2, 8)
        ' This movement has a blank lot code, so it belongs to no lot and appears in neither list.
        Hareket("", "S1", "D1", 1, 50)
        Dim m As New ManageParti(db.Command, db.Master, "AYSE", db.Sirket)

        Dim liste = m.GetPartiList()
        Assert.Equal({"P1", "P2", "P3"}, liste.Select(Function(p) p.PARTIKOD))
        Assert.Equal({11D, -2D, 0D}, liste.Select(Function(p) p.PARTIBAKIYE))
        ' The name comes from the stock card under program 1 and from the account card under
        ' program 2. P3's X matches neither, so its name is empty.
        Assert.Equal({"Sac", "Acme Ltd", ""}, liste.Select(Function(p) p.PARTIKAYCINS))
        Assert.Equal(2.5D, liste(0).PARTIEBTEN)
        Assert.Equal("D1", liste(0).PARTIDEPKOD)

        ' Per lot, stock and depot; lots without movements are left out.
        Dim bak = m.GetPartiBakiyeList().OrderBy(Function(p) p.PARTIKOD).ThenBy(Function(p) p.PARTIDEPKOD).ToList()
        Assert.Equal({"P1/D1", "P1/D2", "P2/D1"}, bak.Select(Function(p) p.PARTIKOD & "/" & p.PARTIDEPKOD))
        Assert.Equal({10D, 4D, 6D}, bak.Select(Function(p) p.GIRISMIK))
        ' For P1/D1: in 10, out 3, balance 7. P1/D2 has no out movement, so its out column is 0.
        Assert.Equal({3D, 0D, 8D}, bak.Select(Function(p) p.CIKIS))
        Assert.Equal({7D, 4D, -2D}, bak.Select(Function(p) p.PARTIBAKIYE))
        Assert.Equal({"Sac", "Sac", "Acme Ltd"}, bak.Select(Function(p) p.PARTIKAYCINS))
        Assert.Equal("KG", bak(0).PARTIBIRIM)
    End Sub

End Class
