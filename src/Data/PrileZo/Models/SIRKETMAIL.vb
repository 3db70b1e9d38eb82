' Holds a second shared set of values shaped like the other module's, but stored apart from it, so
' setting one never changes the other.
Namespace Data.PrileZo.Models
Public Module SIRKETMAIL

    Public Property SIRKETKOD
    Public Property SIRKETUNVAN
    Public Property SIRKETDRES
    Public Property SIRKETEPOSTA
    Public Property SIRKETTEL
    Public Property SIRKETULKE
    Public Property SIRKETIL
    Public Property SIRKETILCE
    Public Property SIRKETEPOSTAUNVAN
    Public Property SIRKETEPOSTASIFRE
    ''' <summary>
    ''' This is untyped Object and keeps whatever was last assigned until it is set again.
    ''' </summary>
    Public Property SIRKETEPOSTAPORT
    Public Property SIRKETEPOSTAHOST
    Public Property SIRKETEPOSTASSL
    Public Property SIRKETFAXNO
    Public Property SIRKETVERDAIRE
    Public Property SIRKETVERNO
    Public Property SIRKETKONU
    Public Property SIRKETEPOSTAICERIK
    Public Property SIRKETWEBADRES

End Module
End Namespace
