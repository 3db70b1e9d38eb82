Namespace Enums.Eta

    ''' <summary>
    ''' There are no captions here, and zero, the default, is GibToObredex.
    ''' </summary>
    Public Enum BirimTip
        GibToObredex = 0
        ObredexToGib = 1
    End Enum

End Namespace
