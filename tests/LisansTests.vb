Imports ElleVel.Obredex

Public Class LisansTests

    <Fact>
    Public Sub ModulKontrol_HerZamanFalse()
        Dim tumu As New Lisans.Config
        ' Every Boolean property of the config is switched on, yet ModulKontrol still returns
        ' False, just as it does for a default config.
        For Each p In GetType(Lisans.Config).GetProperties().Where(Function(x) x.PropertyType Is GetType(Boolean))
            p.SetValue(tumu, True)
        Next
        Assert.False(New Lisans().ModulKontrol(tumu))
        Assert.False(New Lisans().ModulKontrol(New Lisans.Config))
    End Sub

End Class
