' Classifies purchase codes as raw material (1), service (2) or consumable (3).
Imports System.ComponentModel

Namespace Satinalma
Public Enum SatinalmaKodTipi
    <Description("1-Hammadde")>
    Hammadde = 1
    <Description("2-Hizmet")>
    Hizmet = 2
    <Description("3-Sarf Malzeme")>
    SarfMalzeme = 3
End Enum
End Namespace
