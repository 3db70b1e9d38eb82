Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Enums

''' <summary>
''' Tests three small managers: mobile settings in the master database, per-user settings in
''' TSABITLER and file paths in TPATH. Each test writes a list through a manager and reads the rows
''' back as space-joined strings, checking quoting, defaults and which rows each delete removes.
''' </summary>
Public Class ManageSmallTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    Private Function Satirlar(sql As String) As String()
        ' Decimals use the current culture, so the expected "2,5" assumes a comma separator; dates
        ' print as yyyyMMdd, and unset dates read back as 19000101.
        Return db.Oku(sql).AsEnumerable().Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.##"), If(TypeOf v Is Date, CDate(v).ToString("yyyyMMdd"), CStr(v)))))).ToArray()
    End Function

    <Fact>
    Public Sub Mobil_EkleVeGrupSil()
        Dim m As New ManageMobil(db.Command, db.Master)
        ' Apostrophes in company and text check that values are quoted; the second and third items
        ' leave the optional fields unset, which read back as 0, empty, 0 and 19000101.
        m.Create(New List(Of ModelParametersMobil) From {
            New ModelParametersMobil With {.SABITSIRKET = "S'1", .SABITMODUL = 15, .SABITKONU = 27, .SABITINT = 4, .SABITSTR = "O'Neil", .SABITDBL = 2.5D, .SABITDATE = #3/15/2024#, .SABITYETGRUPID = 3, .SABITUYGULAMA = 1},
            New ModelParametersMobil With {.SABITSIRKET = "S'1", .SABITMODUL = 1, .SABITKONU = 2, .SABITYETGRUPID = 4},
            New ModelParametersMobil With {.SABITSIRKET = "S2", .SABITMODUL = 1, .SABITKONU = 2, .SABITYETGRUPID = 3}})
        Dim sql = $"SELECT SABITSIRKET, SABITMODUL, SABITKONU, SABITINT, SABITSTR, SABITDBL, SABITDATE, SABITYETGRUPID, SABITUYGULAMA FROM {db.Master}..TSABITLERMOBIL ORDER BY SABITSIRKET, SABITYETGRUPID"
        Assert.Equal({"S'1 15 27 4 O'Neil 2,5 20240315 3 1", "S'1 1 2 0  0 19000101 4 0", "S2 1 2 0  0 19000101 3 0"}, Satirlar(sql))
        ' Delete takes the company's rows of one authority group only.
        m.Delete("S'1", 3)
        Assert.Equal({"S'1 4", "S2 3"}, Satirlar($"SELECT SABITSIRKET, SABITYETGRUPID FROM {db.Master}..TSABITLERMOBIL ORDER BY SABITSIRKET"))
    End Sub

    <Fact>
    Public Sub Parametreler_EkleDegistirSil()
        Dim p As New ManageParameters(db.Command)
        Dim Ayar = Function(mdl As Integer, konu As Integer, kul As String, deger As Integer) New ModelParameters With {.SABITMODUL = mdl, .SABITKONU = konu, .SABITINT = deger, .SABITKULKOD = kul}
        Dim ilk = Ayar(15, 27, "A", 5)
        ilk.SABITSTR = "O'Neil" : ilk.SABITDBL = 2.5D : ilk.SABITDATE = #3/15/2024#
        ' Two users share module 15 topic 27; the third item differs only by topic and the fourth
        ' only by module.
        p.Create(New List(Of ModelParameters) From {ilk, Ayar(15, 27, "B", 6), Ayar(15, 28, "A", 7), Ayar(1, 5, "A", 8)})
        Dim sql = "SELECT SABITMODUL, SABITKONU, SABITKULKOD, SABITINT, SABITSTR, SABITDBL, SABITDATE FROM TSABITLER ORDER BY SABITINT"
        Assert.Equal({"15 27 A 5 O'Neil 2,5 20240315", "15 27 B 6  0 19000101", "15 28 A 7  0 19000101", "1 5 A 8  0 19000101"}, Satirlar(sql))
        ' Create adds to the text already on the command, so DeleteStr before it replaces a user's setting in one batch.
        db.Command.CommandText = p.DeleteStr(Moduller.Depo, 27, "B")
        ' B's old value 6 is deleted and 9 is inserted by the same execution.
        p.Create(New List(Of ModelParameters) From {Ayar(15, 27, "B", 9)})
        Dim Kalan = Function() Satirlar("SELECT SABITINT FROM TSABITLER ORDER BY SABITINT")
        Assert.Equal({"5", "7", "8", "9"}, Kalan())
        ' Delete: module, topic and user; DeleteUser: the user's rows of a module, or all of them.
        p.Delete(Moduller.Depo, 27, "A")
        Assert.Equal({"7", "8", "9"}, Kalan())
        ' Removes A's other module-15 row (7) but keeps A's module-1 row (8).
        p.DeleteUser(Moduller.Depo, "A")
        Assert.Equal({"8", "9"}, Kalan())
        p.DeleteUser("A")
        Assert.Equal({"9"}, Kalan())
    End Sub

    <Fact>
    Public Sub Path_EkleVeSil()
        Dim p As New ManagePath(db.Command)
        ' Create starts a fresh batch: text left on the command is not run again.
        db.Command.CommandText = "DELETE FROM TSABITLER"
        db.Yaz("INSERT INTO TSABITLER(SABITINT) VALUES (@0)", 1)
        ' An unset PATHKONU is stored as 0.
        p.Create(New List(Of ModelPath) From {New ModelPath With {.PATH = "C:\Belge'ler", .PATHMODUL = 137}, New ModelPath With {.PATH = "D:\K", .PATHMODUL = 122, .PATHKONU = 2}})
        Assert.Equal({"C:\Belge'ler 137 0", "D:\K 122 2"}, Satirlar("SELECT PATH, PATHMODUL, PATHKONU FROM TPATH ORDER BY PATHMODUL DESC"))
        Assert.Equal(1, db.Oku("SELECT * FROM TSABITLER").Rows.Count)
        p.Delete()
        Assert.Empty(Satirlar("SELECT * FROM TPATH"))
    End Sub

End Class
