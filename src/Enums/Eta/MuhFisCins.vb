' Kinds numbered 1 to 3. The zero default names no member.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum MuhFisCins
        <Description("1- Mahsup")> Mahsup = 1
        <Description("2- Tahsil")> Tahsil = 2
        <Description("3- Tediye")> Tediye = 3
    End Enum

End Namespace
