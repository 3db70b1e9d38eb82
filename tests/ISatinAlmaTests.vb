Imports ElleVel.Obredex.Satinalma
Imports ElleVel.Obredex.Enums

Public Class ISatinAlmaTests

    Public Sub New()
        TurkceKultur()
    End Sub

    <Fact>
    Public Sub Listeler()
        Dim talepler = ISatinAlma.SatinAlmaTalepleri()
        Assert.Equal(12, talepler.Rows.Count)
        Assert.DoesNotContain(talepler.Rows.Cast(Of DataRow), Function(r) CInt(r("id")) = 11)
        ' The list has 12 rows but no id 11, so the last row, at index 11, carries a different id.
        Assert.Equal("Talep Güncellendi", talepler.Rows(11)("name"))
        Dim durum = ISatinAlma.GetSatinAlmaDurum()
        ' The status list includes an all-statuses row under ID -1.
        Assert.Equal("Tümü", durum.Rows.Cast(Of DataRow).Single(Function(r) CInt(r("ID")) = -1)("NAME"))
        Dim kod = New ISatinAlma().GetSatinalmaKodTipi()
        Assert.Equal({"1-Hammadde", "2-Hizmet", "3-Sarf Malzeme"}, kod.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NAME"))))
        Assert.Equal(2, kod.Rows(1)("ID"))
        Assert.Equal("Talep Kapalı", New ISatinAlma().GetSatinalmaTalepKalan().Rows(1)("NAME"))
    End Sub

    <Fact>
    Public Sub ResimFormatKontrol_Uzanti()
        ' The extension check ignores case and accepts .jfif, but it needs the leading dot.
        Assert.True(ISatinAlma.ResimFormatKontrol(".JPG"))
        Assert.True(ISatinAlma.ResimFormatKontrol(".jfif"))
        Assert.False(ISatinAlma.ResimFormatKontrol("jpg"))
        Assert.False(ISatinAlma.ResimFormatKontrol(".gif"))
        Assert.Throws(Of NullReferenceException)(Function() ISatinAlma.ResimFormatKontrol(Nothing))
    End Sub

    <Fact>
    Public Sub GetAktiviteKayit_EkleVeGuncelleSql()
        Dim s As New ISatinAlma("K1", "Ali O'Neil")
        ' The insert overload takes the database name first. Quotes in the values are doubled, and
        ' the stored description is built from the user's name.
        Dim ekle = s.GetAktiviteKayit("FIRMA", 0, 4, 12, "C'01", "yok sayılır", "", SatinAlmaTalepleri.TalepOlusturuldu)
        Assert.StartsWith("INSERT INTO FIRMA..SATAKT(SATAKTTAR,", ekle)
        Assert.Contains("'0','12','C''01','TalepOlusturuldu'", ekle)
        Assert.Contains("'K1','Ali O''Neil Tarafından Oluşturuldu ...','','4')", ekle)

        ' The update overload takes no database name and writes into the company set on
        ' Islemler.SirketName.
        Islemler.SirketName = "SIRKET1"
        Dim guncelle = s.GetAktiviteKayit(9, 4, 12, "C01", "Fiyat yüksek", "İptal", SatinAlmaTalepleri.TalepRedEdildi)
        Assert.StartsWith("UPDATE SIRKET1..SATAKT", guncelle)
        Assert.Contains("SATAKTACIKLAMA='Fiyat yüksek'", guncelle)
        Assert.Contains("SATAKTNEDEN='İptal'", guncelle)
        ' The first argument becomes the row id in the WHERE clause.
        Assert.EndsWith("WHERE SATAKTID='9'", guncelle)
    End Sub

    <Fact>
    Public Sub Editorler_KodVeAdGosterir()
        Dim look As New SatinAlmaKodTip()
        look.EditValue = 2
        Assert.Equal("2-Hizmet", look.Text)
        ' Only NAME is visible in the lookup, and the code value 2 shows as "2-Hizmet".
        Assert.Equal({"NAME"}, look.Properties.Columns.Where(Function(c) c.Visible).Select(Function(c) c.FieldName))
        Assert.Equal(3, look.Properties.GetDataSourceRowCount())
        Assert.Equal("3-Sarf Malzeme", New SatinAlmaKodTipGrid().GetDisplayText(3))
        ' The remaining-request editor shows "Talep Oluştur" for 0, while row 1 of its list reads
        ' "Talep Kapalı".
        Assert.Equal("Talep Oluştur", New SatinAlmaKodTalepKalan().GetDisplayText(0))
    End Sub

End Class
