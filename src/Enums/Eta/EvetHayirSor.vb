' Three-way choice numbered 0 to 2, whose first two values match BitFlag's.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum EvetHayirSor

        <Description("0- Hayır")>
        Hayir = 0

        <Description("1- Evet")>
        Evet = 1

        <Description("2- Sor")>
        Sor = 2

    End Enum

End Namespace
