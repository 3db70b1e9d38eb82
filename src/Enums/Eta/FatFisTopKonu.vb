' Assigns fixed integer codes in blocks. Codes 1 to 10 carry captions, four uncaptioned groups of
' ten follow from 11 to 50, then come 51 to 54, single codes 62, 63 and 65, captioned codes 80 to
' 96, and codes at 401 to 406 and in the 6400s. Every value is explicit, so member order never
' changes a value, and IrsFisTopKonu gives its shared members the same numbers.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum FatFisTopKonu
        ''' <summary>
        ''' Each amount member sits five above the member with the same index, so KalIndYuz3 is 3
        ''' and KalIndTut3 is 8.
        ''' </summary>
        <Description("Kalem İndirim Yüzdesi 1")> KalIndYuz1 = 1
        <Description("Kalem İndirim Yüzdesi 2")> KalIndYuz2 = 2
        <Description("Kalem İndirim Yüzdesi 3")> KalIndYuz3 = 3
        <Description("Kalem İndirim Yüzdesi 4")> KalIndYuz4 = 4
        <Description("Kalem İndirim Yüzdesi 5")> KalIndYuz5 = 5
        <Description("Kalem İndirim Tutarı 1")> KalIndTut1 = 6
        <Description("Kalem İndirim Tutarı 2")> KalIndTut2 = 7
        <Description("Kalem İndirim Tutarı 3")> KalIndTut3 = 8
        <Description("Kalem İndirim Tutarı 4")> KalIndTut4 = 9
        <Description("Kalem İndirim Tutarı 5")> KalIndTut5 = 10

        <Description("Kalem İndirim Tutarı 1")> SatInd1 = 11
        ''' <summary>
        ''' From here through KdvAltIla2 the members have no DescriptionAttribute, so a caption
        ''' lookup finds none.
        ''' </summary>
        SatInd2 = 12
        SatInd3 = 13
        SatInd4 = 14
        SatInd5 = 15
        SatInd6 = 16
        SatInd7 = 17
        SatInd8 = 18
        SatInd9 = 19
        SatInd10 = 20

        ''' <summary>
        ''' In each group of ten, index n has the value base plus n: SatMas7 is 20 + 7 = 27, and
        ''' GenInd7 is 37.
        ''' </summary>
        SatMas1 = 21
        SatMas2 = 22
        SatMas3 = 23
        SatMas4 = 24
        SatMas5 = 25
        SatMas6 = 26
        SatMas7 = 27
        SatMas8 = 28
        SatMas9 = 29
        SatMas10 = 30

        GenInd1 = 31
        GenInd2 = 32
        GenInd3 = 33
        GenInd4 = 34
        GenInd5 = 35
        GenInd6 = 36
        GenInd7 = 37
        GenInd8 = 38
        GenInd9 = 39
        GenInd10 = 40

        GenMas1 = 41
        GenMas2 = 42
        GenMas3 = 43
        GenMas4 = 44
        GenMas5 = 45
        GenMas6 = 46
        GenMas7 = 47
        GenMas8 = 48
        GenMas9 = 49
        GenMas10 = 50

        KdvAltInd1 = 51
        KdvAltInd2 = 52
        KdvAltIla1 = 53
        KdvAltIla2 = 54

        ''' <summary>
        ''' Values 55 to 61 and 64 are unassigned.
        ''' </summary>
        <Description("DIŞ TİCARET")> DisTicaret = 62
        <Description("İHRAÇ KAYITLI")> IhracKayit = 63
        Tevkifat = 65

        ''' <summary>
        ''' The caption index is the value minus 79, so AdrFatIl at 89 shows 10.
        ''' </summary>
        <Description("FATURA ADRES(1)")> AdrTipNo = 80
        <Description("FATURA ADRES(2)")> AdrYetkili = 81
        <Description("FATURA ADRES(3)")> AdrTelefon = 82
        <Description("FATURA ADRES(4)")> AdrFatYetkili = 83
        <Description("FATURA ADRES(5)")> AdrFatTelefon = 84
        <Description("FATURA ADRES(6)")> AdrFatAdres1 = 85
        <Description("FATURA ADRES(7)")> AdrFatAdres2 = 86
        <Description("FATURA ADRES(8)")> AdrFatAdres3 = 87
        <Description("FATURA ADRES(9)")> AdrFatUlke = 88
        <Description("FATURA ADRES(10)")> AdrFatIl = 89
        <Description("FATURA ADRES(11)")> AdrFatIlce = 90
        <Description("FATURA ADRES(12)")> AdrFatPosta = 91
        <Description("FATURA ADRES(13)")> AdrTasKod = 92
        <Description("FATURA ADRES(14)")> AdrTasYetkili = 93
        <Description("FATURA ADRES(15)")> AdrVerHesNo = 94
        <Description("FATURA ADRES(16)")> AdrTarih = 95
        <Description("FATURA ADRES(17)")> AdrTakipno = 96

        <Description("E-FATURA(1)")> BelgeIdNo = 401
        <Description("E-FATURA(2)")> EvrenselTanımNo = 402
        <Description("E-FATURA(3)")> ZarfDosyaNo = 403

        <Description("E-FATURA(4)")> BelgeProfili = 404
        <Description("E-FATURA(5)")> BelgeDurumu = 405
        ''' <summary>
        ''' This member shares its name with the BelgeDuzenlemesi enum in the same namespace, so it
        ''' is referenced through FatFisTopKonu.
        ''' </summary>
        <Description("E-FATURA(6)")> BelgeDuzenlemesi = 406

        ''' <summary>
        ''' The caption index is the value minus 6400, so TasUnvan 6417 shows 17 and TeslimEden 6753
        ''' shows 353. Values 6420 and 6756 have no member.
        ''' </summary>
        <Description("E-FATURA(17)")> TasUnvan = 6417
        <Description("E-FATURA(18)")> KimlikTip = 6418
        <Description("E-FATURA(19)")> TcKimlikNoTasiyici = 6419
        <Description("E-FATURA(21)")> SurucuAdi = 6421
        <Description("E-FATURA(22)")> SurucuSoyadi = 6422
        <Description("E-FATURA(23)")> TCKimlikNo = 6423
        <Description("E-FATURA(24)")> AracPlaka = 6424

        <Description("E-FATURA(353)")> TeslimEden = 6753
        <Description("E-FATURA(357)")> TasKod = 6757
        <Description("E-FATURA(358)")> SurucuKodu = 6758

        ''' <summary>
        ''' These two are listed out of numeric order, which has no effect because both values are
        ''' explicit.
        ''' </summary>
        <Description("E-FATURA(355)")> Eposta = 6755
        <Description("E-FATURA(354)")> EGonderimSekli = 6754
    End Enum

End Namespace
