' Purchasing notification types, ordered from request creation through quote handling and ordering
' to delivery, each with display text in its Description attribute.
Namespace Enums
Public Enum BildirimSatinalma
    ''' <summary>
    ''' Numbering starts at 0 here, unlike the stock and quality enums, so an unassigned
    ''' BildirimSatinalma value equals TalepOlusturuldu.
    ''' </summary>
    <ComponentModel.Description("Talep Oluşturuldu")> TalepOlusturuldu = 0
    <ComponentModel.Description("Talep Onaylandi")> TalepOnaylandi = 1
    <ComponentModel.Description("Talep Red Edildi")> TalepRedEdildi = 2
    <ComponentModel.Description("Teklif Hazırlandı")> TeklifHazirlandi = 3
    <ComponentModel.Description("Teklif Fiyat Alındı")> TeklifFiyatAlindi = 4
    <ComponentModel.Description("Teklif Onay Bekliyor")> TeklifOnayBekliyor = 5
    <ComponentModel.Description("Teklif Onayladı")> TeklifOnaylandi = 6
    <ComponentModel.Description("Teklif Red Edildi")> TeklifRedEdildi = 7
    <ComponentModel.Description("Sipariş Verildi")> SiparisVerildi = 8
    <ComponentModel.Description("Teslim Alındı")> TeslimAlindi = 9
    <ComponentModel.Description("Talep İptal Edildi")> TalepIptal = 10
    <ComponentModel.Description("Talep Durumu Güncellendi")> TalepDurumuGuncellendi = 11
End Enum
End Namespace
