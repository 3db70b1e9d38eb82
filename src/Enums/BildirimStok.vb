' Stock-card creation and deletion notifications, numbered from 1, with Description display text.
Namespace Enums
Public Enum BildirimStok
    <ComponentModel.Description("Stok Kartı Oluşturuldu")> StokKartiOlusturuldu = 1
    <ComponentModel.Description("Stok Kartı Silindi")> StokKartiSilindi = 2
End Enum
End Namespace
