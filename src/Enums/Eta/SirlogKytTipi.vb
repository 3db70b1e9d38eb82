' Lists the record types card and slip; slip is 3 here but 2 in SirlogKonu, so never cast one enum
' to the other.
Imports System.ComponentModel

Namespace Enums.Eta
Public Enum SirlogKytTipi
    <Description("1- Kart")>
    Kart = 1
    <Description("3- Fiş")>
    Fis = 3
End Enum
End Namespace
