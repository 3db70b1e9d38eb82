' Seven kinds numbered 0 to 6 without gaps, each caption prefixed by its value. Normal is the zero
' default, and EArsivPortal comes last at 6, after Diger.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum EFaturaTipi
        <Description("0- Normal")> Normal = 0
        <Description("1- E-Fatura")> EFatura = 1
        <Description("2- E-Arşiv")> EArsiv = 2
        <Description("3- OKC Fişi")> OKCFisi = 3
        <Description("4- E-Mustahsil")> EMustahsil = 4
        <Description("5- Diğer")> Diger = 5
        <Description("6- E-Arşiv Portal")> EArsivPortal = 6
    End Enum

End Namespace
