' Holds the fixed-asset permissions. Value 0 is the module entry, and 1 to 5 are add, delete,
' edit, print and view.
Imports System.ComponentModel

Namespace Yetki
Public Enum Demirbas
    <Description("Demirbaş Yönetimi")>
    DemirbasYonetimi = 0
    <Description("Demirbaş Ekle")>
    DemirbasEkle = 1
    <Description("Demirbaş Sil")>
    DemirbasSil = 2
    <Description("Demirbaş Düzenle")>
    DemirbasDuzenle = 3
    <Description("Demirbaş Yazdır")>
    DemirbasYazdir = 4
    ''' <summary>
    ''' The label is kept as written, so any text match must use this exact spelling.
    ''' </summary>
    <Description("Demirbaş Görüntele")>
    DemirbasGoruntule = 5
End Enum
End Namespace
