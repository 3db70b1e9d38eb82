' Four kinds numbered 0 to 3 without gaps, each caption opening with its value. SirketKurum is the
' zero default.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum MusteriTipi

        <Description("0- Şirket/Kurum")>
        SirketKurum = 0

        <Description("1- Şahıs Firması")>
        SahisFirmasi = 1

        <Description("2- Nihai Tüketici")>
        NihaiTuketici = 2

        <Description("3- Yurtdışı")>
        Yurtdisi = 3

    End Enum

End Namespace
