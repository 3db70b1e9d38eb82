' Holds business-intelligence permissions: the module entry at 0 and reports at 1.
Imports System.ComponentModel

Namespace Yetki
Public Enum IsZekasi
    <Description("İş Zekası")>
    IsZekasi = 0
    <Description("İş Zekası Rapor")>
    IsZekasiRapor = 1
End Enum
End Namespace
