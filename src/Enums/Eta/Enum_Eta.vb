' Two classes hold nested enums, one per module. In OzKodKonu a member's number picks a code slot
' in that module; in BaslitanKonu it picks a heading group. Each DescriptionAttribute
' (System.ComponentModel) holds the member's Turkish display label, which can be read by
' reflection on the enum field. An integer converts to a member by number, so renumbering changes
' which member an existing integer maps to, while renaming keeps the number.
Namespace Enums.Eta
    ''' <summary>
    ''' Has no members of its own. It groups the enums so the same module names (Stok, Cari, Kasa
    ''' and others) can also appear in BaslitanKonu as separate types, told apart by the class
    ''' prefix. Most enums here use one layout: 1 to 5 for card codes, 6 to 8 for slip codes and 9
    ''' for HarOzKod. Fatura, Siparis, Irsaliye, Teklif, ObredexTeklif and TeklifServis leave 4 to 8
    ''' unused.
    ''' </summary>
    Public Class OzKodKonu
        ''' <summary>
        ''' Card codes take 1 to 5, slip codes 6 to 8 and HarOzKod 9. Stok goes past 9 with
        ''' BolumKodu, ReyKodu and RafKodu at 10 to 12, so iterating Stok gives twelve members where
        ''' Banka gives nine.
        ''' </summary>
        Public Enum Stok
            <ComponentModel.Description("Ürün Kartı Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Ürün Kartı Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Ürün Kartı Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Ürün Kartı Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Ürün Kartı Özel Kod 5")> OzKod5 = 5
            ' ----------------------------------------------------------------------
            <ComponentModel.Description("Ürün Fişi Özel Kod 1")> FisOzKod1 = 6
            ''' <summary>
            ''' The slip block starts at 6, not 1. FisOzKod1 is 6 here, but the same name is 1 in
            ''' Fatura and Siparis, so compare numbers only within one enum.
            ''' </summary>
            <ComponentModel.Description("Ürün Fişi Özel Kod 2")> FisOzKod2 = 7
            <ComponentModel.Description("Ürün Fişi Özel Kod 3")> FisOzKod3 = 8
            ''' <summary>
            ''' HarOzKod is 9 wherever it appears in this class, but 9 is not kept for it alone: in
            ''' Uretim 9 is RotaOzKod4, and in Depo it is PartiOzKod4.
            ''' </summary>
            <ComponentModel.Description("Ürün Hareket Özel Kod")> HarOzKod = 9
            ' ----------------------------------------------------------------------
            <ComponentModel.Description("Bölüm")> BolumKodu = 10
            <ComponentModel.Description("Reyon")> ReyKodu = 11
            <ComponentModel.Description("Raf")> RafKodu = 12
        End Enum
        '----------------------------------------------------------------------
        Public Enum Banka
            ''' <summary>
            ''' Same nine-slot layout as Stok, without the 10 to 12 members: account codes 1 to 5,
            ''' slip codes 6 to 8, HarOzKod 9.
            ''' </summary>
            <ComponentModel.Description("Banka Hesabı Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Banka Hesabı Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Banka Hesabı Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Banka Hesabı Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Banka Hesabı Özel Kod 5")> OzKod5 = 5
            ' ----------------------------------------------------------------------
            <ComponentModel.Description("Banka Fişi Özel Kod 1")> FisOzKod1 = 6
            <ComponentModel.Description("Banka Fişi Özel Kod 2")> FisOzKod2 = 7
            <ComponentModel.Description("Banka Fişi Özel Kod 3")> FisOzKod3 = 8
            <ComponentModel.Description("Banka Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum CekSenet
            ''' <summary>
            ''' Nine-slot layout: card codes 1 to 5, slip codes 6 to 8, HarOzKod 9.
            ''' </summary>
            <ComponentModel.Description("Çek/Senet Kartı Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Çek/Senet Kartı Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Çek/Senet Kartı Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Çek/Senet Kartı Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Çek/Senet Kartı Özel Kod 5")> OzKod5 = 5
            ' ----------------------------------------------------------------------
            <ComponentModel.Description("Çek/Senet Fişi Özel Kod 1")> FisOzKod1 = 6
            <ComponentModel.Description("Çek/Senet Fişi Özel Kod 2")> FisOzKod2 = 7
            <ComponentModel.Description("Çek/Senet Fişi Özel Kod 3")> FisOzKod3 = 8
            <ComponentModel.Description("Çek/Senet Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum Fatura
            ''' <summary>
            ''' Only slip codes exist here, and they start at 1, not 6 as in Stok, Banka or Cari. A
            ''' number taken from one of those enums lands on a different member when read as
            ''' Fatura; 6, for example, gives a Fatura value with no named member.
            ''' </summary>
            <ComponentModel.Description("Fatura Özel Kod 1")> FisOzKod1 = 1
            <ComponentModel.Description("Fatura Özel Kod 2")> FisOzKod2 = 2
            <ComponentModel.Description("Fatura Özel Kod 3")> FisOzKod3 = 3
            ''' <summary>
            ''' Numbering jumps from 3 to 9 and leaves 4 to 8 without members, so HarOzKod keeps the
            ''' number it has in the card-and-slip enums.
            ''' </summary>
            <ComponentModel.Description("Fatura Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum Finans
            ''' <summary>
            ''' Only three codes, 1 to 3, with no slip block and no HarOzKod.
            ''' </summary>
            <ComponentModel.Description("Finans Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Finans Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Finans Özel Kod 3")> OzKod3 = 3
        End Enum
        '----------------------------------------------------------------------
        Public Enum Hizmet
            ''' <summary>
            ''' Card codes 1 to 5 only, with no slip or HarOzKod members.
            ''' </summary>
            <ComponentModel.Description("Hizmet Kartı Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Hizmet Kartı Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Hizmet Kartı Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Hizmet Kartı Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Hizmet Kartı Özel Kod 5")> OzKod5 = 5
        End Enum
        '----------------------------------------------------------------------
        Public Enum Irsaliye
            ''' <summary>
            ''' Numbered like Fatura (1 to 3, then 9), but the first three are named OzKod1 to
            ''' OzKod3, not FisOzKod1 to FisOzKod3. Code written against member names cannot move
            ''' between the two enums unchanged.
            ''' </summary>
            <ComponentModel.Description("İrsaliye Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("İrsaliye Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("İrsaliye Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("İrsaliye Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum Kasa
            ''' <summary>
            ''' Full layout: card codes 1 to 5, slip codes 6 to 8, HarOzKod 9.
            ''' </summary>
            <ComponentModel.Description("Kasa Kartı Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Kasa Kartı Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Kasa Kartı Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Kasa Kartı Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Kasa Kartı Özel Kod 5")> OzKod5 = 5
            ' ----------------------------------------------------------------------
            <ComponentModel.Description("Kasa Fişi Özel Kod 1")> FisOzKod1 = 6
            <ComponentModel.Description("Kasa Fişi Özel Kod 2")> FisOzKod2 = 7
            <ComponentModel.Description("Kasa Fişi Özel Kod 3")> FisOzKod3 = 8
            <ComponentModel.Description("Kasa Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum Muhasebe
            ''' <summary>
            ''' Full layout: account codes 1 to 5, slip codes 6 to 8, HarOzKod 9.
            ''' </summary>
            <ComponentModel.Description("Muhasebe Hesabı Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Muhasebe Hesabı Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Muhasebe Hesabı Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Muhasebe Hesabı Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Muhasebe Hesabı Özel Kod 5")> OzKod5 = 5
            ' ----------------------------------------------------------------------
            <ComponentModel.Description("Muhasebe Fişi Özel Kod 1")> FisOzKod1 = 6
            <ComponentModel.Description("Muhasebe Fişi Özel Kod 2")> FisOzKod2 = 7
            <ComponentModel.Description("Muhasebe Fişi Özel Kod 3")> FisOzKod3 = 8
            <ComponentModel.Description("Muhasebe Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum Siparis
            ''' <summary>
            ''' Same shape and names as Fatura: FisOzKod1 to FisOzKod3 at 1 to 3, nothing at 4 to 8,
            ''' HarOzKod at 9.
            ''' </summary>
            <ComponentModel.Description("Sipariş Özel Kod 1")> FisOzKod1 = 1
            <ComponentModel.Description("Sipariş Özel Kod 2")> FisOzKod2 = 2
            <ComponentModel.Description("Sipariş Özel Kod 3")> FisOzKod3 = 3
            <ComponentModel.Description("Sipariş Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum Teklif
            ''' <summary>
            ''' Numbered 1 to 3 and 9 like Irsaliye, with OzKod names for the first three.
            ''' </summary>
            <ComponentModel.Description("Teklif Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Teklif Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Teklif Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Teklif Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum ObredexTeklif
            ''' <summary>
            ''' Numbers, names and Description texts all match Teklif. A label read from the
            ''' attribute cannot tell a value of this enum from a Teklif value; only the enum type
            ''' can.
            ''' </summary>
            <ComponentModel.Description("Teklif Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Teklif Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Teklif Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Teklif Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum TeklifServis
            ''' <summary>
            ''' Same 1 to 3 plus 9 layout as Teklif, with labels that begin "Servis Teklif".
            ''' </summary>
            <ComponentModel.Description("Servis Teklif Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Servis Teklif Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Servis Teklif Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Servis Teklif Hareket Özel Kod")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum Servis
            ''' <summary>
            ''' Card codes 1 to 5 as usual, but 6 to 8 are ArizaOzKod1 to ArizaOzKod3 in place of
            ''' slip codes, and nothing is at 9.
            ''' </summary>
            <ComponentModel.Description("Servis Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Servis Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Servis Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Servis Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Servis Özel Kod 5")> OzKod5 = 5
            ' -----------------------------------------------------------------
            <ComponentModel.Description("Servis Arıza Özel Kod 1")> ArizaOzKod1 = 6
            <ComponentModel.Description("Servis Arıza Özel Kod 2")> ArizaOzKod2 = 7
            <ComponentModel.Description("Servis Arıza Özel Kod 3")> ArizaOzKod3 = 8
        End Enum
        '----------------------------------------------------------------------
        Public Enum SatinAlma
            ''' <summary>
            ''' Full nine-slot layout. The FisOzKod1 to FisOzKod3 members and HarOzKod carry labels
            ''' that begin "Satınalma Teklif".
            ''' </summary>
            <ComponentModel.Description("Satınalma Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Satınalma Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Satınalma Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Satınalma Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Satınalma Özel Kod 5")> OzKod5 = 5
            ' -----------------------------------------------------------------
            <ComponentModel.Description("Satınalma Teklif Özel Kod 1")> FisOzKod1 = 6
            <ComponentModel.Description("Satınalma Teklif Özel Kod 2")> FisOzKod2 = 7
            <ComponentModel.Description("Satınalma Teklif Özel Kod 3")> FisOzKod3 = 8
            <ComponentModel.Description("Satınalma Teklif Hareket Özel Kod ")> HarOzKod = 9
        End Enum
        '----------------------------------------------------------------------
        Public Enum Uretim
            '-----------------------------------------------------------------
            <ComponentModel.Description("Reçete Özel Kod 1")> RecOzKod1 = 1
            ''' <summary>
            ''' Codes come in five-member blocks numbered back to back: RecOzKod 1 to 5, RotaOzKod 6
            ''' to 10, MakOzKod 11 to 15. A block's n-th member is its start plus n minus 1; for
            ''' example, RotaOzKod4 = 6 + 3 = 9.
            ''' </summary>
            <ComponentModel.Description("Reçete Özel Kod 2")> RecOzKod2 = 2
            <ComponentModel.Description("Reçete Özel Kod 3")> RecOzKod3 = 3
            <ComponentModel.Description("Reçete Özel Kod 4")> RecOzKod4 = 4
            <ComponentModel.Description("Reçete Özel Kod 5")> RecOzKod5 = 5
            '-----------------------------------------------------------------
            <ComponentModel.Description("Operasyon Özel Kod 1")> RotaOzKod1 = 6
            ''' <summary>
            ''' Labels in this block begin "Operasyon". RotaOzKod4 takes 9, the number the other
            ''' enums in this class give to HarOzKod.
            ''' </summary>
            <ComponentModel.Description("Operasyon Özel Kod 2")> RotaOzKod2 = 7
            <ComponentModel.Description("Operasyon Özel Kod 3")> RotaOzKod3 = 8
            <ComponentModel.Description("Operasyon Özel Kod 4")> RotaOzKod4 = 9
            <ComponentModel.Description("Operasyon Özel Kod 5")> RotaOzKod5 = 10
            '-----------------------------------------------------------------
            <ComponentModel.Description("Makine Özel Kod 1")> MakOzKod1 = 11
            ''' <summary>
            ''' MakOzKod, 11 to 15, is the last five-member block; the FisOzKod block after it has
            ''' only three.
            ''' </summary>
            <ComponentModel.Description("Makine Özel Kod 2")> MakOzKod2 = 12
            <ComponentModel.Description("Makine Özel Kod 3")> MakOzKod3 = 13
            <ComponentModel.Description("Makine Özel Kod 4")> MakOzKod4 = 14
            <ComponentModel.Description("Makine Özel Kod 5")> MakOzKod5 = 15
            '-----------------------------------------------------------------
            <ComponentModel.Description("İş Emri Özel Kod 1")> FisOzKod1 = 16
            ''' <summary>
            ''' FisOzKod1 to FisOzKod3 sit at 16 to 18 here, not 6 to 8 as in Stok or Cari, because
            ''' the three blocks before them fill 1 to 15.
            ''' </summary>
            <ComponentModel.Description("İş Emri Özel Kod 2")> FisOzKod2 = 17
            <ComponentModel.Description("İş Emri Özel Kod 3")> FisOzKod3 = 18
            '-----------------------------------------------------------------
            <ComponentModel.Description("Mamül Özel Kod ")> MamOzKod = 19
            <ComponentModel.Description("Hammadde Özel Kod ")> HamOzKod = 20
            ''' <summary>
            ''' GidOzKod at 21 has no Description attribute, unlike its neighbours.
            ''' </summary>
            GidOzKod = 21
            <ComponentModel.Description("Operatör Özel Kod ")> OprOzKod = 22
            <ComponentModel.Description("Operatör Grup Özel Kod ")> OprGrpOzKod = 23
            '-----------------------------------------------------------------
            <ComponentModel.Description("Operasyon Detay Özel Kod ")> RotDetOzKod = 25
            ''' <summary>
            ''' No member takes 24. The single-code members run 19 to 23 and start again with
            ''' RotDetOzKod at 25.
            ''' </summary>
            <ComponentModel.Description("Reçete Revizyon Özel Kod ")> RecRevOzKod = 26
            ''' <summary>
            ''' HizOzKod at 27 has no Description attribute, like GidOzKod.
            ''' </summary>
            HizOzKod = 27
            '--------------------------------------------------------------------
            <ComponentModel.Description("Üretim Emri Özel Kod 1")> UrtFisOzKod1 = 101
            ''' <summary>
            ''' The UrtFisOzKod members jump to 101 to 103, leaving 28 to 100 without members.
            ''' Enum.IsDefined returns False for any number in that gap, yet converting such a
            ''' number to Uretim still succeeds.
            ''' </summary>
            <ComponentModel.Description("Üretim Emri Özel Kod 2")> UrtFisOzKod2 = 102
            <ComponentModel.Description("Üretim Emri Özel Kod 3")> UrtFisOzKod3 = 103
        End Enum
        '----------------------------------------------------------------------
        Public Enum Demirbas
            ''' <summary>
            ''' Card codes 1 to 5 only.
            ''' </summary>
            <ComponentModel.Description("Demirbaş Kartı Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Demirbaş Kartı Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Demirbaş Kartı Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Demirbaş Kartı Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Demirbaş Kartı Özel Kod 5")> OzKod5 = 5
        End Enum
        '----------------------------------------------------------------------
        Public Enum Depo
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("Depo Kartı Özel Kod 1")> DepOzKod1 = 1
            ''' <summary>
            ''' Six five-member blocks numbered back to back: DepOzKod 1 to 5, PartiOzKod 6 to 10,
            ''' RBOzKod 11 to 15, StkSerOzKod 16 to 20, StkGrpOzKod 21 to 25, DepStkOzKod 26 to 30.
            ''' Block k starts at 5·(k−1)+1, so StkSerOzKod3 in block 4 is 16 + 2 = 18.
            ''' </summary>
            <ComponentModel.Description("Depo Kartı Özel Kod 2")> DepOzKod2 = 2
            <ComponentModel.Description("Depo Kartı Özel Kod 3")> DepOzKod3 = 3
            <ComponentModel.Description("Depo Kartı Özel Kod 4")> DepOzKod4 = 4
            <ComponentModel.Description("Depo Kartı Özel Kod 5")> DepOzKod5 = 5
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("Parti Özel Kod 1")> PartiOzKod1 = 6
            <ComponentModel.Description("Parti Özel Kod 2")> PartiOzKod2 = 7
            <ComponentModel.Description("Parti Özel Kod 3")> PartiOzKod3 = 8
            <ComponentModel.Description("Parti Özel Kod 4")> PartiOzKod4 = 9
            <ComponentModel.Description("Parti Özel Kod 5")> PartiOzKod5 = 10
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("RB Özel Kod 1")> RBOzKod1 = 11
            ''' <summary>
            ''' RBOzKod1 to RBOzKod5 hold 11 to 15, right after the PartiOzKod block.
            ''' </summary>
            <ComponentModel.Description("RB Özel Kod 2")> RBOzKod2 = 12
            <ComponentModel.Description("RB Özel Kod 3")> RBOzKod3 = 13
            <ComponentModel.Description("RB Özel Kod 4")> RBOzKod4 = 14
            <ComponentModel.Description("RB Özel Kod 5")> RBOzKod5 = 15
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("Stok Seri Özel Kod 1")> StkSerOzKod1 = 16
            <ComponentModel.Description("Stok Seri Özel Kod 2")> StkSerOzKod2 = 17
            <ComponentModel.Description("Stok Seri Özel Kod 3")> StkSerOzKod3 = 18
            <ComponentModel.Description("Stok Seri Özel Kod 4")> StkSerOzKod4 = 19
            <ComponentModel.Description("Stok Seri Özel Kod 5")> StkSerOzKod5 = 20
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("Stok Grup Özel Kod 1")> StkGrpOzKod1 = 21
            ''' <summary>
            ''' StkGrpOzKod block, 21 to 25.
            ''' </summary>
            <ComponentModel.Description("Stok Grup Özel Kod 2")> StkGrpOzKod2 = 22
            <ComponentModel.Description("Stok Grup Özel Kod 3")> StkGrpOzKod3 = 23
            <ComponentModel.Description("Stok Grup Özel Kod 4")> StkGrpOzKod4 = 24
            <ComponentModel.Description("Stok Grup Özel Kod 5")> StkGrpOzKod5 = 25
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("Depo Özel Kod 1")> DepStkOzKod1 = 26
            ''' <summary>
            ''' DepStkOzKod labels read "Depo Özel Kod n", close to the DepOzKod labels "Depo Kartı
            ''' Özel Kod n". The two blocks differ by number: 26 to 30 against 1 to 5.
            ''' </summary>
            <ComponentModel.Description("Depo Özel Kod 2")> DepStkOzKod2 = 27
            <ComponentModel.Description("Depo Özel Kod 3")> DepStkOzKod3 = 28
            <ComponentModel.Description("Depo Özel Kod 4")> DepStkOzKod4 = 29
            <ComponentModel.Description("Depo Özel Kod 5")> DepStkOzKod5 = 30
        End Enum
        '----------------------------------------------------------------------
        Public Enum Cari
            ''' <summary>
            ''' Card, slip and HarOzKod layout at 1 to 9, then single codes at 10 to 16, then
            ''' AdresTip at 41.
            ''' </summary>
            <ComponentModel.Description("Cari Kartı Özel Kod 1")> OzKod1 = 1
            <ComponentModel.Description("Cari Kartı Özel Kod 2")> OzKod2 = 2
            <ComponentModel.Description("Cari Kartı Özel Kod 3")> OzKod3 = 3
            <ComponentModel.Description("Cari Kartı Özel Kod 4")> OzKod4 = 4
            <ComponentModel.Description("Cari Kartı Özel Kod 5")> OzKod5 = 5
            ' -----------------------------------------------------------------
            <ComponentModel.Description("Cari Fişi Özel Kod 1")> FisOzKod1 = 6
            <ComponentModel.Description("Cari Fişi Özel Kod 2")> FisOzKod2 = 7
            <ComponentModel.Description("Cari Fişi Özel Kod 3")> FisOzKod3 = 8
            <ComponentModel.Description("Cari Hareket Özel Kod")> HarOzKod = 9
            ' -----------------------------------------------------------------
            <ComponentModel.Description("Cari Alıcı/Satıcı Grup")> GrupKodu = 10
            ''' <summary>
            ''' From 10 on, each member is a single code, not a numbered series: GrupKodu 10,
            ''' SektorKodu 11, BolgeKodu 12, Derece 13.
            ''' </summary>
            <ComponentModel.Description("Cari Sektör")> SektorKodu = 11
            <ComponentModel.Description("Cari Bölge")> BolgeKodu = 12
            <ComponentModel.Description("Cari Derece")> Derece = 13
            ''' <summary>
            ''' Uyarı is spelled with the dotless ı, which Visual Basic accepts in identifiers.
            ''' References must use the same character.
            ''' </summary>
            <ComponentModel.Description("Cari Uyarı")> Uyarı = 14
            ''' <summary>
            ''' BanOzKod at 15 is the only member of this enum without a Description attribute.
            ''' </summary>
            BanOzKod = 15
            ''' <summary>
            ''' KaraListeAck ends the run at 16. AdresTip then jumps to 41, the number BaslitanKonu
            ''' gives AdresBasliklari in Cari, Bordro, MuhasebeBuroOtomasyon, Cari2 and SirketBilgi.
            ''' </summary>
            <ComponentModel.Description("Kara Liste Açıklama")> KaraListeAck = 16
            ' -----------------------------------------------------------------
            <ComponentModel.Description("Cari Adres Tip")> AdresTip = 41
        End Enum
    End Class
    ''' <summary>
    ''' Most numbers here follow the grouping in Ortak: 1 to 7 for the Muhtelif members, 11 to 13
    ''' for card entries, 21 to 24 for slip entries, and 41 for AdresBasliklari. Enums with several
    ''' sub-cards add a hundreds digit to the Ortak number; for example, Depo's SeriKartAciklama is
    ''' 200 + 12 = 212.
    ''' </summary>
    Public Class BaslitanKonu
        ''' <summary>
        ''' Card entries at 11 and 12 and slip entries at 21 and 22 match KartOzelKod, KartAciklama,
        ''' FisOzelKod and FisAciklama in Ortak.
        ''' </summary>
        Public Enum Cari
            <ComponentModel.Description("Cari Kartı Özel Kod")> OzKod = 11
            <ComponentModel.Description("Cari Kartı Açıklama")> Aciklama = 12
            <ComponentModel.Description("Cari Fişi Özel Kod")> FisOzkod = 21
            <ComponentModel.Description("Cari Fişi Açıklama")> FisAciklama = 22
            '-------------------------------
            <ComponentModel.Description("Adres")> AdresBasliklari = 41
        End Enum
        '----------------------------------------------------------------------
        Public Enum Stok
            ''' <summary>
            ''' Miktar shares 3 with MuhtelifMiktar in Ortak.
            ''' </summary>
            <ComponentModel.Description("Miktar")> Miktar = 3
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("Ürün Kartı Özel Kod")> OzKod = 11
            <ComponentModel.Description("Ürün Kartı Açıklama")> Aciklama = 12
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("Ürün Birim")> BirimBasliklari = 31
            ' --------------------------------------------------------------------------------------------------
            <ComponentModel.Description("Ürün Fişi Özel Kod")> FisOzkod = 21
            <ComponentModel.Description("Ürün Fişi Açıklama")> FisAciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Depo
            '-----------------------------------------------------------------------------
            <ComponentModel.Description("Parti Kart Özel Kod")> PartiKartOzelKod = 111
            ''' <summary>
            ''' The hundreds digit selects the sub-card, and the last two digits follow Ortak: x11
            ''' for the code, x12 for the description, x13 for detail. Parti uses 111 to 113, Seri
            ''' 211 to 213, and DepoStok 311 and 312.
            ''' </summary>
            <ComponentModel.Description("Paket Kart Açıklama")> PartiKartAciklama = 112
            ''' <summary>
            ''' 113 is KartDetayAciklama (13) in Ortak plus 100.
            ''' </summary>
            <ComponentModel.Description("Parti Kart Detay Açıklama Başlık Tanımları")> PartiKartDetayAciklamaBasliklari = 113
            ' ---------------------------
            <ComponentModel.Description("Seri Kart Özel Kod")> SeriKartOzelKod = 211
            ''' <summary>
            ''' The Seri sub-card repeats the pattern in the 200s: 211 code, 212 description, 213
            ''' detail.
            ''' </summary>
            <ComponentModel.Description("Seri Kart Açıklama")> SeriKartAciklama = 212
            <ComponentModel.Description("Seri Kart Detay Bilgi")> SeriKartDetayBilgi = 213
            ' ---------------------------
            <ComponentModel.Description("Depo Stok Kart Özel Kod")> DepoStokKartOzelKod = 311
            ''' <summary>
            ''' DepoStok stops at 312; no member is 313.
            ''' </summary>
            <ComponentModel.Description("Depo Stok Kart Açıklama")> DepoStokKartAciklama = 312
        End Enum
        '----------------------------------------------------------------------
        Public Enum Plasiyer
            '------------------------------------------------------------------------------
            <ComponentModel.Description("Muhtelif Flag")> MuhtelifFlag = 101
            ''' <summary>
            ''' MuhtelifFlag to MuhtelifNot run 101 to 107, each its Ortak counterpart plus 100; for
            ''' example, MuhtelifTutar is 4 + 100 = 104.
            ''' </summary>
            <ComponentModel.Description("Muhtelif Tam Sayı")> MuhtelifTamsayi = 102
            <ComponentModel.Description("Muhtelif Miktar")> MuhtelifMiktar = 103
            <ComponentModel.Description("Muhtelif Tutar")> MuhtelifTutar = 104
            <ComponentModel.Description("Muhtelif Döviz")> MuhtelifDoviz = 105
            <ComponentModel.Description("Muhtelif Tarih")> MuhtelifTarih = 106
            <ComponentModel.Description("Muhtelif Not")> MuhtelifNot = 107
            ' ----------------------------------------------------------------------
            AracKartDetayBilgi = 113
            ' ----------------------------------------------------------------------
            <ComponentModel.Description("Araç Kart Özel Kod")> AracKartOzelKod = 121
            ''' <summary>
            ''' AracKartDetayBilgi sits at 113 and has no Description attribute, while the AracKart
            ''' code and description use 121 and 122, not 111 and 112.
            ''' </summary>
            <ComponentModel.Description("Araç Kart Açıklama")> AracKartAciklama = 122
        End Enum
        '----------------------------------------------------------------------
        Public Enum CekSenet
            ''' <summary>
            ''' Card entries at 11 and 12, slip entries at 21 and 22, as in Cari.
            ''' </summary>
            <ComponentModel.Description("Çek/Senet Kartı Özel Kod")> OzKod = 11
            <ComponentModel.Description("Çek/Senet Kartı Açıklama")> Aciklama = 12
            <ComponentModel.Description("Çek/Senet Fişi Özel Kod")> FisOzkod = 21
            <ComponentModel.Description("Çek/Senet Fişi Açıklama")> FisAciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Kasa
            ''' <summary>
            ''' Same four members and numbers as CekSenet: 11, 12, 21, 22.
            ''' </summary>
            <ComponentModel.Description("Kasa Kartı Özel Kod")> OzKod = 11
            <ComponentModel.Description("Kasa Kartı Açıklama")> Aciklama = 12
            <ComponentModel.Description("Kasa Fişi Özel Kod")> FisOzkod = 21
            <ComponentModel.Description("Kasa Fişi Açıklama")> FisAciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Muhasebe
            ''' <summary>
            ''' 11 and 12 for the account entries, 21 and 22 for the slip entries.
            ''' </summary>
            <ComponentModel.Description("Muhasebe Hesabı Özel Kod")> OzKod = 11
            <ComponentModel.Description("Muhasebe Hesabı Açıklama")> Aciklama = 12
            <ComponentModel.Description("Muhasebe Fişi Özel Kod")> FisOzkod = 21
            <ComponentModel.Description("Muhasebe Fişi Açıklama")> FisAciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Siparis
            ''' <summary>
            ''' Modules that only have documents put OzKod at 21, the slip value in Ortak, not the
            ''' card value 11. Teklif, ObredexTeklif, ServisTeklif, Fatura, Irsaliye and Finans do
            ''' the same. The same member name therefore carries a different number than it does in
            ''' Cari or Kasa.
            ''' </summary>
            <ComponentModel.Description("Sipariş Özel Kod")> OzKod = 21
            ''' <summary>
            ''' Aciklama is 22, one above OzKod, as FisAciklama sits one above FisOzelKod in Ortak.
            ''' </summary>
            <ComponentModel.Description("Sipariş Açıklama")> Aciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Teklif
            ''' <summary>
            ''' Only OzKod, at 21.
            ''' </summary>
            <ComponentModel.Description("Teklif Özel Kod")> OzKod = 21
        End Enum
        '----------------------------------------------------------------------
        Public Enum ObredexTeklif
            ''' <summary>
            ''' Only OzKod at 21. Its label begins "Obredex", so unlike in OzKodKonu it differs from
            ''' Teklif's.
            ''' </summary>
            <ComponentModel.Description("Obredex Teklif Özel Kod")> OzKod = 21
        End Enum
        '----------------------------------------------------------------------
        Public Enum Servis
            ''' <summary>
            ''' Card entries stay at 11 and 12, but ArizaOzKod takes 21, the slot the other enums
            ''' here give FisOzkod.
            ''' </summary>
            <ComponentModel.Description("Servis Talebi Özel Kod")> OzKod = 11
            <ComponentModel.Description("Servis Talebi Açıklama")> Aciklama = 12
            <ComponentModel.Description("Servis Arıza Özel Kod ")> ArizaOzKod = 21
        End Enum
        '----------------------------------------------------------------------
        Public Enum ServisTeklif
            ''' <summary>
            ''' OzKod at 21. This enum is named ServisTeklif, while its counterpart in OzKodKonu is
            ''' TeklifServis; each must be written as declared.
            ''' </summary>
            <ComponentModel.Description("Servis Teklif Özel Kod")> OzKod = 21
        End Enum
        '----------------------------------------------------------------------
        Public Enum Fatura
            ''' <summary>
            ''' OzKod 21 and Aciklama 22, the slip pair.
            ''' </summary>
            <ComponentModel.Description("Fatura Özel Kod")> OzKod = 21
            <ComponentModel.Description("Fatura Açıklama")> Aciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Fatura2
            ''' <summary>
            ''' UrunPaketKart entries use 111 and 112 and SaticiPlasiyerKart entries 211 and 212,
            ''' while the Hizmet entries use the plain card numbers 11 and 12. No two members share
            ''' a number.
            ''' </summary>
            <ComponentModel.Description("Ürün Paket Kart Özel Kod")> UrunPaketKartOzelKod = 111
            <ComponentModel.Description("Ürün Paket Kart Açıklama")> UrunPaketKartAciklama = 112
            ' ------------------------------------------------------------------------
            <ComponentModel.Description("Satıcı Plasiyer Kart Özel Kod")> SaticiPlasiyerKartOzelKod = 211
            <ComponentModel.Description("Satıcı Plasiyer Kart Açıklama")> SaticiPlasiyerKartAciklama = 212
            ' ------------------------------------------------------------------------
            <ComponentModel.Description("Hizmet Özel Kod")> OzKod = 11
            ''' <summary>
            ''' OzKod and Aciklama are the only Fatura2 members below 100, so GetValues lists them
            ''' first although they are declared last.
            ''' </summary>
            <ComponentModel.Description("Hizmet Açıklama")> Aciklama = 12
        End Enum
        '----------------------------------------------------------------------
        Public Enum Irsaliye
            ''' <summary>
            ''' Slip pair 21 and 22, as in Fatura.
            ''' </summary>
            <ComponentModel.Description("İrsaliye Özel Kod")> OzKod = 21
            <ComponentModel.Description("İrsaliye Açıklama")> Aciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Finans
            ''' <summary>
            ''' Only OzKod, at 21.
            ''' </summary>
            <ComponentModel.Description("Finans Özel Kod")> OzKod = 21
        End Enum
        '----------------------------------------------------------------------
        Public Enum Satinalma
            ''' <summary>
            ''' Card pair 11 and 12 for the "Satınalma Talep" entries, slip pair 21 and 22 for the
            ''' "Satınalma Teklifi" entries.
            ''' </summary>
            <ComponentModel.Description("Satınalma Talep Özel Kod")> OzKod = 11
            <ComponentModel.Description("Satınalma Talep Açıklama")> Aciklama = 12
            <ComponentModel.Description("Satınalma Teklifi Özel Kod")> FisOzkod = 21
            <ComponentModel.Description("Satınalma Teklifi Açıklama")> FisAciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Banka
            ''' <summary>
            ''' Account pair 11 and 12, slip pair 21 and 22.
            ''' </summary>
            <ComponentModel.Description("Banka Hesabı Özel Kod")> OzKod = 11
            <ComponentModel.Description("Banka Hesabı Açıklama")> Aciklama = 12
            <ComponentModel.Description("Banka Fişi Özel Kod")> FisOzkod = 21
            <ComponentModel.Description("Banka Fişi Açıklama")> FisAciklama = 22
        End Enum
        '----------------------------------------------------------------------
        Public Enum Uretim
            ' --------------------------------------------------------------------------
            <ComponentModel.Description("Emir Fiş Özel Kod")> EmirFisOzelKod = 41
            ''' <summary>
            ''' EmirFis entries use 41 to 43. In other enums of this class 41 is AdresBasliklari, so
            ''' 41 means an EmirFis entry in Uretim but an address heading in Cari or Bordro.
            ''' </summary>
            <ComponentModel.Description("Emir Fiş Detay Açıklama")> EmirFisDetayAciklama = 42
            <ComponentModel.Description("Emir Fiş Kapama Detay Açıklama")> EmirFisKapamaDetayAciklama = 43
            ' --------------------------------------------------------------------------
            <ComponentModel.Description("Makine Kart Özel Kod")> MakineKartOzelKod = 1001
            ''' <summary>
            ''' MakineKart entries jump to 1001 and 1002, keeping the code-then-description order in
            ''' the thousands.
            ''' </summary>
            <ComponentModel.Description("Makine Kart Açıklama")> MakineKartAciklama = 1002
        End Enum
        '----------------------------------------------------------------------
        Public Enum Ortak
            ''' <summary>
            ''' The base numbering most other enums in this class line up with. Only four members
            ''' carry a Description: KartOzelKod, KartAciklama, FisOzelKod and FisAciklama. The
            ''' Muhtelif members, KartDetayAciklama, FisDetayAciklama and FisEvrakNo have none.
            ''' </summary>
            MuhtelifFlag = 1
            ''' <summary>
            ''' MuhtelifTamSayi has a capital S here but is MuhtelifTamsayi in Plasiyer, Cari2 and
            ''' SirketBilgi. Visual Basic ignores case in names, so either spelling reaches the
            ''' member of the enum it is qualified with.
            ''' </summary>
            MuhtelifTamSayi = 2
            MuhtelifMiktar = 3
            MuhtelifTutar = 4
            MuhtelifDoviz = 5
            MuhtelifTarih = 6
            MuhtelifNot = 7
            ' -----------------------------------------------------------------------------
            <ComponentModel.Description("Kart Özel Kod")> KartOzelKod = 11
            <ComponentModel.Description("Kart Açıklama")> KartAciklama = 12
            ''' <summary>
            ''' KartDetayAciklama at 13 plus 100 gives the 113 detail entries in Depo, Plasiyer,
            ''' Cari2 and SirketBilgi.
            ''' </summary>
            KartDetayAciklama = 13
            ' -----------------------------------------------------------------------------
            <ComponentModel.Description("Fiş Özel Kod")> FisOzelKod = 21
            <ComponentModel.Description("Fiş Açıklama")> FisAciklama = 22
            FisDetayAciklama = 23
            ''' <summary>
            ''' FisEvrakNo at 24 has no counterpart at 24 in the other enums of this class.
            ''' </summary>
            FisEvrakNo = 24
        End Enum
        '----------------------------------------------------------------------
        Public Enum Bordro
            ''' <summary>
            ''' Tazminat is the only member at 14 in this class, and AdresBasliklari is 41 as in
            ''' Cari. MuhasebeBuroOtomasyon, just below, holds only that 41 member.
            ''' </summary>
            <ComponentModel.Description("Tazminat")> Tazminat = 14
            ' -----------------------------------------------------------------------------
            <ComponentModel.Description("Adres Başlıkları")> AdresBasliklari = 41
        End Enum
        '----------------------------------------------------------------------
        Public Enum MuhasebeBuroOtomasyon
            ' -----------------------------------------------------------------------------
            <ComponentModel.Description("Adres Başlıkları")> AdresBasliklari = 41
        End Enum
        '----------------------------------------------------------------------
        Public Enum Cari2
            ''' <summary>
            ''' Combines AdresBasliklari at 41, the Muhtelif members at 101 to 107 and the FirmaKart
            ''' entries at 111 to 113. FirmaKartAdres is 141, the address number 41 plus 100.
            ''' </summary>
            <ComponentModel.Description("Adres Başlıkları")> AdresBasliklari = 41
            ' Muhteif ve not bilgileri
            <ComponentModel.Description("Muhtelif Flag")> MuhtelifFlag = 101
            <ComponentModel.Description("Muhtelif Tam Sayı")> MuhtelifTamsayi = 102
            <ComponentModel.Description("Muhtelif Miktar")> MuhtelifMiktar = 103
            <ComponentModel.Description("Muhtelif Tutar")> MuhtelifTutar = 104
            <ComponentModel.Description("Muhtelif Döviz")> MuhtelifDoviz = 105
            <ComponentModel.Description("Muhtelif Tarih")> MuhtelifTarih = 106
            <ComponentModel.Description("Muhtelif Not")> MuhtelifNot = 107
            ' Firma Kart Acıklamalar
            <ComponentModel.Description("Firma Kart Özel Kod")> FirmaKartOzelKod = 111
            ''' <summary>
            ''' FirmaKart entries are Ortak's 11 to 13 plus 100.
            ''' </summary>
            <ComponentModel.Description("Firma Kart Açıklama")> FirmaKartAciklama = 112
            <ComponentModel.Description("Firma Kart Detay Bilgi")> FirmaKartDetayBilgi = 113
            '-------------------------------
            <ComponentModel.Description("Firma Kart Adres")> FirmaKartAdres = 141
        End Enum
        ''' <summary>
        ''' Same numbers as Cari2, member for member, with Ortaklar entries in place of the
        ''' FirmaKart ones, so a given number names the matching entry in both enums.
        ''' </summary>
        Public Enum SirketBilgi
            <ComponentModel.Description("Adres Başlıkları")> AdresBasliklari = 41
            ' Muhteif ve not bilgileri
            <ComponentModel.Description("Muhtelif Flag")> MuhtelifFlag = 101
            <ComponentModel.Description("Muhtelif Tam Sayı")> MuhtelifTamsayi = 102
            <ComponentModel.Description("Muhtelif Miktar")> MuhtelifMiktar = 103
            <ComponentModel.Description("Muhtelif Tutar")> MuhtelifTutar = 104
            <ComponentModel.Description("Muhtelif Döviz")> MuhtelifDoviz = 105
            <ComponentModel.Description("Muhtelif Tarih")> MuhtelifTarih = 106
            <ComponentModel.Description("Muhtelif Not")> MuhtelifNot = 107
            ' Ortaklar Kart Açıklamalar
            <ComponentModel.Description("Ortaklar Kart Özel Kod")> OrtaklarKartOzelKod = 111
            <ComponentModel.Description("Ortaklar Kart Açıklama")> OrtaklarKartAciklama = 112
            ''' <summary>
            ''' OrtaklarKartDetayBilgi (113) and OrtaklarKartAdres (141, just below) are Ortak's 13
            ''' and the address 41, each plus 100.
            ''' </summary>
            <ComponentModel.Description("Ortaklar Kart Detay Bilgi")> OrtaklarKartDetayBilgi = 113
            '-------------------------------
            <ComponentModel.Description("Ortaklar Kart Adres")> OrtaklarKartAdres = 141
        End Enum
        '----------------------------------------------------------------------
    End Class
End Namespace
