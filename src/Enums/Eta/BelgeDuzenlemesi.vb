' Two values starting at zero, and each caption opens with its number.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum BelgeDuzenlemesi

        <Description("0- Asıl Belge")>
        AsilBelge = 0

        <Description("1- Suret Belge")>
        SuretBelge = 1

    End Enum

End Namespace
