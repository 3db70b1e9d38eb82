' Flag numbered 1 and 2, so the zero default names no member.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum AkFlag
        <Description("1- Açık")> Acik = 1
        <Description("2- Kapalı")> Kapali = 2
    End Enum

End Namespace
