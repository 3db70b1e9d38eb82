' Three kinds numbered 0 to 2. Zero (Yok) is the default.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum GonderiSekliTipi
        <Description("0- Yok")> Yok = 0
        <Description("1- Kağıt")> Kagit = 1
        <Description("2- Elektronik")> Elektronik = 2
    End Enum

End Namespace
