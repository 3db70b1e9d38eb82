Namespace Data.PrileZo.Models
''' <summary>
''' A nested class has no tie to an instance of its outer class, so TALEP and SATKART objects are
''' created on their own and carry neither SirketName nor KulAdi. Only a type deriving from
''' ModelSatinalmaGrup can read those two, because they are Protected.
''' </summary>
Public Class ModelSatinalmaGrup
    ''' <summary>
    ''' ManegeSatinalma reads these as its own names. Both are copied from Islemler when the
    ''' instance is created; the constructor that takes a company name then overwrites SirketName,
    ''' and KulAdi is never set by the manager, so it stays the user name current at creation.
    ''' </summary>
    Protected Property SirketName As String = Islemler.SirketName
    Protected Property KulAdi As String = Islemler.KulAdi

    ''' <summary>
    ''' Every property starts with a value other than Nothing: 0, an empty string or the 1900 date.
    ''' A fresh TALEP therefore never yields Nothing unless a caller assigns Nothing to one of its
    ''' String properties.
    ''' </summary>
    Public Class TALEP
        Public Property TALID As Integer = 0
        Public Property TALNO As String = ""
        ''' <summary>
        ''' The String literal is converted to a Date each time an instance is created, which
        ''' requires Option Strict Off. Because day and month are both 01, the result is the same
        ''' whether the current culture puts the day or the month first.
        ''' </summary>
        Public Property TALTAR As Date = "01.01.1900"
        Public Property TALTALEPTAR As Date = "01.01.1900"
        Public Property TALTALEPEDEN As String = ""
        Public Property TALBIRIMAMIRI As String = ""
        Public Property TALKODTIP As Integer = 0
        Public Property TALSTKKOD As String = ""
        Public Property TALSTKCINS As String = ""
        Public Property TALSTKBRM As String = ""
        ''' <summary>
        ''' No property here is computed from another. The quantities, the price and the totals in
        ''' TALTOPBRMAGR and TALTOPAGR hold only what the caller assigns, and this class keeps no
        ''' rule between them.
        ''' </summary>
        Public Property TALMIKTAR As Decimal = 0
        Public Property TALSTKBRM2 As String = ""
        Public Property TALMIKTAR2 As Decimal = 0
        Public Property TALFIYAT As Decimal = 0
        Public Property TALDOVTUR As String = ""
        Public Property TALDEPO As String = ""
        Public Property TALCARKOD As String = ""
        Public Property TALCARUNVAN As String = ""
        Public Property TALACIKLAMA As String = ""
        Public Property TALKAYNAK As Integer = 0
        Public Property TALKAYNAKID As Integer = 0
        Public Property TALMLZMATERYAL As String = ""
        Public Property TALMLZSEKLI As Integer = 0
        Public Property TALMLZOZKUTLE As Decimal = 0
        Public Property TALEBT0 As Decimal = 0
        Public Property TALEBT1 As Decimal = 0
        Public Property TALEBT2 As Decimal = 0
        Public Property TALEBT3 As Decimal = 0
        Public Property TALTOPBRMAGR As Decimal = 0
        Public Property TALTOPAGR As Decimal = 0
        Public Property TALONCARKOD As String = ""
        Public Property TALONCARUNVAN As String = ""
        Public Property TALONCARTIP As Integer = 0
        Public Property TALACIKLAMA1 As String = ""
        Public Property TALACIKLAMA2 As String = ""
        Public Property TALACIKLAMA3 As String = ""
        Public Property TALOZKOD1 As String = ""
        ''' <summary>
        ''' Like TALTAR and TALTALEPTAR, this defaults to the 1900 date rather than Nothing. Date is
        ''' a value type, so an unset date can only be recognised by comparing it with that value.
        ''' </summary>
        Public Property TALSATONTAR As Date = "01.01.1900"
        Public Property TALSIRKET As String = ""
        Public Property TALMLZMARKA As String = ""
        Public Property TALMLZKALITE As String = ""
        Public Property TALMLZMEKANIK As String = ""
        Public Property TALTAKIPNO As String = ""
        Public Property TALDEPARTMAN As String = ""
        Public Property TALESKIID As Integer = 0
        ''' <summary>
        ''' Not a SATTALEP column: the state recorded in the activity row when the request is
        ''' inserted.
        ''' </summary>
        Public Property TALDURUM As Enums.SatinAlmaTalepleri = Enums.SatinAlmaTalepleri.TalepOlusturuldu
    End Class

    ''' <summary>
    ''' SATKART combines its own scalar fields with four lists whose element types belong to
    ''' Eta.Models.ModelCariGrup. Any change to those classes changes what a SATKART carries.
    ''' </summary>
    Public Class SATKART
        Public Property SATKOD As String = ""
        Public Property SATUNVAN As String = ""
        Public Property SATUNVAN2 As String = ""
        Public Property SATUNVAN3 As String = ""
        Public Property SATYETKILI As String = ""
        Public Property SATYETKILI2 As String = ""
        Public Property SATYETKILI3 As String = ""
        Public Property SATOZKOD1 As String = ""
        Public Property SATOZKOD2 As String = ""
        Public Property SATOZKOD3 As String = ""
        Public Property SATOZKOD4 As String = ""
        Public Property SATOZKOD5 As String = ""
        Public Property SATDOVKOD1 As String = ""
        Public Property SATDOVTUR1 As String = ""
        Public Property SATDOVKOD2 As String = ""
        Public Property SATDOVTUR2 As String = ""
        Public Property SATDOVKOD3 As String = ""
        Public Property SATDOVTUR3 As String = ""
        Public Property SATDOVKOD4 As String = ""
        Public Property SATDOVTUR4 As String = ""
        Public Property SATDOVKOD5 As String = ""
        Public Property SATDOVTUR5 As String = ""
        Public Property SATVERDAIRE As String = ""
        Public Property SATVERHESNO As String = ""
        Public Property SATOZELKARTNO As String = ""
        Public Property SATODASICILNO As String = ""
        Public Property SATACIK1 As String = ""
        Public Property SATACIK2 As String = ""
        Public Property SATACIK3 As String = ""
        Public Property SATACIK4 As String = ""
        Public Property SATACIK5 As String = ""
        Public Property SATCALFLAG As Integer = 0
        Public Property SATDERECE As String = ""
        Public Property SATUYARI As String = ""
        Public Property SATISKYUZ As Decimal = 0
        Public Property SATMUAFGUN As Integer = 0
        Public Property SATTAHSILKOD As String = ""
        Public Property SATTAHSILACK As String = ""
        Public Property SATKREDILIMIT As Decimal = 0
        Public Property SATRISKLIMIT As Decimal = 0
        Public Property SATSIPALIMLIMIT As Decimal = 0
        Public Property SATSIPSATIMLIMIT As Decimal = 0
        Public Property SATHESAPGUN As Integer = 0
        Public Property SATVADENO As String = ""
        Public Property SATODEPLANGRUPNO As String = ""
        Public Property SATTAKSITGRUPNO As String = ""
        ''' <summary>
        ''' Uses the same 1900 default as the other date properties in this file, including
        ''' SATEKDATE1 and SATEKDATE2.
        ''' </summary>
        Public Property SATMUTABAKATTAR As Date = "01.01.1900"
        Public Property SATMUTABAKATTUT As Decimal = 0
        Public Property SATGRUPKODU As String = ""
        Public Property SATSEKTORKODU As String = ""
        Public Property SATBOLGEKODU As String = ""
        Public Property SATSTKALISFIYNO As String = ""
        Public Property SATSTKSATISFIYNO As String = ""
        Public Property SATLISFIYNO As String = ""
        Public Property SATKEFILKODU1 As String = ""
        Public Property SATKEFILKODU2 As String = ""
        Public Property SATKEFILKODU3 As String = ""
        Public Property SATKEFILKODU4 As String = ""
        Public Property SATKEFILKODU5 As String = ""
        Public Property SATMUHTIPI As Integer = 0
        Public Property SATMUHKODU As String = ""
        Public Property SATYAZADRNO As Integer = 0
        Public Property SATFATADRNO As Integer = 0
        Public Property SATIRSADRNO As Integer = 0
        ''' <summary>
        ''' SATBORCTOP, SATALACAKTOP and SATBAKIYE, like the SATOZEL totals further down, are plain
        ''' stored values; this class derives none of them from another.
        ''' </summary>
        Public Property SATBORCTOP As Decimal = 0
        Public Property SATALACAKTOP As Decimal = 0
        Public Property SATBAKIYE As Decimal = 0
        Public Property SATKREDIDOVKOD As String = ""
        Public Property SATKREDIDOVTUR As String = ""
        Public Property SATRISKDOVKOD As String = ""
        Public Property SATRISKDOVTUR As String = ""
        Public Property SATTEMINATTUT As Decimal = 0
        Public Property SATTEMDOVKOD As String = ""
        Public Property SATTEMDOVTUR As String = ""
        Public Property SATGRUPKOD As String = ""
        Public Property SATKARALISTEFLAG As Integer = 0
        Public Property SATKARALISTEACK As String = ""
        Public Property SATSEVNO As Integer = 0
        Public Property SATGIRIRSTOP As Decimal = 0
        Public Property SATCIKIRSTOP As Decimal = 0
        Public Property SATGIRSIPTOPTUT As Decimal = 0
        Public Property SATCIKSIPTOPTUT As Decimal = 0
        Public Property SATGIRSIPTUTFLAG As Integer = 0
        Public Property SATGIRSIPMINTUT As Decimal = 0
        Public Property SATGIRSIPMAXTUT As Decimal = 0
        Public Property SATCIKSIPTUTFLAG As Integer = 0
        Public Property SATCIKSIPMINTUT As Decimal = 0
        Public Property SATCIKSIPMAXTUT As Decimal = 0
        Public Property SATOZELBORCTOP As Decimal = 0
        Public Property SATOZELALACAKTOP As Decimal = 0
        Public Property SATOZELBAKIYE As Decimal = 0
        Public Property SATEKCHAR1 As String = ""
        Public Property SATEKCHAR2 As String = ""
        Public Property SATEKINT1 As Integer = 0
        Public Property SATEKINT2 As Integer = 0
        Public Property SATEKDATE1 As Date = "01.01.1900"
        Public Property SATEKDATE2 As Date = "01.01.1900"
        Public Property SATEKDBL1 As Decimal = 0
        Public Property SATEKDBL2 As Decimal = 0
        ''' <summary>
        ''' Each list starts empty on every new SATKART, so callers can Add without a null check.
        ''' The setter still lets a caller replace a list with Nothing or share one list between two
        ''' objects.
        ''' </summary>
        Public Property LISTADRESLER As List(Of Eta.Models.ModelCariGrup.ADRESLER) = New List(Of Eta.Models.ModelCariGrup.ADRESLER)
        Public Property LISTMUHKONTROL As List(Of Eta.Models.ModelCariGrup.MUHKONTROL) = New List(Of Eta.Models.ModelCariGrup.MUHKONTROL)
        Public Property LISTKIMLIKLER As List(Of Eta.Models.ModelCariGrup.KIMLIKLER) = New List(Of Eta.Models.ModelCariGrup.KIMLIKLER)
        Public Property LISTSTKTEDARIK As List(Of Eta.Models.ModelCariGrup.STKTEDARIK) = New List(Of Eta.Models.ModelCariGrup.STKTEDARIK)
    End Class
End Class
End Namespace
