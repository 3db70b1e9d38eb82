' Follows BitFlag's 0 and 1 and adds a third value, 2. Captions repeat the number.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum DovizliBelge
        <Description("0- Hayır")> Hayir = 0
        <Description("1- Evet")> Evet = 1
        <Description("2- Döviz Gösterimli")> DovizGosterimli = 2
    End Enum

End Namespace
