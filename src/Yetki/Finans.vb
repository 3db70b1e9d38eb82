' Holds finance permissions: the module entry, single and bulk plan creation, the plan list, cash
' flow and budget.
Imports System.ComponentModel

Namespace Yetki
Public Enum Finans
    <Description("Finans Yönetimi")>
    FinansYonetimi = 0
    ''' <summary>
    ''' The member names at 1 and 2 end in the dotless ı, so references must match that spelling.
    ''' </summary>
    <Description("Yeni Finans Planı")>
    YeniFinansPlanı = 1
    <Description("Yeni Finans Planı Toplu")>
    YeniFinansPlanıToplu = 2
    <Description("Finans Plan Listesi")>
    FinansPlanListesi = 3
    <Description("Nakit Akışı")>
    NakitAkisi = 4
    <Description("Bütçe")>
    Butce = 5
End Enum
End Namespace
