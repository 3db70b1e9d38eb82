Imports ElleVel.Obredex.Data.PrileZo.Manage
Imports ElleVel.Obredex.Data.PrileZo.Models.ModelKaliteIsilGrup

''' <summary>
''' Heat-treatment work orders: header, lines, step rows and photos, and the sales order written
''' for each. Sales type 203 takes document numbers from series 4 (IS, 7) and tracking numbers
''' from series 6 (K, 1), the series SABITLER names for sales.
''' </summary>
Public Class ManageKaliteIsilTests
    Implements IDisposable

    Private ReadOnly db As New Veritabani
    Private ReadOnly kok As String = GeciciKlasor()
    Private ReadOnly klasor As String = System.IO.Path.Combine(kok, "Isil")

    Public Sub New()
        db.Yaz("INSERT INTO SIPFISTIP(SIPFTMODUL, SIPFTNO, SIPFTKOD, SIPFTONAY, SIPFTEVRAKNO) VALUES (17, 203, 'T203', 1, 4)")
        Veritabani.Calistir(db.Master, "INSERT INTO SIPGENFISTIP(SIPGENFTNO, SIPGENFTTIP, SIPGENFTACKAPA, SIPGENFTKAYONC) VALUES (203, 2, 1, 2)")
        db.Yaz("INSERT INTO EVRAKNO(EVRNOMODUL, EVRSIRANO, EVRONTAKI, EVRNO, EVRHANEBOY) VALUES (17, 4, 'IS', 7, 4), (17, 6, 'K', 1, 3)")
        db.Yaz("INSERT INTO SABITLER(SABITMODUL, SABITKONU, SABITINT) VALUES (17, 9, 6)")
        ' The photo folder exists, as the program's paths do; it holds an old photo of line K-ESKI and another file.
        System.IO.Directory.CreateDirectory(klasor)
        System.IO.File.WriteAllText(System.IO.Path.Combine(klasor, "K-ESKI-A2-5.jpg"), "eski")
        System.IO.File.WriteAllText(System.IO.Path.Combine(klasor, "X.jpg"), "x")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    Private Function Liste(sql As String, ParamArray d As Object()) As String()
        Return db.Oku(sql, d).AsEnumerable().Select(Function(r) String.Join("/", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.####", Globalization.CultureInfo.InvariantCulture), If(TypeOf v Is Date, CDate(v).ToString("yyyyMMdd"), v.ToString()))))).ToArray()
    End Function

    Private Function Satir(stk As String, miktar As Decimal, takip As String, ParamArray resimler As Byte()()) As TKALISHARISIL
        ' The caller's photo path: joined with "\" as the program builds it.
        Return New TKALISHARISIL With {.URTISHARTAR = #5/20/2024#, .URTISHARSTKKOD = stk, .URTISHARSTKCINS = "Dişli " & stk, .URTISHARSTKBRM1 = "AD", .URTISHARMIKTAR1 = miktar,
            .URTISHARSIPHARTAKIPNO = takip, .URTISHARISTISLEM = "Islah", .URTISHARISTSERTLIK = "HRC 40", .URTISHARKRIYOJENIKISL = 1, .URTISHARSUREKAL = 2.5D, .URTISHARBASTAR = #5/21/2024#,
            .HAREKETOPR = New List(Of TKALISOPR) From {New TKALISOPR With {.URTISOPRISLADI1 = "Ön ısıtma " & stk, .URTISOPRISLSICAKLIK1 = 450, .URTISOPRISLSURE1 = 30, .URTISOPRISLPERSONEL1 = "Ali",
                .URTISOPRISLADI2 = "Su verme", .URTISOPRISLSICAKLIK2 = 850.5D}},
            .HAREKETRESIM = resimler.Select(Function(b) New TKALISHARRESIM With {.URTISHARRESIM = If(b Is Nothing, "", System.Convert.ToBase64String(b)), .URTISHARRESIMPATH = kok & "\Isil\"}).ToList()}
    End Function

    Private Shared Function IsEmri(no As String, cari As String, ParamArray satirlar As TKALISHARISIL()) As TKALISFISISIL
        Return New TKALISFISISIL With {.URTISNO = no, .URTISNO2 = "N2", .URTISFISTIPI = 203, .URTISCARKOD = cari, .URTISCARUNVAN = cari & " AŞ", .URTISDEPO = "D1", .URTISTAR = #5/20/2024#,
            .URTISOZKOD1 = "O1", .URTISACIKLAMA = "Sertleştirme", .URTISILKKULKOD = "TEST", .ISLHAREKET = satirlar.ToList()}
    End Function

    Private Function Kaydet(ParamArray e As TKALISFISISIL()) As Integer
        Return New ManageKaliteIsil(db.Command, db.Master, "TEST", db.Sirket).SetIsEmri(e.ToList()).RefNo
    End Function

    Private Function Dosyalar() As String()
        Return System.IO.Directory.GetFiles(klasor).Select(Function(f) System.IO.Path.GetFileName(f) & ":" & String.Join(",", System.IO.File.ReadAllBytes(f))).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub SetIsEmri_IkiIsEmriSatirlarIslemlerResimlerVeSiparisler()
        Dim a = IsEmri("", "C1", Satir("A1", 10, "", {1, 2, 3}, {4, 5}), Satir("A2", 4, "K-ESKI", {9}, Nothing))
        Dim b = IsEmri("IE-B", "C2", Satir("B1", 3, "", {7}))
        Assert.Equal(1, Kaydet(a, b))
        Assert.Equal({"1/IS0007", "2/IE-B"}, {a, b}.Select(Function(x) $"{x.URTISID}/{x.URTISNO}"))
        Assert.Equal({"1/20240520/1/IS0007/N2/C1/203/C1 AŞ/Sertleştirme/O1/D1/TEST", "2/20240520/2/IE-B/N2/C2/203/C2 AŞ/Sertleştirme/O1/D1/TEST"},
                     Liste("SELECT URTISID, URTISTAR, URTISSIPFISREFNO, URTISNO, URTISNO2, URTISCARKOD, URTISFISTIPI, URTISCARUNVAN, URTISACIKLAMA, URTISOZKOD1, URTISDEPO, URTISILKKULKOD FROM TKALISFISISIL ORDER BY URTISID"))
        ' Each order's own lines once, with new tracking numbers where none was given, and each line's steps under its id.
        Assert.Equal({"1/1/A1/K001/AD/10/Islah/HRC 40/1/2.5/20240521", "2/1/A2/K-ESKI/AD/4/Islah/HRC 40/1/2.5/20240521", "3/2/B1/K002/AD/3/Islah/HRC 40/1/2.5/20240521"},
                     Liste("SELECT URTISHARID, URTISHARFISID, URTISHARSTKKOD, URTISHARSIPHARTAKIPNO, URTISHARSTKBRM1, URTISHARMIKTAR1, URTISHARISTISLEM, URTISHARISTSERTLIK, URTISHARKRIYOJENIKISL, URTISHARSURE, URTISHARBASTAR FROM TKALISHARISIL ORDER BY URTISHARID"))
        Assert.Equal({"1/Ön ısıtma A1/450/30/Ali/Su verme/850.5", "2/Ön ısıtma A2/450/30/Ali/Su verme/850.5", "3/Ön ısıtma B1/450/30/Ali/Su verme/850.5"},
                     Liste("SELECT URTISOPRHARID, URTISOPRISLADI1, URTISOPRISLSICAKLIK1, URTISOPRISLSURE1, URTISOPRISLPERSONEL1, URTISOPRISLADI2, URTISOPRISLSICAKLIK2 FROM TKALISOPR ORDER BY URTISOPRHARID"))
        ' Under MONO_IOMAP=all the "\" path is the real folder <kok>/Isil: photos are named tracking-stock-position; the line's old photos are gone, an empty image is skipped.
        Assert.Equal({"K-ESKI-A2-1.jpg:9", "K001-A1-1.jpg:1,2,3", "K001-A1-2.jpg:4,5", "K002-B1-1.jpg:7", "X.jpg:120"}, Dosyalar())
        ' One sales order per work order, with that order's lines only.
        Assert.Equal({"1/IS0007/N2/C1/C1 AŞ/203/2/1/17/D1/O1/Sertleştirme", "2/IE-B/N2/C2/C2 AŞ/203/2/1/17/D1/O1/Sertleştirme"},
                     Liste("SELECT SIPFISREFNO, SIPFISEVRAKNO1, SIPFISEVRAKNO2, SIPFISCARKOD, SIPFISCARUNVAN, SIPFISTIPI, SIPFISGCFLAG, SIPFISAKFLAG, SIPFISKAYNAK, SIPFISANADEPO, SIPFISOZKOD1, SIPFISACIKLAMA3 FROM SIPFIS ORDER BY SIPFISREFNO"))
        Assert.Equal(Today, CDate(db.Deger("SELECT SIPFISTAR FROM SIPFIS WHERE SIPFISREFNO=2")).Date)
        Assert.Equal({"1/1/A1/Dişli A1/AD/10/K001/C1/D1/IS0007", "1/2/A2/Dişli A2/AD/4/K-ESKI/C1/D1/IS0007", "2/1/B1/Dişli B1/AD/3/K002/C2/D1/IE-B"},
                     Liste("SELECT SIPHARREFNO, SIPHARSIRANO, SIPHARSTKKOD, SIPHARSTKCINS, SIPHARSTKBRM, SIPHARMIKTAR, SIPHARTAKIPNO, SIPHARCARKOD, SIPHARDEPOKOD, SIPHAREVRAKNO FROM SIPHAR ORDER BY SIPHARREFNO, SIPHARSIRANO"))
        ' Counters: one document number, two tracking numbers; the next work order and sales order numbers are reserved.
        Assert.Equal({"4/8", "6/3"}, Liste("SELECT EVRSIRANO, EVRNO FROM EVRAKNO ORDER BY 1"))
        Assert.Equal({"7/3", "17/3"}, Liste("SELECT HARREFMODUL, HARREFDEGER FROM HARREFNO ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub SetIsEmri_KayitliIsEmriSiparisiyleYenidenYazilir()
        Dim a = IsEmri("IE-A", "C1", Satir("A1", 10, "", {1, 2, 3}, {4, 5}))
        Assert.Equal(1, Kaydet(a))
        ' Saved again as read back (its order reference set): header, lines, steps and photos are replaced
        ' under the same work order and sales order; no new numbers are taken.
        a.URTISSIPFISREFNO = 1 : a.URTISACIKLAMA = "Menevişleme"
        a.ISLHAREKET(0).URTISHARMIKTAR1 = 12
        a.ISLHAREKET(0).HAREKETRESIM.RemoveAt(0)
        Assert.Equal(1, Kaydet(a))
        Assert.Equal({"1/1/Menevişleme"}, Liste("SELECT URTISID, URTISSIPFISREFNO, URTISACIKLAMA FROM TKALISFISISIL"))
        Assert.Equal({"2/1/A1/K001/12"}, Liste("SELECT URTISHARID, URTISHARFISID, URTISHARSTKKOD, URTISHARSIPHARTAKIPNO, URTISHARMIKTAR1 FROM TKALISHARISIL"))
        Assert.Equal({"2"}, Liste("SELECT URTISOPRHARID FROM TKALISOPR"))
        Assert.Equal({"K-ESKI-A2-5.jpg:101,115,107,105", "K001-A1-1.jpg:4,5", "X.jpg:120"}, Dosyalar())
        Assert.Equal({"1/Menevişleme/1/A1/12"}, Liste("SELECT SIPFISREFNO, SIPFISACIKLAMA3, SIPHARREFNO, SIPHARSTKKOD, SIPHARMIKTAR FROM SIPFIS JOIN SIPHAR ON SIPHARREFNO=SIPFISREFNO"))
        Assert.Equal({"4/7", "6/2"}, Liste("SELECT EVRSIRANO, EVRNO FROM EVRAKNO ORDER BY 1"))
        Assert.Equal({"7/2", "17/2"}, Liste("SELECT HARREFMODUL, HARREFDEGER FROM HARREFNO ORDER BY 1"))
        ' A line left with no photos saves too; the stored photos stay, as no entry names their folder.
        a.ISLHAREKET(0).HAREKETRESIM.Clear()
        Assert.Equal(1, Kaydet(a))
        Assert.Equal({"3/1/A1"}, Liste("SELECT URTISHARID, URTISHARFISID, URTISHARSTKKOD FROM TKALISHARISIL"))
        Assert.Equal({"K-ESKI-A2-5.jpg:101,115,107,105", "K001-A1-1.jpg:4,5", "X.jpg:120"}, Dosyalar())
        ' An empty list has no first result.
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() Kaydet())
    End Sub

End Class
