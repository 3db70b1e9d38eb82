' Choices numbered 0 to 4, with zero (Yok) as the default. Yıllık and Aylık keep the dotless ı in
' their identifiers, so code must spell them exactly.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum DigerDonem
        <Description("0- Yok")> Yok = 0
        <Description("1- Yıllık")> Yıllık = 1
        <Description("2- Aylık")> Aylık = 2
        <Description("3- Günlük")> Gunluk = 3
        <Description("4- Saatlik")> Saatlik = 4
    End Enum

End Namespace
