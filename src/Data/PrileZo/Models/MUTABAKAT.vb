' Keeps one shared set of values: module members are implicitly Shared, so every caller reads and
' writes the same copy.
Namespace Data.PrileZo.Models
Public Module Mutabakat
    Public Property FIRMAKOD
    Public Property FIRMAUNVAN
    Public Property FIRMADRES
    Public Property FIRMAEPOSTA
    Public Property FIRMATEL
    Public Property FIRMAULKE
    Public Property FIRMAIL
    Public Property FIRMAILCE
    Public Property FIRMAEPOSTAUNVAN
    Public Property FIRMAEPOSTASIFRE
    ''' <summary>
    ''' With no As clause this is Object, so any value is accepted and readers must convert it.
    ''' </summary>
    Public Property FIRMAEPOSTAPORT
    Public Property FIRMAEPOSTAHOST
    Public Property FIRMAEPOSTASSL
    Public Property FIRMAFAXNO
    Public Property FIRMAVERDAIRE
    Public Property FIRMAVERNO
    Public Property FIRMAKONU
    Public Property FIRMAICERIK
    Public Property FIRMAWEBADRES
End Module
End Namespace
