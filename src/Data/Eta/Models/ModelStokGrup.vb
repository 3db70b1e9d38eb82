Namespace Data.Eta.Models
''' <summary>
''' Container only: the stock models are nested classes, so callers name them as
''' ModelStokGrup.STKKART, ModelStokGrup.STKHAR and so on. ManageStok inherits it to use the
''' short names.
''' </summary>
Public Class ModelStokGrup

    ''' <summary>
    ''' Stock card. Every column written by ManageStok.CreateStok is a public field here, so
    ''' HelperList.DataTableToList can also fill it from a SELECT by column name. Strings start
    ''' as "", numbers at 0 and dates at 1 January 1900, so a new card never holds Nothing.
    ''' </summary>
    Public Class STKKART
        Public STKKOD As String = ""
        Public STKCINSI As String = ""
        Public STKCINSI2 As String = ""
        Public STKCINSI3 As String = ""
        Public STKBIRIM As String = ""
        Public STKBIRIM2 As String = ""
        ''' <summary>
        ''' Multiplier and divisor that convert the second unit to the main unit. The same pair
        ''' follows units 3 to 5.
        ''' </summary>
        Public STKBRM2CAR As Decimal = 0
        Public STKBRM2BOL As Decimal = 0
        Public STKBIRIM3 As String = ""
        Public STKBRM3CAR As Decimal = 0
        Public STKBRM3BOL As Decimal = 0
        Public STKBIRIM4 As String = ""
        Public STKBRM4CAR As Decimal = 0
        Public STKBRM4BOL As Decimal = 0
        Public STKBIRIM5 As String = ""
        Public STKBRM5CAR As Decimal = 0
        Public STKBRM5BOL As Decimal = 0
        Public STKOZKOD1 As String = ""
        Public STKOZKOD2 As String = ""
        Public STKOZKOD3 As String = ""
        Public STKOZKOD4 As String = ""
        Public STKOZKOD5 As String = ""
        Public STKKARTTIP1 As Integer = 0
        Public STKKARTTIP2 As Integer = 0
        Public STKKARTTIP3 As Integer = 0
        Public STKKARTTIP4 As Integer = 0
        Public STKKARTTIP5 As Integer = 0
        Public STKKARTTIP6 As Integer = 0
        Public STKKARTTIP7 As Integer = 0
        Public STKKARTTIP8 As Integer = 0
        Public STKKARTTIP9 As Integer = 0
        Public STKKARTTIP10 As Integer = 0
        Public STKKARTTIP11 As Integer = 0
        Public STKKARTTIP12 As Integer = 0
        Public STKKARTTIP13 As Integer = 0
        Public STKKARTTIP14 As Integer = 0
        Public STKBAKIYE As Decimal = 0
        Public STKBAKIYE2 As Decimal = 0
        Public STKBAKIYE3 As Decimal = 0
        Public STKBAKIYE4 As Decimal = 0
        Public STKBAKIYE5 As Decimal = 0
        Public STKYAOFIYAT As Decimal = 0
        Public STKACIK1 As String = ""
        Public STKACIK2 As String = ""
        Public STKACIK3 As String = ""
        Public STKACIK4 As String = ""
        Public STKACIK5 As String = ""
        Public STKGENKDVNO As Integer = 0
        Public STKGENISK1 As Decimal = 0
        Public STKGENISK2 As Decimal = 0
        Public STKGENISK3 As Decimal = 0
        Public STKGENISK4 As Decimal = 0
        Public STKGENISK5 As Decimal = 0
        Public STKKRITIKSEVIYE As Decimal = 0
        Public STKOPTIMALSEVIYE As Decimal = 0
        Public STKODEGUN As Integer = 0
        Public STKPROKOD As String = ""
        Public STKSYFTARIHI As Date = "01.01.1900"
        Public STKSYFSAATI As String = ""
        Public STKBOZULMASURESI As Integer = 0
        Public STKKULLANIMSURESI As Integer = 0
        Public STKEKSAHA1 As Decimal = 0
        Public STKEKSAHA2 As Decimal = 0
        Public STKEUAFIYAT As Decimal = 0
        Public STKEPAFIYAT As Decimal = 0
        Public STKEUSFIYAT As Decimal = 0
        Public STKEPSFIYAT As Decimal = 0
        Public STKURTSNKOD As String = ""
        Public STKURTBRTIP As Integer = 0
        Public STKBOLKODU As String = ""
        Public STKREYKODU As String = ""
        Public STKRAFKODU As String = ""
        Public STKCALFLAG As Integer = 0
        Public STKINDKONT As Integer = 0
        Public STKFIYDEGALFLAG As Integer = 0
        Public STKFIYDEGSATFLAG As Integer = 0
        Public STKIADEALFLAG As Integer = 0
        Public STKIADESATFLAG As Integer = 0
        Public STKMIKKONTALFLAG As Integer = 0
        Public STKMIKKONTALMIN As Decimal = 0
        Public STKMIKKONTALMAX As Decimal = 0
        Public STKMIKKONTSATFLAG As Integer = 0
        Public STKMIKKONTSATMIN As Decimal = 0
        Public STKMIKKONTSATMAX As Decimal = 0
        Public STKFIYKONTALFLAG As Integer = 0
        Public STKFIYKONTALMIN As Decimal = 0
        Public STKFIYKONTALMAX As Decimal = 0
        Public STKFIYKONTSATFLAG As Integer = 0
        Public STKFIYKONTSATMIN As Decimal = 0
        Public STKFIYKONTSATMAX As Decimal = 0
        ''' <summary>
        ''' Price number (a STKFIYAT.STKFIYNO) used automatically on entries and exits. Text, like
        ''' STKFIYNO.
        ''' </summary>
        Public STKOTOGIRFIY As String = ""
        Public STKOTOCIKFIY As String = ""
        Public STKDOVKOD1 As String = ""
        Public STKDOVTUR1 As String = ""
        Public STKDOVKOD2 As String = ""
        Public STKDOVTUR2 As String = ""
        Public STKDOVKOD3 As String = ""
        Public STKDOVTUR3 As String = ""
        Public STKDOVKOD4 As String = ""
        Public STKDOVTUR4 As String = ""
        Public STKDOVKOD5 As String = ""
        Public STKDOVTUR5 As String = ""
        Public STKURUNSOR As String = ""
        Public STKURETKOD As String = ""
        Public STKURETADI As String = ""
        Public STKTEDARIKKOD As String = ""
        Public STKTEDARIKADI As String = ""
        Public STKKALKONTKOD As String = ""
        Public STKSN1EVRAKNO As Integer = 0
        Public STKSN2EVRAKNO As Integer = 0
        Public STKGRUPKOD As String = ""
        Public STKSEVNO As Integer = 0
        Public STKOZELBAKIYE As Decimal = 0
        Public STKOZELBAKIYE2 As Decimal = 0
        Public STKOZELBAKIYE3 As Decimal = 0
        Public STKOZELBAKIYE4 As Decimal = 0
        Public STKOZELBAKIYE5 As Decimal = 0
        Public STKREZGIRSIPMIK As Decimal = 0
        Public STKREZGIRSIPTUT As Decimal = 0
        Public STKREZCIKSIPMIK As Decimal = 0
        Public STKREZCIKSIPTUT As Decimal = 0
        Public STKREZGIRURTMIK As Decimal = 0
        Public STKREZGIRURTTUT As Decimal = 0
        Public STKREZCIKURTMIK As Decimal = 0
        Public STKREZCIKURTTUT As Decimal = 0
        Public STKOTVORAN As Decimal = 0
        Public STKOTVTUTAR As Decimal = 0
        Public STKFIREORAN As Decimal = 0
        Public STKKARORAN As Decimal = 0
        Public STKPARTIEVRAKNO As Integer = 0
        Public STKOTVVERGIKOD As String = ""
        Public STKEKVERGIKOD As String = ""
        Public STKURESTKKOD As String = ""
        Public STKTEDSTKKOD As String = ""
        Public STKEKCHAR1 As String = ""
        Public STKEKCHAR2 As String = ""
        Public STKEKINT1 As Integer = 0
        Public STKEKINT2 As Integer = 0
        Public STKEKDATE1 As Date = "01.01.1900"
        Public STKEKDATE2 As Date = "01.01.1900"
        Public STKEKDBL1 As Decimal = 0
        Public STKEKDBL2 As Decimal = 0
        Public STKDISGTIPKOD As String = ""
        Public STKDISMENSEI As String = ""
        Public STKDISREJIM As String = ""
        Public STKDISMARKATIP As Integer = 0
        Public STKDISMARKATUR As Integer = 0
        Public STKDISTESCILNO As String = ""
        Public STKDISMARKAADI As String = ""
        Public STKDISMARKAREFNO As Integer = 0
        Public STKDISKABBRM As String = ""
        Public STKDISKABNO As String = ""
        Public STKDISKABADET As Integer = 0
        Public STKOKCTARTFLAG As Integer = 0
        Public STKOKCPLUNO As Integer = 0
        Public STKOKCDEPNO As Integer = 0
        Public STKOKCGONFLAG As Integer = 0

        ''' <summary>
        ''' The child lists start empty rather than Nothing. CreateStok writes each one that has
        ''' rows after the card's old rows are deleted.
        ''' </summary>
        Public LISTSTKBARKOD As New List(Of STKBARKOD)
        Public LISTSTKDETAY As New List(Of STKDETAY)
        Public LISTSTKFIYAT As New List(Of STKFIYAT)
        Public LISTSTKEBAT As New List(Of EBATLAR)
        Public LISTGENEL As New List(Of TSTKGENEL)
        Public LISTREZERV As New List(Of STKREZERV)
    End Class

    ''' <summary>
    ''' One barcode of a stock card, held in STKKART.LISTSTKBARKOD. CreateStok writes the card's
    ''' own STKKOD with it.
    ''' </summary>
    Public Class STKBARKOD
        Public STKBARKOD As String = ""
        Public STKBARBRMNO As Integer = 0
        Public STKBARKATSAYI As Decimal = 0
        Public STKBARTIP As Integer = 0
        Public STKBARYAPINO As Integer = 0
        Public STKBARBOYUT1 As String = ""
        Public STKBARBOYUT2 As String = ""
        Public STKBARBOYUT3 As String = ""
        Public STKBARBOYUT4 As String = ""
        Public STKBARBOYUT5 As String = ""
        Public STKBARFIYTIP As String = ""
        Public STKBARITEMNO As Integer = 0
    End Class

    ''' <summary>
    ''' Related code of a stock card (identical, similar or alternative code), held in
    ''' STKKART.LISTSTKDETAY. InsertDetay writes the card's STKKOD and its own running item
    ''' number with it.
    ''' </summary>
    Public Class STKDETAY
        Public STKDETBKOD As String = ""
        Public STKDETTIP As Integer = 0
    End Class

    ''' <summary>
    ''' One price row of a stock card, held in STKKART.LISTSTKFIYAT. InsertFiyat writes the
    ''' card's STKKOD with it.
    ''' </summary>
    Public Class STKFIYAT
        Public STKFIYDEPKOD As String = ""
        ''' <summary>
        ''' Price number, kept as text like the price numbers on the customer card.
        ''' </summary>
        Public STKFIYNO As String = ""
        Public STKFIYITEMNO As Integer = 0
        Public STKFIYTUTAR As Decimal = 0
        Public STKFIYDOVKOD As String = ""
        Public STKFIYDOVTUR As String = ""
        Public STKFIYISKYUZ1 As Decimal = 0
        Public STKFIYISKYUZ2 As Decimal = 0
        Public STKFIYISKYUZ3 As Decimal = 0
        Public STKFIYISKYUZ4 As Decimal = 0
        Public STKFIYISKYUZ5 As Decimal = 0
        Public STKFIYISKTUT1 As Decimal = 0
        Public STKFIYISKTUT2 As Decimal = 0
        Public STKFIYISKTUT3 As Decimal = 0
        Public STKFIYISKTUT4 As Decimal = 0
        Public STKFIYISKTUT5 As Decimal = 0
        Public STKFIYKDVNO As Integer = 0
        Public STKFIYKDVFLAG As Integer = 0
        Public STKFIYODEGUN As Integer = 0
        Public STKFIYBASTAR As Date = "01.01.1900"
        Public STKFIYBASSAAT As String = ""
        Public STKFIYBITTAR As Date = "01.01.1900"
        Public STKFIYBITSAAT As String = ""
        Public STKFIYKONTFLAG As Integer = 0
        Public STKFIYODEKOD As String = ""
    End Class

    ''' <summary>
    ''' Dimension row of a stock card, held in STKKART.LISTSTKEBAT: seven quantity and unit pairs.
    ''' InsertEbat writes module 1, subject 1, the card's STKKOD and a running line number with
    ''' it.
    ''' </summary>
    Public Class EBATLAR
        Public EBATMIK1 As Decimal = 0
        Public EBATBIR1 As String = ""
        Public EBATMIK2 As Decimal = 0
        Public EBATBIR2 As String = ""
        Public EBATMIK3 As Decimal = 0
        Public EBATBIR3 As String = ""
        Public EBATMIK4 As Decimal = 0
        Public EBATBIR4 As String = ""
        Public EBATMIK5 As Decimal = 0
        Public EBATBIR5 As String = ""
        Public EBATMIK6 As Decimal = 0
        Public EBATBIR6 As String = ""
        Public EBATMIK7 As Decimal = 0
        Public EBATBIR7 As String = ""
    End Class

    ''' <summary>
    ''' Generic extra-value row for a stock card: one of the GEN value slots carries the data.
    ''' InsertGenelOzellikler writes it under module 1 and subject 1.
    ''' </summary>
    Public Class TSTKGENEL
        Public GENSTKKOD As String = ""
        Public GENINT As Integer = 0
        Public GENSTR As String = ""
        Public GENDBL As Decimal = 0
        Public GENDATE As Date = "01.01.1900"
    End Class

    ''' <summary>
    ''' Order and production reservation limits of a stock card per depot, held in
    ''' STKKART.LISTREZERV. InsertStkRezerv writes the card's STKKOD with it.
    ''' </summary>
    Public Class STKREZERV
        Public STKREZDEPKOD As String = ""
        Public STKREZGIRSIPTEMGUN As Integer = 0
        Public STKREZGIRSIPTESGUN As Integer = 0
        Public STKREZGIRSIPMIKFLAG As Integer = 0
        Public STKREZGIRSIPMINMIK As Decimal = 0
        Public STKREZGIRSIPMAXMIK As Decimal = 0
        Public STKREZGIRSIPTUTFLAG As Integer = 0
        Public STKREZGIRSIPMINTUT As Decimal = 0
        Public STKREZGIRSIPMAXTUT As Decimal = 0
        Public STKREZCIKSIPTEMGUN As Integer = 0
        Public STKREZCIKSIPTESGUN As Integer = 0
        Public STKREZCIKSIPMIKFLAG As Integer = 0
        Public STKREZCIKSIPMINMIK As Decimal = 0
        Public STKREZCIKSIPMAXMIK As Decimal = 0
        Public STKREZCIKSIPTUTFLAG As Integer = 0
        Public STKREZCIKSIPMINTUT As Decimal = 0
        Public STKREZCIKSIPMAXTUT As Decimal = 0
        Public STKREZGIRURTTEMGUN As Integer = 0
        Public STKREZGIRURTTESGUN As Integer = 0
        Public STKREZGIRURTMIKFLAG As Integer = 0
        Public STKREZGIRURTMINMIK As Decimal = 0
        Public STKREZGIRURTMAXMIK As Decimal = 0
        Public STKREZGIRURTTUTFLAG As Integer = 0
        Public STKREZGIRURTMINTUT As Decimal = 0
        Public STKREZGIRURTMAXTUT As Decimal = 0
        Public STKREZCIKURTTEMGUN As Integer = 0
        Public STKREZCIKURTTESGUN As Integer = 0
        Public STKREZCIKURTMIKFLAG As Integer = 0
        Public STKREZCIKURTMINMIK As Decimal = 0
        Public STKREZCIKURTMAXMIK As Decimal = 0
        Public STKREZCIKURTTUTFLAG As Integer = 0
        Public STKREZCIKURTMINTUT As Decimal = 0
        Public STKREZCIKURTMAXTUT As Decimal = 0
    End Class

    ''' <summary>
    ''' Stock slip header. STKHARLIST holds its lines. InsertStokFis writes GCFLAG, KAYONC, DEPO,
    ''' OZELFIS and IADE from the slip type, so the values set here for those are not saved.
    ''' </summary>
    Public Class STKFIS
        ''' <summary>
        ''' Slip date. InsertStokFis writes it as yyyyMMdd text.
        ''' </summary>
        Public STKFISTAR As Date = "01.01.1900"
        ''' <summary>
        ''' 0 for a new slip; InsertStokFis then takes the next reference number. A non-zero value
        ''' deletes and rewrites that slip.
        ''' </summary>
        Public STKFISREFNO As Integer = 0
        Public STKFISTIPI As Integer = 0
        Public STKFISGCFLAG As Integer = 0
        Public STKFISKAYONC As Integer = 0
        Public STKFISDEPO As Integer = 0
        Public STKFISOZELFIS As Integer = 0
        Public STKFISIADE As Integer = 0
        Public STKFISKAYNAK As Integer = 0
        Public STKFISCARKOD As String = ""
        Public STKFISREFNO2 As Integer = 0
        Public STKFISANADEPO As String = ""
        Public STKFISKARDEPO As String = ""
        Public STKFISOZKOD1 As String = ""
        Public STKFISOZKOD2 As String = ""
        Public STKFISOZKOD3 As String = ""
        Public STKFISACIKLAMA1 As String = ""
        Public STKFISACIKLAMA2 As String = ""
        Public STKFISACIKLAMA3 As String = ""
        ''' <summary>
        ''' Left "", InsertStokFis takes the next document number of the slip type.
        ''' </summary>
        Public STKFISEVRAKNO1 As String = ""
        Public STKFISEVRAKNO2 As String = ""
        Public STKFISEVRAKNO3 As String = ""
        Public STKFISDOVTAR As Date = "01.01.1900"
        Public STKFISPARTIKOD As String = ""
        Public STKFISMASMER As String = ""
        Public STKFISTOPBTUT As Decimal = 0
        Public STKFISTOPNTUT As Decimal = 0
        Public STKFISTOPKTUT As Decimal = 0
        Public STKFISSEVNO As Integer = 0
        Public STKFISISYKOD As String = ""
        Public STKFISOTVFLAG As Integer = 0
        Public STKFISTOPOTV As Decimal = 0
        Public STKFISDOVKOD As String = ""
        Public STKFISDOVTUR As String = ""
        Public STKFISDOVKUR As Decimal = 0
        Public STKFISDOVTOP As Decimal = 0
        Public STKFISTRNTAR As Date = "01.01.1900"
        Public STKFISTRNREFNO As Integer = 0
        Public STKFISTRNTIPI As Integer = 0
        Public STKFISDISTIP As Integer = 0
        Public STKFISDISKOD As String = ""
        Public STKFISMUHREFNO As Integer = 0

        ''' <summary>
        ''' Slip lines. InsertStokFis loops over it without a Nothing check, so it starts empty.
        ''' </summary>
        Public STKHARLIST As New List(Of STKHAR)
    End Class

    ''' <summary>
    ''' One stock slip line, held in STKFIS.STKHARLIST. Where ANADEPO, KARDEPO, MASMER, DOVKOD or
    ''' CARKOD is left "", InsertStokFis uses the header's value.
    ''' </summary>
    Public Class STKHAR
        Public STKHARCARKOD As String = ""
        Public STKHARANADEPO As String = ""
        Public STKHARKARDEPO As String = ""
        Public STKHARSTKKOD As String = ""
        Public STKHARSTKCINS As String = ""
        Public STKHARSTKBRM As String = ""
        Public STKHARBARKOD As String = ""
        Public STKHAROZDESKOD As String = ""
        Public STKHARBENZERKOD As String = ""
        Public STKHARMIKTAR As Decimal = 0
        Public STKHARMIKTAR2 As Decimal = 0
        Public STKHARMIKTAR3 As Decimal = 0
        Public STKHARMIKTAR4 As Decimal = 0
        Public STKHARMIKTAR5 As Decimal = 0
        Public STKHARFIYAT As Decimal = 0
        Public STKHARDOVKOD As String = ""
        Public STKHARDOVTUR As String = ""
        Public STKHARDOVTUTAR As Decimal = 0
        Public STKHAROZKOD As String = ""
        Public STKHARACIKLAMA As String = ""
        Public STKHARKDVYUZ As Decimal = 0
        Public STKHARISKYUZ1 As Decimal = 0
        Public STKHARISKYUZ2 As Decimal = 0
        Public STKHARISKYUZ3 As Decimal = 0
        Public STKHARISKYUZ4 As Decimal = 0
        Public STKHARISKYUZ5 As Decimal = 0
        Public STKHARISKYTUT1 As Decimal = 0
        Public STKHARISKYTUT2 As Decimal = 0
        Public STKHARISKYTUT3 As Decimal = 0
        Public STKHARISKYTUT4 As Decimal = 0
        Public STKHARISKYTUT5 As Decimal = 0
        Public STKHARISKGTUT1 As Decimal = 0
        Public STKHARISKGTUT2 As Decimal = 0
        Public STKHARISKGTUT3 As Decimal = 0
        Public STKHARISKGTUT4 As Decimal = 0
        Public STKHARISKGTUT5 As Decimal = 0
        Public STKHARVADETAR As Date = "01.01.1900"
        Public STKHARACIKLAMA1 As String = ""
        Public STKHARACIKLAMA2 As String = ""
        Public STKHARACIKLAMA3 As String = ""
        Public STKHARPARTINO As String = ""
        Public STKHARMASMER As String = ""
        Public STKHARSERINO1 As String = ""
        Public STKHARSERINO2 As String = ""
        Public STKHARRB1 As Integer = 0
        Public STKHARRB2 As Integer = 0
        Public STKHARRB3 As Integer = 0
        Public STKHARRB4 As Integer = 0
        Public STKHARRB5 As Integer = 0
        Public STKHARFIYTIP As String = ""
        ''' <summary>
        ''' InsertStokFis numbers the lines itself from 1.
        ''' </summary>
        Public STKHARSIRANO As Integer = 0
        Public STKHARTOPLAMMAS As Decimal = 0
        Public STKHARMALIYET As Decimal = 0
        Public STKHAROTVORAN As Decimal = 0
        Public STKHAROTVFIYAT As Decimal = 0
        Public STKHARTOPOTV As Decimal = 0
        Public STKHARDOVFIYAT As Decimal = 0
        Public STKHAREBTEN As Decimal = 0
        Public STKHAREBTBOY As Decimal = 0
        Public STKHAREBTYUK As Decimal = 0
        Public STKHAREBTHCM As Decimal = 0
        Public STKHAREBTAGR As Decimal = 0
        Public STKHAREKCHAR1 As String = ""
        Public STKHAREKCHAR2 As String = ""
        Public STKHAREKINT1 As Integer = 0
        Public STKHAREKINT2 As Integer = 0
        Public STKHAREKDATE1 As Date = "01.01.1900"
        Public STKHAREKDATE2 As Date = "01.01.1900"
        Public STKHAREKTUT1 As Decimal = 0
        Public STKHAREKTUT2 As Decimal = 0
        Public STKHAREKMIK1 As Decimal = 0
        Public STKHAREKMIK2 As Decimal = 0
        Public STKHAREKDOVTUT1 As Decimal = 0
        Public STKHAREKDOVTUT2 As Decimal = 0
        Public STKHAREKORAN1 As Decimal = 0
        Public STKHAREKORAN2 As Decimal = 0
        Public STKHARDOVKUR As Decimal = 0
        Public STKHARDISTIP As Integer = 0
        Public STKHARDISKOD As String = ""
    End Class

    ''' <summary>
    ''' Goods receipt header. MALHAREKET holds its lines.
    ''' </summary>
    Public Class TMALFIS_KABUL
        ''' <summary>
        ''' Identity of the header. Above 0 the old slip and its lines are deleted first; the new
        ''' identity is then set on every line.
        ''' </summary>
        Public MALFISID As Integer = 0
        Public MALFISTAR As Date = "01.01.1900"
        Public MALFISIRSTAR As Date = "01.01.1900"
        Public MALFISIRSNO As String = ""
        Public MALFISCARKOD As String = ""
        Public MALFISCARUNVAN As String = ""
        Public MALFISTSLMEDEN As String = ""
        Public MALFISTSLMALAN As String = ""
        Public MALFISACIKLAMA1 As String = ""
        Public MALFISACIKLAMA2 As String = ""
        Public MALFISACIKLAMA3 As String = ""
        Public MALFISOZKOD1 As String = ""
        Public MALFISOZKOD2 As String = ""
        Public MALFISOZKOD3 As String = ""
        Public MALFISILKTAR As Date = "01.01.1900"
        Public MALFISSONTAR As Date = "01.01.1900"
        Public MALFISILKKULKOD As String = ""
        Public MALFISSONKULKOD As String = ""

        ''' <summary>
        ''' Receipt lines. CreateMalKabul loops over it without a Nothing check, so it starts empty.
        ''' </summary>
        Public MALHAREKET As New List(Of TMALHAR_KABUL)
    End Class

    ''' <summary>
    ''' One goods receipt line, held in TMALFIS_KABUL.MALHAREKET. The condition columns
    ''' (PASLANMA to BOYAKAPLAMA) are text.
    ''' </summary>
    Public Class TMALHAR_KABUL
        Public MALFISID As Integer = 0
        Public MALHARTAR As Date = "01.01.1900"
        Public MALHARSERINO As String = ""
        Public MALHARTAKIPNO As String = ""
        Public MALHARSTKKOD As String = ""
        Public MALHARSTKCINS As String = ""
        Public MALHARDEPOKOD As String = ""
        Public MALHARMIKTAR As Decimal = 0
        Public MALHARMIKTAR2 As Decimal = 0
        Public MALHARMIKTAR3 As Decimal = 0
        Public MALHARMIKTAR4 As Decimal = 0
        Public MALHARMIKTAR5 As Decimal = 0
        Public MALHARKALMIKTAR As Decimal = 0
        Public MALHARPASLANMA As String = ""
        Public MALHARMARULLANMA As String = ""
        Public MALHARDALGALANMA As String = ""
        Public MALHARKOROZYON As String = ""
        Public MALHARDEFORMASYON As String = ""
        Public MALHARAMBALAJDURUMU As String = ""
        Public MALHARBOYAKAPLAMA As String = ""
    End Class

End Class
End Namespace
