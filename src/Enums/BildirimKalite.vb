' Quality-control notification outcomes, numbered from 1, each carrying display text in a
' Description attribute.
Namespace Enums
Public Enum BildirimKalite
    <ComponentModel.Description("Kalite Kontrol Kabul")> KaliteKontrolKabul = 1
    <ComponentModel.Description("Kalite Kontrol Ret")> KaliteKontrolRet = 2
    <ComponentModel.Description("Kalite Kontrol SartliKabul")> KaliteKontrolSartliKabul = 3
End Enum
End Namespace
