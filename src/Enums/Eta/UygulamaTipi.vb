' Tells which e-document application applies, from none (0) through e-invoice, e-waybill, both
' together, and e-Mühtahsil (4).
Imports System.ComponentModel

Namespace Enums.Eta
Public Enum UygulamaTipi
    <Description("0- Hayır")>
    Hayir = 0
    <Description("1- e-Fatura")>
    eFatura = 1
    <Description("2- e-İrsaliye")>
    eIrsaliye = 2
    ''' <summary>
    ''' Value 3 is its own member, so code meaning "both" must check for 3 as well as for 1 and 2.
    ''' </summary>
    <Description("3- e-Fatura ve e-İrsaliye")>
    eFateIrs = 3
    <Description("4- e-Mühtahsil")>
    eMuhtahsil = 4
End Enum
End Namespace
