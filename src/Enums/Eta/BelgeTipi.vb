' Eight kinds numbered 0 to 7 without gaps. Each caption begins with its numeric value, and an
' unset variable holds Satis.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum BelgeTipi
        <Description("0- SATIŞ")> Satis = 0
        <Description("1- İADE")> Iade = 1
        <Description("2- TEVKİFAT")> Tevkifat = 2
        <Description("3- İSTİSNA")> Istisna = 3
        <Description("4- ÖZEL MATRAH")> OzelMatrah = 4
        <Description("5- İHRAÇ KAYITLI")> IhracKayitli = 5
        <Description("6- SGK")> SGK = 6
        <Description("7- KAMU")> Kamu = 7
    End Enum

End Namespace
