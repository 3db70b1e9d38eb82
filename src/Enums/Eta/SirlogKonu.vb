' Lists the two subjects, card (1) and slip (2), each with a numbered display label.
Imports System.ComponentModel

Namespace Enums.Eta
Public Enum SirlogKonu
    <Description("1- Kart")>
    Kart = 1
    <Description("2- Fiş")>
    Fis = 2
End Enum
End Namespace
