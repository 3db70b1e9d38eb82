' Numbers the slip kinds: sales and purchase invoices, waybills, orders, and incoming and outgoing
' warehouse transfers.
Namespace Enums.Netsis
Public Enum FisTipi
    SatisFaturasi = 1
    AlisFaturasi = 2
    SatisIrsaliye = 3
    AlisIrsaliye = 4
    ''' <summary>
    ''' No member has value 5, so the numbering jumps from 4 to 6.
    ''' </summary>
    AlisSiparis = 6
    SatisSiparis = 7
    GirisDepoTransfer = 8
    CikisDepoTransfer = 9

End Enum
End Namespace
