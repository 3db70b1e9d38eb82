' Gives every member it shares with FatFisTopKonu the same integer code, but lacks the 401 to 406
' block. Captions differ: only GenInd1 to GenInd10 and the members from 62 on carry them, and the
' 6400-range captions use an E-IRSALIYE prefix. The separate two-member IrsHarTopKonu enum is
' declared alongside.
Imports System.ComponentModel

Namespace Enums.Eta

    Public Enum IrsFisTopKonu

        ''' <summary>
        ''' Members 1 to 30 have no caption. Each group adds its index to the group base, so SatInd4
        ''' is 14.
        ''' </summary>
        KalIndYuz1 = 1
        KalIndYuz2 = 2
        KalIndYuz3 = 3
        KalIndYuz4 = 4
        KalIndYuz5 = 5

        KalIndTut1 = 6
        KalIndTut2 = 7
        KalIndTut3 = 8
        KalIndTut4 = 9
        KalIndTut5 = 10

        SatInd1 = 11
        SatInd2 = 12
        SatInd3 = 13
        SatInd4 = 14
        SatInd5 = 15
        SatInd6 = 16
        SatInd7 = 17
        SatInd8 = 18
        SatInd9 = 19
        SatInd10 = 20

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

        ''' <summary>
        ''' The caption index is the value minus 30, so GenInd6 is 36.
        ''' </summary>
        <Description("Genel İndirim 1")> GenInd1 = 31
        <Description("Genel İndirim 2")> GenInd2 = 32
        <Description("Genel İndirim 3")> GenInd3 = 33
        <Description("Genel İndirim 4")> GenInd4 = 34
        <Description("Genel İndirim 5")> GenInd5 = 35
        <Description("Genel İndirim 6")> GenInd6 = 36
        <Description("Genel İndirim 7")> GenInd7 = 37
        <Description("Genel İndirim 8")> GenInd8 = 38
        <Description("Genel İndirim 9")> GenInd9 = 39
        <Description("Genel İndirim 10")> GenInd10 = 40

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
        ''' Values 55 to 61 and 64 stay unassigned, as in FatFisTopKonu.
        ''' </summary>
        <Description("DIŞ TİCARET")> DisTicaret = 62
        <Description("İHRAÇ KAYITLI")> IhracKayit = 63
        Tevkifat = 65
        ''' <summary>
        ''' The caption index is the value minus 79, so AdrTakipno at 96 shows 17.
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
        'Taşıyıcı Firma Bilgileri
        <Description("E-IRSALIYE(17)")> TasUnvan = 6417
        ''' <summary>
        ''' The caption index is the value minus 6400, and 6420 has no member.
        ''' </summary>
        <Description("E-IRSALIYE(18)")> KimlikTip = 6418
        <Description("E-IRSALIYE(19)")> TcKimlikNoTasiyici = 6419
        <Description("E-IRSALIYE(21)")> SurucuAdi = 6421
        <Description("E-IRSALIYE(22)")> SurucuSoyadi = 6422
        <Description("E-IRSALIYE(23)")> TCKimlikNo = 6423
        <Description("E-IRSALIYE(24)")> AracPlaka = 6424
        ''' <summary>
        ''' By the same rule these members show 353, 357 and 358. Value 6756 is unassigned.
        ''' </summary>
        <Description("E-IRSALIYE(353)")> TeslimEden = 6753
        <Description("E-IRSALIYE(357)")> TasKod = 6757
        <Description("E-IRSALIYE(358)")> SurucuKodu = 6758
        ' E-Fatura E-Posta
        <Description("E-IRSALIYE(355)")> Eposta = 6755
        <Description("E-IRSALIYE(354)")> EGonderimSekli = 6754
    End Enum

    ''' <summary>
    ''' Numbered from 1 on its own, so its values overlap KalIndYuz1 and KalIndYuz2. An integer
    ''' alone does not tell which enum it came from.
    ''' </summary>
    Public Enum IrsHarTopKonu
        <Description("İrsaliye(1)")> AmbalajTuru = 1
        <Description("İrsaliye(2)")> AmbalajAdedi = 2
    End Enum

End Namespace
