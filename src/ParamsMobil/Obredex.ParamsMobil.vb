' Declares parameter keys for mobile settings, grouped by business area (bank, warehouse, goods
' receipt, invoice, dispatch note, quality, cash, order and stock). Each key carries a Turkish
' display label in a Description attribute. Controls adds nothing to ParamList except its own name
' in this namespace.
Imports System.ComponentModel

Namespace ParamsMobil
Public Class Controls
    Inherits ParamList

End Class
''' <summary>
''' Values restart at 1001 in every enum, so a key is identified by its enum type together with its
''' number rather than by the number alone.
''' </summary>
Public Class ParamKonu
    Public Enum Banka
        ''' <summary>
        ''' The Description text can be read through reflection or TypeDescriptor to show a label
        ''' for each key.
        ''' </summary>
        <Description("Banka Tediye Fiş Tipi")>
        KBankaTediyeFisTipi = 1001
        <Description("Banka Tahsilat Fiş Tipi")>
        KBankaTahsilatFisTipi = 1002
    End Enum
    Public Enum Depo
        <Description("Ana Depo Kodu")>
        KAnaDepoKodu = 1001
        <Description("Karşı Depo Kodu")>
        KKarsiDepoKodu = 1002
    End Enum
    Public Enum DepoMalKabul
        <Description("Kabul Depo Kodu")>
        KKabulDepoKodu = 1001
        <Description("Şartlı Kabul Depo Kodu")>
        KSartliKabulDepoKodu = 1002
        <Description("Red Depo Kodu")>
        KRedDepoKodu = 1003
    End Enum
    Public Enum Fatura
        <Description("Fatura Alış Fiş Tipi")>
        KFaturaAlisFisTipi = 1001
        <Description("Fatura Satış Fiş Tipi")>
        KFaturaSatisFisTipi = 1002
    End Enum
    Public Enum Irsaliye
        <Description("İrsaliye Alış Fiş Tipi")>
        KIrsaliyeAlisFisTipi = 1001
        <Description("İrsaliye Satış Fiş Tipi")>
        KIrsaliyeSatisFisTipi = 1002
    End Enum
    ''' <summary>
    ''' Kalite repeats the member names, values and labels of DepoMalKabul, but as a separate type,
    ''' so the two cannot be used in place of each other without a conversion.
    ''' </summary>
    Public Enum Kalite
        <Description("Kabul Depo Kodu")>
        KKabulDepoKodu = 1001
        <Description("Şartlı Kabul Depo Kodu")>
        KSartliKabulDepoKodu = 1002
        <Description("Red Depo Kodu")>
        KRedDepoKodu = 1003
    End Enum
    Public Enum Kasa
        <Description("Kasa Tediye Fiş Tipi")>
        KKasaTediyeFisTipi = 1001
        <Description("Kasa Tahsilat Fiş Tipi")>
        KKasaTahsilatFisTipi = 1002
    End Enum
    Public Enum Siparis
        <Description("Sipariş Alış Açma Fiş Tipi")>
        KSiparisAlisAcmaFisTipi = 1001
        <Description("Sipariş Satış Açma Fiş Tipi")>
        KSiparisSatisAcmaFisTipi = 1002
        <Description("Sipariş Alış Kapama Fiş Tipi")>
        KSiparisAlisKapamaFisTipi = 1003
        <Description("Sipariş Satış Kapama Fiş Tipi")>
        KSiparisSatisKapamaFisTipi = 1004
    End Enum
    Public Enum Stok
        <Description("Ürün Alış Fiş Tipi")>
        KUrunAlisFisTipi = 1001
        <Description("Ürün Satış Fiş Tipi")>
        KUrunSatisFisTipi = 1002
        <Description("Ürün Sayım Fiş Tipi")>
        KUrunSayimFisTipi = 1003
        <Description("Ürün Depo Transfer Fiş Tipi")>
        KUrunDepoTransferFisTipi = 1004
        ''' <summary>
        ''' After the four slip types, the last two Stok keys select price numbers rather than slip
        ''' types.
        ''' </summary>
        <Description("Alış Fiyat No")>
        KAlisFiyatNo = 1005
        <Description("Satış Fiyat No")>
        KSatisFiyatNo = 1006
    End Enum
End Class

End Namespace
