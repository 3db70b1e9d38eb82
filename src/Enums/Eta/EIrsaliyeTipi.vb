' Four kinds numbered 0 to 3. Diger is 3 here but 5 in EFaturaTipi, so a value cannot be cast
' between the two enums by number.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum EIrsaliyeTipi
        <Description("0- Normal")> Normal = 0
        <Description("1- E-İrsaliye")> EIrsaliye = 1
        <Description("2- E-Arşiv")> EArsiv = 2
        <Description("3- Diğer")> Diger = 3
    End Enum

End Namespace
