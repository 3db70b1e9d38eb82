' Three states numbered 0 to 2, with the value leading each caption. The zero default is Kapali.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum CalFlag
        <Description("0- Kapalı")> Kapali = 0
        <Description("1- Açık")> Acik = 1
        <Description("2- Sor")> Sor = 2
    End Enum

End Namespace
