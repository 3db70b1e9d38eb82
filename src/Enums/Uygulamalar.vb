' Application identifiers numbered 1 to 5, each with a caption. Zero names no member here, unlike
' Uygulama in the same namespace, where zero is a member.
Imports System.ComponentModel

Namespace Enums

    Public Enum Uygulamalar
        <Description("Obredex Tech ERP")> ObredexTechERP = 1
        <Description("Jalnenor Metal ERP")> JalnenorMetalERP = 2
        <Description("Yönetim Analizi")> YonetimAnalizi = 3
        <Description("Online Mutabakat")> OnlineMutabakat = 4
        <Description("Obredex Tech IK")> ObredexTechIK = 5
    End Enum

End Namespace
