Namespace ParamsMobil
    ''' <summary>
    ''' Mobile app defaults. Numeric settings start at 0 and warehouse codes start empty until they
    ''' are assigned.
    ''' </summary>
    Public Class ParamList
        ''' <summary>
        ''' Each setting is a plain read-write auto-property, so its initializer only gives a new
        ''' instance its starting value; nothing here checks ranges, so negative or unexpected
        ''' integers are stored as assigned.
        ''' </summary>
        Public Property KUrunAlisFisTipi As Integer = 0
        Public Property KUrunSatisFisTipi As Integer = 0
        Public Property KUrunSayimFisTipi As Integer = 0
        Public Property KUrunDepoTransferFisTipi As Integer = 0
        ''' <summary>
        ''' These two price-number settings share the Integer type and the 0 start of the slip-type
        ''' settings around them.
        ''' </summary>
        Public Property KUrunAlisFiyatNo As Integer = 0
        Public Property KUrunSatisFiyatNo As Integer = 0
        Public Property KFaturaAlisFisTipi As Integer = 0
        Public Property KFaturaSatisFisTipi As Integer = 0
        Public Property KIrsaliyeAlisFisTipi As Integer = 0
        Public Property KIrsaliyeSatisFisTipi As Integer = 0
        Public Property KSiparisAlisAcmaFisTipi As Integer = 0
        Public Property KSiparisSatisAcmaFisTipi As Integer = 0
        Public Property KSiparisAlisKapamaFisTipi As Integer = 0
        Public Property KSiparisSatisKapamaFisTipi As Integer = 0
        Public Property KKasaTediyeFisTipi As Integer = 0
        Public Property KKasaTahsilatFisTipi As Integer = 0
        Public Property KBankaTediyeFisTipi As Integer = 0
        Public Property KBankaTahsilatFisTipi As Integer = 0
        ''' <summary>
        ''' Warehouse codes are strings, unlike the integer slip types and price numbers above.
        ''' </summary>
        Public Property KDepoAnaDepoKodu As String = ""
        ''' <summary>
        ''' Being String, a code keeps leading zeros or letters as assigned; an empty string and
        ''' Nothing are different values here.
        ''' </summary>
        Public Property KDepoKarsiDepoKodu As String = ""
        Public Property KMalKabulKabulDepoKodu As String = ""
        Public Property KMalKabulSartliKabulDepoKodu As String = ""
        Public Property KMalKabulRedDepoKodu As String = ""
        Public Property KKaliteKabulDepoKodu As String = ""
        Public Property KKaliteSartliKabulDepoKodu As String = ""
        Public Property KKaliteRedDepoKodu As String = ""
        ''' <summary>
        ''' Uygulama stands apart from the warehouse codes as an Integer, again with no check on
        ''' assigned values.
        ''' </summary>
        Public Property Uygulama As Integer = 0

    End Class
End Namespace
