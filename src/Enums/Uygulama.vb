Namespace Enums

    ''' <summary>
    ''' Zero, the default, is Obredex, and the others count up from 1.
    ''' </summary>
    Public Enum Uygulama
        Obredex = 0
        Eta = 1
        Netsis = 2
        Logo = 3
    End Enum

End Namespace
