' Zero/one flag whose captions repeat the value, so an unset variable is Hayir.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum BitFlag
        <Description("0- Hayır")> Hayir = 0
        <Description("1- Evet")> Evet = 1
    End Enum

End Namespace
