Imports ElleVel.Obredex.Editors
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Public Class HaneBoyTests

    Public Sub New()
        ' Every expected text here assumes the culture TurkceKultur sets, with a comma for
        ' decimals and a period for thousands, as "1.234,50" shows.
        TurkceKultur()
    End Sub

    <Fact>
    Public Sub HaneBoy_BicimGosterimVeMaskeye()
        Dim hesap As New HaneBoy("n2", HaneBoy.ButtonType.Calculate)
        Assert.Equal("1.234,50", hesap.GetDisplayText(1234.5D))
        ' Group separators are removed before comparing, so the check holds whether or not the
        ' edit text groups thousands.
        Assert.Equal("1234,50", hesap.GetEditText(1234.5D).Replace(".", ""))
        Assert.Equal("n2", hesap.MaskSettings.Get("mask"))
        Assert.Equal(ButtonPredefines.Glyph, hesap.Buttons.Single().Kind)
        ' Normal leaves no button at all.
        Assert.Empty(New HaneBoy("n3", HaneBoy.ButtonType.Normal).Buttons)
    End Sub

    <Fact>
    Public Sub Column_DugmeliEditoreBicimVerir()
        Dim editor As New RepositoryItemButtonEdit
        HaneBoy.Column(editor, "n3")
        Assert.Equal("1,500", editor.GetDisplayText(1.5D))
        ' The editor is named CalcEditN2 even though the format passed is n3.
        Assert.Equal("CalcEditN2", editor.Name)
        Assert.Single(editor.Buttons)
    End Sub

    <Fact>
    Public Sub CalcEdit_BicimMaskeVeHassasiyet()
        Dim ce As New CalcEdit
        HaneBoy.CalcEdit(ce, "n4")
        Assert.Equal("0,0000", ce.Text)
        ' Precision comes from the digits after the lowercase n, so "n4" gives 4.
        Assert.Equal(4, ce.Properties.Precision)
        Assert.Equal("n4", ce.Properties.Mask.EditMask)
        ce.Value = 2.5D
        Assert.Equal("2,5000", ce.Text)
        ' Only a lowercase n is stripped, so "N2" leaves the precision as it was.
        Dim ce2 As New CalcEdit
        HaneBoy.CalcEdit(ce2, "N1")
        Assert.Equal(2, ce2.Properties.Precision)
        ' The mask "N1" is still applied as given, so the text shows one decimal.
        Assert.Equal("0,0", ce2.Text)
        ' An editor that already holds a value shows it in the new format.
        Dim ce3 As New CalcEdit With {.Value = 5D}
        HaneBoy.CalcEdit(ce3, "n2")
        Assert.Equal("5,00", ce3.Text)
    End Sub

End Class
