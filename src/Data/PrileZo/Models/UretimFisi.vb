Namespace Data.PrileZo.Models
''' <summary>
''' Codes of the production slips.
''' </summary>
Public Class UretimFisi
    ''' <summary>
    ''' Source written on the stock vouchers of a production slip (STKFISKAYNAK / STKHARKAYNAK).
    ''' </summary>
    Public Enum Kaynak
        UretimIsEmri = Enums.Moduller.Uretim
    End Enum
End Class
End Namespace
