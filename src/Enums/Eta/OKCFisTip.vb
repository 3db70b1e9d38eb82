' Eleven kinds numbered 0 to 10 in order, each caption prefixed with its value, and Bos as the
' zero default. Captions keep underscores between words that the member names drop, so
' FaturaTahsilat at 9 shows Fatura_Tahsilat.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum OKCFisTip

        <Description("0- Boş")>
        Bos = 0

        <Description("1- E-Fatura")>
        EFatura = 1

        <Description("2- EFatura_İrsaliye")>
        EFaturaIrsaliye = 2

        <Description("3- EArsiv")>
        EArsiv = 3

        <Description("4- EArsiv_İrsaliye")>
        EArsivIrsaliye = 4

        <Description("5- Fatura")>
        Fatura = 5

        <Description("6- Avans")>
        Avans = 6

        <Description("7- Yemek_Fis")>
        YemekFis = 7

        <Description("8- Otopark")>
        Otopark = 8

        <Description("9- Fatura_Tahsilat")>
        FaturaTahsilat = 9

        <Description("10- Fatura_Tahsilat_Komisyonlu")>
        FaturaTahsilatKomisyonlu = 10

    End Enum

End Namespace
