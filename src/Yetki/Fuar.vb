' Holds the trade-fair permissions, a general entry and the meeting list.
Imports System.ComponentModel

Namespace Yetki
Public Enum Fuar

    <Description("Fuar")>
    Fuar = 0
    <Description("Fuar Görüşme Listesi")>
    FuarGorusmeListesi = 1

End Enum
End Namespace
