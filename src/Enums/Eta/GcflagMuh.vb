' Numbered from 1, so an unset variable matches neither member.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum GcflagMuh

        <Description("1- Borç")>
        Borc = 1

        <Description("2- Alacak")>
        Alacak = 2

    End Enum

End Namespace
