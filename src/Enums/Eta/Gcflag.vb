' Two values numbered 1 and 2, so the zero default names no member.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum Gcflag
        <Description("1- Alış")> Alis = 1
        <Description("2- Satış")> Satis = 2
    End Enum

End Namespace
