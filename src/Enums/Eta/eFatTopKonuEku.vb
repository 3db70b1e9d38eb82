' Gives integer codes to the numbered fields of order (Sip) and offer (Tek) documents, with
' Description labels naming the field's place where one is set. SipFisTopKonu and TekFisTopKonu
' use the same value for each same-named slot, so a number read under one means the same slot
' under the other. SipHarTopKonu and TekHarTopKonu share values 1 to 3. All values are set
' explicitly and leave gaps, so a new member needs an unused number.
Imports System.ComponentModel

Namespace Enums.Eta
''' <summary>
''' Codes fall into runs of five or ten numbered slots (1-54), a few single codes (62, 63, 65), the
''' address block 80-91 and the 6400-range block. Nothing uses 55-61, 64 or 66-79.
''' </summary>
Public Enum SipFisTopKonu
    ''' <summary>
    ''' In each run, slot n of a group has value base plus n. For example, KalIndYuz3 is 3 and
    ''' KalIndTut3 is 5 + 3 = 8.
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

    ''' <summary>
    ''' SatInd and SatMas have ten slots each, at 11-20 and 21-30.
    ''' </summary>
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
    ''' GenInd and GenMas follow at 31-40 and 41-50, also ten slots each.
    ''' </summary>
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

    ''' <summary>
    ''' Only two slots per group here, 51-54, ending the numbered runs.
    ''' </summary>
    KdvAltInd1 = 51
    KdvAltInd2 = 52
    KdvAltIla1 = 53
    KdvAltIla2 = 54

    <Description("DIŞ TİCARET")>
    DisTicaret = 62
    <Description("İHRAÇ KAYITLI")>
    IhracKayit = 63

    Tevkifat = 65

    ''' <summary>
    ''' Each address label number plus 79 gives the value. For example, FATURA ADRES(12) is 79 + 12
    ''' = 91.
    ''' </summary>
    <Description("FATURA ADRES(1)")>
    AdrTipNo = 80
    <Description("FATURA ADRES(2)")>
    AdrYetkili = 81
    <Description("FATURA ADRES(3)")>
    AdrTelefon = 82
    <Description("FATURA ADRES(4)")>
    AdrFatYetkili = 83
    <Description("FATURA ADRES(5)")>
    AdrFatTelefon = 84
    <Description("FATURA ADRES(6)")>
    AdrFatAdres1 = 85
    <Description("FATURA ADRES(7)")>
    AdrFatAdres2 = 86
    <Description("FATURA ADRES(8)")>
    AdrFatAdres3 = 87
    <Description("FATURA ADRES(9)")>
    AdrFatUlke = 88
    <Description("FATURA ADRES(10)")>
    AdrFatIl = 89
    <Description("FATURA ADRES(11)")>
    AdrFatIlce = 90
    <Description("FATURA ADRES(12)")>
    AdrFatPosta = 91

    ''' <summary>
    ''' Each value is 6400 plus the number in its label. Sipariş(17) is 6417, and Sipariş(353) is
    ''' 6400 + 353 = 6753.
    ''' </summary>
    <Description("Sipariş(17)")>
    TasUnvan = 6417
    <Description("Sipariş(18)")>
    KimlikTip = 6418
    <Description("Sipariş(19)")>
    TcKimlikNoTasiyici = 6419
    <Description("Sipariş(21)")>
    SurucuAdi = 6421
    <Description("Sipariş(22)")>
    SurucuSoyadi = 6422
    ''' <summary>
    ''' The same-valued member in TekFisTopKonu is named TCKimlikNoSofor, so matching these enums by
    ''' name fails here but matching by value works.
    ''' </summary>
    <Description("Sipariş(23)")>
    TCKimlikNo = 6423
    <Description("Sipariş(24)")>
    AracPlaka = 6424
    <Description("Sipariş(353)")>
    TeslimEden = 6753
    <Description("Sipariş(357)")>
    TasKod = 6757
    <Description("Sipariş(358)")>
    SurucuKodu = 6758
    <Description("Sipariş(359)")>
    Kapora = 6759

End Enum
''' <summary>
''' Labels number the item fields 1 to 5, and each label number equals the value.
''' </summary>
Public Enum SipHarTopKonu
    <Description("Sipariş(1)")>
    AmbalajTuru = 1
    <Description("Sipariş(2)")>
    AmbalajAdedi = 2
    <Description("Siparis(3)")>
    StkOzellik = 3
    <Description("Siparis(4)")>
    IlkNumuneOnay = 4
    ''' <summary>
    ''' TekHarTopKonu has no member for 4 or 5, so these two values have no offer counterpart.
    ''' </summary>
    <Description("Siparis(5)")>
    Marka = 5
End Enum


''' <summary>
''' Mirrors SipFisTopKonu value for value, and its labels read Teklif(n) instead of Sipariş(n).
''' </summary>
Public Enum TekFisTopKonu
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

    <Description("DIŞ TİCARET")>
    DisTicaret = 62
    <Description("İHRAÇ KAYITLI")>
    IhracKayit = 63

    Tevkifat = 65

    <Description("FATURA ADRES(1)")>
    AdrTipNo = 80
    <Description("FATURA ADRES(2)")>
    AdrYetkili = 81
    <Description("FATURA ADRES(3)")>
    AdrTelefon = 82
    <Description("FATURA ADRES(4)")>
    AdrFatYetkili = 83
    <Description("FATURA ADRES(5)")>
    AdrFatTelefon = 84
    <Description("FATURA ADRES(6)")>
    AdrFatAdres1 = 85
    <Description("FATURA ADRES(7)")>
    AdrFatAdres2 = 86
    <Description("FATURA ADRES(8)")>
    AdrFatAdres3 = 87
    <Description("FATURA ADRES(9)")>
    AdrFatUlke = 88
    <Description("FATURA ADRES(10)")>
    AdrFatIl = 89
    <Description("FATURA ADRES(11)")>
    AdrFatIlce = 90
    <Description("FATURA ADRES(12)")>
    AdrFatPosta = 91

    <Description("Teklif(17)")>
    TasUnvan = 6417
    <Description("Teklif(18)")>
    KimlikTip = 6418
    ''' <summary>
    ''' Spelled TCKimlikNoTasiyici here but TcKimlikNoTasiyici in SipFisTopKonu, so a name lookup
    ''' that is case sensitive misses it.
    ''' </summary>
    <Description("Teklif(19)")>
    TCKimlikNoTasiyici = 6419
    <Description("Teklif(21)")>
    SurucuAdi = 6421
    <Description("Teklif(22)")>
    SurucuSoyadi = 6422
    <Description("Teklif(23)")>
    TCKimlikNoSofor = 6423
    <Description("Teklif(24)")>
    AracPlaka = 6424
    <Description("Teklif(353)")>
    TeslimEden = 6753
    <Description("Teklif(357)")>
    TasKod = 6757
    <Description("Teklif(358)")>
    SurucuKodu = 6758
    <Description("Teklif(359)")>
    Kapora = 6759

End Enum
''' <summary>
''' Covers only values 1 to 3 of SipHarTopKonu.
''' </summary>
Public Enum TekHarTopKonu
    <Description("Teklif(1)")>
    AmbalajTuru = 1
    <Description("Teklif(2)")>
    AmbalajAdedi = 2
    <Description("Teklif(3)")>
    StkOzellik = 3

End Enum
End Namespace
