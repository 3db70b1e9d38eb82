' Declares three enums. SenaryoTipi covers 0 to 4, and SenaryoTipiEFatura repeats those five names
' and values, then adds 5 to 9. So a SenaryoTipi value converts by number to the same-named
' SenaryoTipiEFatura member, while the reverse holds only up to 4.
Imports System.ComponentModel

Namespace Enums.Eta

	Public Enum SenaryoTipi
		<Description("0- Varsayılan")> Varsayilan = 0
		<Description("1- Temel Fatura")> TemelFatura = 1
		<Description("2- Ticari Fatura")> TicariFatura = 2
		<Description("3- Yolcu Beraber")> YolcuBeraber = 3
		<Description("4- İhracat")> Ihracat = 4
	End Enum

    Public Enum SenaryoTipiEFatura
        <Description("0- Varsayılan")> Varsayilan = 0
        <Description("1- Temel Fatura")> TemelFatura = 1
        <Description("2- Ticari Fatura")> TicariFatura = 2
        <Description("3- Yolcu Beraber")> YolcuBeraber = 3
        <Description("4- İhracat")> Ihracat = 4
        <Description("5- Özel Fatura")> OzelFatura = 5
        <Description("6- Kamu Fatura")> KamuFatura = 6
        <Description("7- Hal Tipi Fatura")> HalTipiFatura = 7
        <Description("8- Standart Kod Fatura")> StandartKodFatura = 8
        <Description("9- Enerji")> Enerji = 9
    End Enum

    ''' <summary>
    ''' Starts at 1, so zero names no member. Value 2 reuses the name TicariFatura but carries a
    ''' different caption from that member in the other two enums.
    ''' </summary>
    Public Enum SenaryoTipiEIrsaliye
        <Description("1- Temel İrsaliye")> TemelFatura = 1
        <Description("2- Hal Tipi İrsaliye")> TicariFatura = 2
    End Enum

End Namespace
