' Names the three kinds of related stock code: identical, similar and alternative.
Imports System.ComponentModel

Namespace Enums.Eta
Public Enum StokDetayTip
    <Description("1- Özdeş Kod")>
    OzdesKod = 1
    <Description("2- Benzer Kod")>
    BenzerKod = 2
    ''' <summary>
    ''' The stored value is 100, although the label starts with 3.
    ''' </summary>
    <Description("3- Alternatif Kod")>
    AlternatifKod = 100
End Enum
End Namespace
