Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Satinalma

''' <summary>
''' Purchase requests (SATTALEP with their SATAKT activity rows and the production mirror
''' TURTEMRSATTALEP) and potential-customer cards (SATKART with addresses, ledger checks,
''' identities and suppliers). Activity rows of a new request come from an ISatinAlma of user K1.
''' </summary>
Public Class ManegeSatinalmaTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new test-class instance for each test, so each test gets its own Veritabani.
    ''' The expected ids below assume SATTALEP starts with no rows and ids count from 1.
    ''' </summary>
    Private ReadOnly db As New Veritabani
    Private ReadOnly m As ManegeSatinalma
    ''' <summary>
    ''' This holds the last two digits of the current year, so 2024 gives "24". Expected request
    ''' numbers are built from it rather than from the year of TALTAR, so the series prefix follows
    ''' the clock, not the request date.
    ''' </summary>
    Private ReadOnly yy As String = Year(Now).ToString.Substring(2, 2)

    Public Sub New()
        ' The config entry is added before ManegeSatinalma is built. The first test later reaches
        ' it as Islemler.Config(0) to switch the production module on, and Dispose clears the
        ' shared list so the flag does not carry into other tests.
        Islemler.Config.Add(New Lisans.Config With {.MdlUretim = False})
        ' "TEST" is the user code that appears in SIRKETLOG and in rows written by
        ' GetAktiviteKayit. Activity rows from CreateTalep and CopyTalep carry K1 and the name
        ' "Ali Veli" from the ISatinAlma.
        m = New ManegeSatinalma(db.Command, db.Master, "TEST", New ISatinAlma("K1", "Ali Veli"), db.Sirket)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Islemler.Config.Clear()
        db.Dispose()
    End Sub

    ''' <summary>
    ''' Joins each row's values with "/". Decimals are invariant with at most four places (12.5000
    ''' becomes "12.5", 0 becomes "0"), dates are yyyyMMdd HH:mm, and a NULL becomes an empty
    ''' string, which shows as two adjacent slashes.
    ''' </summary>
    Private Function Liste(sql As String, ParamArray d As Object()) As String()
        Return db.Oku(sql, d).AsEnumerable().Select(Function(r) String.Join("/", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", Globalization.CultureInfo.InvariantCulture), If(TypeOf v Is Date, CDate(v).ToString("yyyyMMdd HH:mm"), v.ToString()))))).ToArray()
    End Function

    ''' <summary>
    ''' TALTALEPEDEN has surrounding spaces but the stored row reads "Ayşe", so the expectations
    ''' check trimming. TALONCARKOD is Nothing and reads back empty.
    ''' </summary>
    Private Function Talep(stk As String, Optional miktar As Decimal = 12.5D) As ModelSatinalmaGrup.TALEP
        Return New ModelSatinalmaGrup.TALEP With {.TALTAR = #3/15/2024 10:30:45#, .TALTALEPTAR = #3/10/2024#, .TALTALEPEDEN = " Ayşe ", .TALSTKKOD = stk, .TALSTKCINS = "Çubuk",
            .TALSTKBRM = "KG", .TALMIKTAR = miktar, .TALFIYAT = 3.75D, .TALMLZOZKUTLE = 7.85D, .TALONCARKOD = Nothing, .TALSATONTAR = #4/1/2024#, .TALSIRKET = "S1"}
    End Function

    ''' <summary>
    ''' TALID&gt;2 skips the two rows seeded at the start of the first test.
    ''' </summary>
    Private Const TalepSql = "SELECT TALID, TALNO, TALTAR, TALTALEPEDEN, TALSTKKOD, TALMIKTAR, TALMIKTAR2, TALFIYAT, TALMLZOZKUTLE, TALONCARKOD, TALTAKIPNO, TALSIRKET, TALESKIID, TALACIKLAMA FROM SATTALEP WHERE TALID>2 ORDER BY TALID"
    Private Const AktiviteSql = "SELECT SATAKTREFNO, SATAKTTIPI, SATAKTDURUM, SATAKTKULKOD, SATAKTACIKLAMA, SATAKTKOD, SATAKTTEKID FROM SATAKT ORDER BY SATAKTID"

    <Fact>
    Public Sub CreateTalep_NumaralarAktivitelerGuncellemeVeUretimAynasi()
        ' The copy-style number (11 characters) and the 13-character tracking number stay out of the series.
        db.Yaz("INSERT INTO SATTALEP(TALNO, TALTAKIPNO) VALUES (@0, @1), (@2, @3)", yy & "000041", "SAT" & yy & "-000007", yy & "000099-01", "SAT" & yy & "-0000900")
        ' teklif brings its own number and tracking number, which are stored as given and take no
        ' series number. Its Nothing TALTAR is replaced by the current time, as checked a few
        ' lines down.
        Dim teklif = Talep("H2")
        teklif.TALNO = "EL-5" : teklif.TALTAKIPNO = "SAT-EL" : teklif.TALKAYNAK = Moduller.Teklif : teklif.TALKAYNAKID = 9 : teklif.TALTAR = Nothing
        ' Results come back in input order, and the stock code " H1 " is stored trimmed. The
        ' counted seed numbers end in 41 and 7, so the new request gets {yy}000042 and
        ' SAT{yy}-000008; the 99 and 900 of the longer numbers are ignored.
        Dim r = m.CreateTalep(db.Sirket, New List(Of ModelSatinalmaGrup.TALEP) From {Talep(" H1 "), teklif})
        Assert.Equal({$"3/{yy}000042/SAT{yy}-000008", "4/EL-5/SAT-EL"}, r.Select(Function(x) $"{x.TalId}/{x.TalNo}/{x.TakipNo}"))
        ' TALMIKTAR2 and TALESKIID read 0 while TALONCARKOD and TALACIKLAMA are NULL, which is why
        ' the row ends in "/S1/0/".
        Assert.Equal($"3/{yy}000042/20240315 10:30/Ayşe/H1/12.5/0/3.75/7.85//SAT{yy}-000008/S1/0/", Liste(TalepSql)(0))
        Assert.InRange(CDate(db.Deger("SELECT TALTAR FROM SATTALEP WHERE TALID=4")), Now.AddMinutes(-2), Now)
        ' One "created" row each (the text from ISatinAlma's user); a request from a quote is also marked approved.
        Assert.Equal({"3/0/TalepOlusturuldu/K1/Ali Veli Tarafından Oluşturuldu ...//0", "4/0/TalepOlusturuldu/K1/Ali Veli Tarafından Oluşturuldu ...//0",
                      "4/1/TalepOnaylandi/K1/Ali Veli Tarafından Onaylı Talep Oluşturuldu ...//0"}, Liste(AktiviteSql))

        ' Update through the instance's company: every field but TALSIRKET and TALESKIID; no activity row.
        ' The production mirror follows only with the production module on.
        db.Yaz("INSERT INTO TURTEMRSATTALEP(URTEMRTALTALID, URTEMRTALTALNO, URTEMRTALMIKTAR) VALUES (3, 'eski', 1), (4, 'eski', 1)")
        Dim g = Talep("H1", 20)
        ' TALID 3 turns this into an update of the first request. TALSIRKET S2 and TALESKIID 77
        ' are set only so the test can see that neither is written.
        g.TALID = 3 : g.TALNO = r(0).TalNo : g.TALTAKIPNO = "SAT-X" : g.TALACIKLAMA = "Acil" : g.TALSIRKET = "S2" : g.TALESKIID = 77 : g.TALTAR = #3/16/2024 8:00#
        ' The overload without a company uses the company the instance was built with.
        m.CreateTalep(New List(Of ModelSatinalmaGrup.TALEP) From {g})
        ' With MdlUretim still False, the update with quantity 20 leaves both mirror rows exactly
        ' as seeded.
        Assert.Equal({"3/eski/1", "4/eski/1"}, Liste("SELECT URTEMRTALTALID, URTEMRTALTALNO, URTEMRTALMIKTAR FROM TURTEMRSATTALEP ORDER BY 1"))
        Islemler.Config(0).MdlUretim = True
        g.TALMIKTAR = 25
        m.CreateTalep(New List(Of ModelSatinalmaGrup.TALEP) From {g})
        ' Quantity, date, tracking number and note follow g, while the company stays S1 and
        ' TALESKIID stays 0.
        Assert.Equal($"3/{yy}000042/20240316 08:00/Ayşe/H1/25/0/3.75/7.85//SAT-X/S1/0/Acil", Liste(TalepSql)(0))
        ' Only the mirror row whose URTEMRTALTALID matches the updated request is rewritten, and
        ' it takes TALSATONTAR as its date column. Row 4 keeps its seeded values, with its other
        ' columns NULL.
        Assert.Equal({$"3/{yy}000042/20240316 08:00/H1/25/SAT-X/Acil/20240401 00:00", "4/eski///1///"},
                     Liste("SELECT URTEMRTALTALID, URTEMRTALTALNO, URTEMRTALTAR, URTEMRTALSTKKOD, URTEMRTALMIKTAR, URTEMRTALTAKIPNO, URTEMRTALACIKLAMA, URTEMRTALSATONTAR FROM TURTEMRSATTALEP ORDER BY 1"))
        ' Neither update adds an activity row, so the count stays at the three rows from the first
        ' creation.
        Assert.Equal(3, Liste(AktiviteSql).Length)

        ' A request without a stock code stops the list; the ones before it stay written.
        Assert.Equal("Lütfen Ürün Kodu Belirtiniz ...", Assert.Throws(Of Exception)(Sub() m.CreateTalep(New List(Of ModelSatinalmaGrup.TALEP) From {Talep("H3"), Talep("")})).Message)
        ' H3 was written as TALID 5 before the empty code raised, so earlier entries of the list
        ' are not rolled back.
        Assert.Equal({"3", "4", "5"}, Liste("SELECT TALID FROM SATTALEP WHERE TALID>2 ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub CopyTalep_YeniMiktarlaKopyaVeNumaraSerisi()
        ' The table is empty, so the source request gets TALID 1 and number {yy}000001.
        Dim id = m.CreateTalep(New List(Of ModelSatinalmaGrup.TALEP) From {Talep("H1")})(0).TalId
        ' CopyTalep returns a collection, and exactly one copy is expected here.
        Dim k = m.CopyTalep(id, 4.5D).Single()
        ' The copy's number is the source number with "-01" appended. Its tracking number takes
        ' the next one in the series, SAT{yy}-000002.
        Assert.Equal($"2/{yy}000001-01/SAT{yy}-000002", $"{k.TalId}/{k.TalNo}/{k.TakipNo}")
        ' The copy takes the new quantity 4.5, keeps the source's other fields and stores the
        ' source id 1 in TALESKIID.
        Assert.Equal($"2/{yy}000001-01/Ayşe/H1/4.5/0/3.75/S1/1/SAT{yy}-000002", Liste("SELECT TALID, TALNO, TALTALEPEDEN, TALSTKKOD, TALMIKTAR, TALMIKTAR2, TALFIYAT, TALSIRKET, TALESKIID, TALTAKIPNO FROM SATTALEP WHERE TALID=2").Single())
        Assert.InRange(CDate(db.Deger("SELECT TALTAR FROM SATTALEP WHERE TALID=2")), Now.AddMinutes(-2), Now)
        Assert.Equal("2/0/TalepOlusturuldu", Liste("SELECT SATAKTREFNO, SATAKTTIPI, SATAKTDURUM FROM SATAKT ORDER BY SATAKTID").Last())
        ' The copy's number does not count: the next request continues the series.
        Assert.Equal(yy & "000002", m.CreateTalep(New List(Of ModelSatinalmaGrup.TALEP) From {Talep("H2")})(0).TalNo)
        ' An id with no request behind it raises ArgumentOutOfRangeException.
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() m.CopyTalep(99, 1))
    End Sub

    ''' <summary>
    ''' ADRKOD1 "X" and ADRITEMNO 7 are overwritten on save: the stored addresses carry the card
    ''' code and the numbers 1, 2, and so on. The ledger, identity and supplier rows carry no card
    ''' code here, yet they read back with P1.
    ''' </summary>
    Private Shared Function Kart(unvan As String, ParamArray adresler As String()) As ModelSatinalmaGrup.SATKART
        Return New ModelSatinalmaGrup.SATKART With {.SATKOD = "P1", .SATUNVAN = unvan, .SATKREDILIMIT = 1500.5D, .SATMUTABAKATTAR = #3/1/2024#, .SATEKINT1 = 3,
            .LISTADRESLER = adresler.Select(Function(a) New ModelCariGrup.ADRESLER With {.ADRMODUL = Moduller.PrileZo, .ADRKOD1 = "X", .ADRITEMNO = 7, .ADRADRES1 = a, .ADRIL = "İzmir"}).ToList(),
            .LISTMUHKONTROL = New List(Of ModelCariGrup.MUHKONTROL) From {New ModelCariGrup.MUHKONTROL With {.MUHKONTMODUL = Moduller.PrileZo, .MUHKONTKONU = 2, .MUHKONTSTR = "120.01", .MUHKONTDBL = 2.5D, .MUHKONTDATE = #3/2/2024#}},
            .LISTKIMLIKLER = New List(Of ModelCariGrup.KIMLIKLER) From {New ModelCariGrup.KIMLIKLER With {.KIMMODUL = Moduller.PrileZo, .KIMVERDAIRE = "Kadıköy", .KIMVERHESNO = "123"}},
            .LISTSTKTEDARIK = New List(Of ModelCariGrup.STKTEDARIK) From {New ModelCariGrup.STKTEDARIK With {.STKTEDSTKKOD = "H1", .STKTEDGUN = 5, .STKTEDSIPMINMIKTAR = 10.5D}}}
    End Function

    ''' <summary>
    ''' Counts the eight tables in this fixed order, joined with commas. A result such as
    ''' "0,1,0,..." reads position by position as SATKART, ADRESLER, MUHKONTROL, KIMLIKLER,
    ''' STKTEDARIK, TEKAKT, TEKAKTILG, SIRKETLOG.
    ''' </summary>
    Private Function Sayilar() As String
        Return String.Join(",", {"SATKART", "ADRESLER", "MUHKONTROL", "KIMLIKLER", "STKTEDARIK", "TEKAKT", "TEKAKTILG", "SIRKETLOG"}.Select(Function(t) db.Deger("SELECT COUNT(*) FROM " & t).ToString()))
    End Function

    <Fact>
    Public Sub Potansiyel_KaydetSecYenidenKaydetSil()
        m.InsertPotansiyel(New List(Of ModelSatinalmaGrup.SATKART) From {Kart("Deniz Ltd", "Liman Cad. 1", "Depo Sok. 2")})
        ' Addresses are re-keyed to the card and numbered 1, 2; the log and the module's lock row are written.
        Assert.Equal({"43/P1/1/Liman Cad. 1/İzmir", "43/P1/2/Depo Sok. 2/İzmir"}, Liste("SELECT ADRMODUL, ADRKOD1, ADRITEMNO, ADRADRES1, ADRIL FROM ADRESLER ORDER BY ADRITEMNO"))
        ' A single log row is keyed to P1, with TEST as both the first and the last user.
        Assert.Equal({"43/1/1/P1/TEST/TEST"}, Liste("SELECT SIRLOGMODUL, SIRLOGKYTTIPI, SIRLOGKONU, SIRLOGKYTKODU, SIRLOGILKKULKOD, SIRLOGSONKULKOD FROM SIRKETLOG"))
        Assert.Equal({"43/0"}, Liste("SELECT LOCKMODUL, LOCKDEGER FROM LOCKTABLE"))

        ' Saving the card again replaces it with its children and drops its activities; other codes' activities stay.
        db.Yaz("INSERT INTO TEKAKT(TEKAKTKOD, TEKAKTSIRANO) VALUES ('P1', 1), ('P2', 1)")
        ' Activities for P1 and for another code, P2, are seeded in both activity tables before
        ' the second save.
        db.Yaz("INSERT INTO TEKAKTILG(TEKAKTILGKOD, TEKAKTILGSIRANO) VALUES ('P1', 1), ('P2', 1)")
        m.InsertPotansiyel(New List(Of ModelSatinalmaGrup.SATKART) From {Kart("Deniz AŞ", "Yeni Cad. 3")})
        ' After the second save every table holds exactly one row. The card's two addresses are
        ' replaced by the single new one, P1's activity rows are gone, P2's stay, and the log row
        ' is not duplicated.
        Assert.Equal("1,1,1,1,1,1,1,1", Sayilar())
        Assert.Equal({"43/0"}, Liste("SELECT LOCKMODUL, LOCKDEGER FROM LOCKTABLE"))

        ' A code with no card, such as "YOK", yields nothing, so only P1 comes back.
        Dim s = m.SelectPotansiyel(New List(Of String) From {"YOK", "P1"}).Single()
        ' The expected strings use a comma decimal separator and dotted dates, so they depend on
        ' the thread's culture.
        Assert.Equal({"P1", "Deniz AŞ", "1500,5", "01.03.2024", "3"}, {s.SATKOD, s.SATUNVAN, $"{s.SATKREDILIMIT:0.##}", $"{s.SATMUTABAKATTAR:dd.MM.yyyy}", s.SATEKINT1.ToString()})
        Assert.Equal("P1/1/Yeni Cad. 3", String.Join("|", s.LISTADRESLER.Select(Function(a) $"{a.ADRKOD1}/{a.ADRITEMNO}/{a.ADRADRES1}")))
        ' MUHKONTKOD was never set in Kart but reads back as P1, and the same holds for KIMKOD and
        ' STKTEDCARKOD below.
        Assert.Equal("43/2/P1/120.01/2,5/02.03.2024", String.Join("|", s.LISTMUHKONTROL.Select(Function(k) $"{CInt(k.MUHKONTMODUL)}/{k.MUHKONTKONU}/{k.MUHKONTKOD}/{k.MUHKONTSTR}/{k.MUHKONTDBL:0.##}/{k.MUHKONTDATE:dd.MM.yyyy}")))
        Assert.Equal("43/P1/Kadıköy/123", String.Join("|", s.LISTKIMLIKLER.Select(Function(k) $"{k.KIMMODUL}/{k.KIMKOD}/{k.KIMVERDAIRE}/{k.KIMVERHESNO}")))
        Assert.Equal("H1/P1/5/10,5", String.Join("|", s.LISTSTKTEDARIK.Select(Function(t) $"{t.STKTEDSTKKOD}/{t.STKTEDCARKOD}/{t.STKTEDGUN}/{t.STKTEDSIPMINMIKTAR:0.##}")))

        ' A card without a code stops the list; its lock row is set again.
        Dim bos = Kart("Boş")
        bos.SATKOD = ""
        Assert.Equal("Lütfen Potansiyel Kodu Belirtiniz ...", Assert.Throws(Of Exception)(Sub() m.InsertPotansiyel(New List(Of ModelSatinalmaGrup.SATKART) From {bos})).Message)
        Assert.Equal({"43/0"}, Liste("SELECT LOCKMODUL, LOCKDEGER FROM LOCKTABLE"))

        ' Deleting removes the card, its children of the module, its activities and its log.
        db.Yaz("INSERT INTO ADRESLER(ADRMODUL, ADRKOD1) VALUES (1, 'P1')")
        ' The seeded module-1 address under P1 survives, since deletion removes only the card's
        ' children of its own module.
        m.DeletePotansiyel("P1")
        ' What remains is the module-1 address and P2's two activity rows.
        Assert.Equal("0,1,0,0,0,1,1,0", Sayilar())
        Assert.Equal({"1/P1"}, Liste("SELECT ADRMODUL, ADRKOD1 FROM ADRESLER"))
        Assert.Equal({"P2"}, Liste("SELECT TEKAKTKOD FROM TEKAKT"))
        ' DeleteAktivite removes the given code's rows from both TEKAKT and TEKAKTILG.
        m.DeleteAktivite("P2")
        Assert.Equal("0,1,0,0,0,0,0,0", Sayilar())
    End Sub

    <Fact>
    Public Sub GetAktiviteKayit_MetinlerOnayKontroluVeGuncelleme()
        ' Calls GetAktiviteKayit with fixed arguments and expects Nothing back. The expected rows
        ' show that 3 is stored as SATAKTREFNO, C1 as SATAKTKOD and 5 as SATAKTTEKID.
        Dim yaz = Sub(id As Integer, takip As String, aciklama As String, tip As SatinAlmaTalepleri) Assert.Null(m.GetAktiviteKayit(db.Command, db.Sirket, id, 5, 3, "C1", aciklama, "", takip, tip))
        ' With id 0 a new row is inserted. This one becomes SATAKTID 1 and is rewritten by the
        ' last call.
        yaz(0, "SAT-1", "yok sayılır", SatinAlmaTalepleri.TalepOlusturuldu)
        ' Here the caller's text is replaced by the standard approval text.
        yaz(0, "SAT-1", "yok sayılır", SatinAlmaTalepleri.TalepOnaylandi)
        ' With an activity row already under the tracking number the approval keeps the caller's text.
        db.Yaz("INSERT INTO SATAKT(TALTAKIPNO, SATAKTREFNO) VALUES ('SAT-2', 99)")
        yaz(0, "SAT-2", "Müdür onayı", SatinAlmaTalepleri.TalepOnaylandi)
        ' For a delivery the caller's text is also replaced by the standard text, and the type
        ' stored is 9.
        yaz(0, "", "yok sayılır", SatinAlmaTalepleri.TeslimAlindi)
        ' A nonzero id updates that row instead, so row 1 turns from created into rejected (type
        ' 2) and keeps the caller's reason.
        yaz(1, "", "Fiyat yüksek", SatinAlmaTalepleri.TalepRedEdildi)
        ' The seeded 99 row is filtered out. The created row no longer appears because it was
        ' overwritten.
        Assert.Equal({"3/2/TalepRedEdildi/TEST/Fiyat yüksek/C1/5", "3/1/TalepOnaylandi/TEST/Test Kullanıcı Tarafından Onaylı Talep Oluşturuldu .../C1/5",
                      "3/1/TalepOnaylandi/TEST/Müdür onayı/C1/5", "3/9/TeslimAlindi/TEST/Test Kullanıcı Tarafından Teslim Alındı.../C1/5"},
                     Liste(AktiviteSql).Where(Function(x) Not x.StartsWith("99/")))
        ' The update also resets SATAKTTAR of row 1 to the current time.
        Assert.InRange(CDate(db.Deger("SELECT SATAKTTAR FROM SATAKT WHERE SATAKTID=1")), Now.AddMinutes(-2), Now)
    End Sub

End Class
