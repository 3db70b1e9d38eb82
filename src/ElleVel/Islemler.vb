' Holds process-wide application state as shared members of one class and its nested classes: a
' database command, values for the signed-in user, lists of companies and periods, document folder
' paths and field-width settings. Nothing here runs logic; other code assigns these members and
' later code reads them, so any read before assignment sees the declared default. String fields
' with an initializer start empty, and those without one start as Nothing. TicariConfig is the
' exception, with instance properties, so each instance carries its own settings.
Imports ElleVel.Obredex
Imports System.IO
Imports System.Windows.Forms
Imports EPDM.Interop.epdm

Namespace Global.ElleVel
''' <summary>
''' Every member is Shared, so one copy exists per application domain; a value set by one form or
''' thread is seen by all others, and nothing here synchronizes access.
''' </summary>
Public Class Islemler
    ''' <summary>
    ''' Starts as Nothing, so code must assign a command before using it or member access throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Command As SqlClient.SqlCommand = Nothing
    Public Shared Debug As Boolean = False
    ''' <summary>
    ''' Declared together without initializers, so all of these start as Nothing; the &amp; operator
    ''' treats Nothing as empty, but calling a String member such as Length before assignment
    ''' throws.
    ''' </summary>
    Public Shared ApplicationName, MESName, IKName, LayoutPath, KulKod, KulAdi, KulSifre, KulDepartman, SirketName, SirketKodu, MasterName, MasterNameNetsis As String
    ''' <summary>
    ''' These two paths start as empty strings, so unlike the fields above they are safe for String
    ''' members before assignment.
    ''' </summary>
    Public Shared ApplicationPath As String = ""
    Public Shared ApplicationServerPath As String = ""
    Public Shared KulSevNo As Integer
    Public Shared CalismaTarihi As Date
    ''' <summary>
    ''' As New in a multi-name declaration gives each of the four names its own empty DataTable, so
    ''' they never share rows.
    ''' </summary>
    Public Shared DtKullanicilar, DtKullanicilarAktif, DtPersonel, DtPlasiyerler As New DataTable
    ''' <summary>
    ''' This field and ParamControls have no initializer and stay Nothing until assigned.
    ''' </summary>
    Public Shared Controls As Obredex.Yetki.Controls
    Public Shared EntegratorType As Obredex.Enums.EnumsEntegrator = Obredex.Enums.EnumsEntegrator.Yok
    Public Shared ParamControls As Obredex.Params.Controls
    ''' <summary>
    ''' These lists are created once, empty, at type initialization; because they are shared,
    ''' loading them again appends to the same list and nothing here removes duplicates.
    ''' </summary>
    Public Shared Sirkets As New List(Of String)
    Public Shared Config As New List(Of Obredex.Lisans.Config)
    Public Shared Donems As New List(Of String)
    Public Shared Donem As String

    Public Shared Uygulama As Obredex.Enums.Uygulama = Obredex.Enums.Uygulama.Eta


    ''' <summary>
    ''' Reached through the outer class, as Islemler.Ozellikler.HazKod; FormStatus starts at 1 while
    ''' each string starts empty.
    ''' </summary>
    Public Class Ozellikler
        Public Shared HazKod As String = ""
        Public Shared KontKod As String = ""
        Public Shared OnayKod As String = ""
        Public Shared MasrafMerkezi As String = ""
        Public Shared IsyeriKodu As String = ""
        Public Shared FormStatus As Integer = 1
    End Class

    ''' <summary>
    ''' Only one user's values exist at a time, so loading another user overwrites them; integer
    ''' fields start at 0 and both Image fields start as Nothing.
    ''' </summary>
    Public Class KulInfo
        Public Shared KULOZELKOD1 As String = ""
        Public Shared KULOZELKOD2 As String = ""
        Public Shared KULOZELKOD3 As String = ""
        Public Shared KULOZELKOD4 As String = ""
        Public Shared KULOZELKOD5 As String = ""
        Public Shared KULACIKLAMA1 As String = ""
        Public Shared KULACIKLAMA2 As String = ""
        Public Shared KULACIKLAMA3 As String = ""
        Public Shared KULACIKLAMA4 As String = ""
        Public Shared KULACIKLAMA5 As String = ""
        Public Shared KULLISAN As String = ""
        Public Shared KULGRUPKOD As String = ""
        Public Shared KULMAILADI As String = ""
        Public Shared KULMAIL As String = ""
        Public Shared KULMAILSIFRE As String = ""
        Public Shared KULMAILPORT As String = ""
        Public Shared KULMAILHOST As String = ""
        Public Shared KULMAILSSL As Integer = 0
        Public Shared KULMAILIMZA As String = ""
        Public Shared KULYONETICI As Integer = 0
        Public Shared KULADMIN As Integer = 0
        Public Shared KULYETKIKOD As Integer = 0
        Public Shared KULYETKIKODMOBIL As Integer = 0 '2.lik Mobil Yetki
        Public Shared KULFOTO As Image
        Public Shared KULBANNER As Image
        Public Shared KULKISITKOD As String = ""
        Public Shared KULTEMA As String = ""
        Public Shared KULGOREV As String = ""
    End Class

    ''' <summary>
    ''' Each New TicariConfig is an independent set of settings defaulting to empty strings, 0 for
    ''' the timeouts and the Sql connection type.
    ''' </summary>
    Public Class TicariConfig
        Public Property TicariDataSource As String = ""
        Public Property TicariInitialCatalog As String = ""
        Public Property TicariConnectionType As Obredex.Enums.ConnectionType = Obredex.Enums.ConnectionType.Sql
        Public Property TicariTimeOut As Integer = 0
        Public Property TicariUserId As String = ""
        Public Property TicariUserPassword As String = ""
        Public Property TicariMasterName As String = ""
        Public Property TicariSirketName As String = ""
        Public Property TicariEntegratorTip As String = ""
        Public Property TicariUygulamaTipi As String = ""
        Public Property TicariUygulamaPath As String = ""
        Public Property TicariChatIP As String = ""
        Public Property TicariChatPORT As String = ""
        Public Property LantekDataSource As String = ""
        Public Property LantekInitialCatalog As String = ""
        Public Property LantekUserId As String = ""
        Public Property LantekUserPassword As String = ""
        Public Property LantekLantekName As String = ""
        Public Property HizliSatisObredexName As String = ""
        Public Property HizliSatisSqlUser As String = ""
        Public Property HizliSatisSqlPass As String = ""
        Public Property HizliSatisServerName As String = ""
        Public Property HizliSatisAnaServerName As String = ""
        Public Property HizliSatisAnaSqlUser As String = ""
        Public Property HizliSatisAnaSqlPass As String = ""
        Public Property HizliSatisAnaObredexName As String = ""
        Public Property HizliSatisOkc As Integer = 0
        Public Property IkName As String = ""
        Public Property DemirbasObredexName As String = ""
        Public Property DemirbasSirketName As String = ""
        Public Property BulutDataSource As String = ""
        Public Property BulutInitialCatalog As String = ""
        Public Property BulutConnectionType As Obredex.Enums.ConnectionType = Obredex.Enums.ConnectionType.Sql
        Public Property BulutTimeOut As Integer = 0
        Public Property BulutUserId As String = ""
        Public Property BulutUserPassword As String = ""
        Public Property BulutMasterName As String = ""
        Public Property BulutSirketName As String = ""
        Public Property BulutUrl As String = ""
    End Class


    ''' <summary>
    ''' LantekCommand is a SqlConnection created without a connection string, which must be set
    ''' before Open is called; the three strings start as Nothing.
    ''' </summary>
    Public Class Lantek
        Public Shared LantekCommand As New SqlClient.SqlConnection
        Public Shared LantekName As String
        Public Shared LantekFilePath As String
        Public Shared CustomerFilePath As String
    End Class

    ''' <summary>
    ''' Inside Islemler the unqualified name Path resolves to this nested class rather than
    ''' System.IO.Path, so file-path helpers must be written fully qualified. None of these folders
    ''' has an initializer, so each is Nothing until assigned.
    ''' </summary>
    Public Class Path
        Public Shared DizaynPath As String

        Public Shared ServisDocumentPath As String
        Public Shared StokDocumentPath As String
        Public Shared CariDocumentPath As String
        Public Shared BankaDocumentPath As String
        Public Shared KasaDocumentPath As String
        Public Shared CrmDocumentPath As String
        Public Shared KaliteDocumentPath As String
        Public Shared KaliteUygunsuzlukPath As String
        Public Shared KaliteNDTPath As String
        Public Shared KaliteToplantiPath As String
        Public Shared KaliteDOFPath As String
        Public Shared KaliteIsilDocumentPath As String
        Public Shared KaliteIsilIsEmriDocumentPath As String
        Public Shared KaliteSertifikaPath As String
        Public Shared KaliteBakimPath As String
        Public Shared KaliteKalibrasyonPath As String
        Public Shared FuarDocumentPath As String
        Public Shared SiparisPath As String
        Public Shared SiparisSikayetPath As String
        Public Shared PartiPath As String
        Public Shared TeklifPath As String
        Public Shared ServisTeklifPath As String
        Public Shared IseAlimPath As String
        Public Shared InsanKaynaklariPath As String
        Public Shared SatinalmaPath As String
        Public Shared OnlineMutabakat As String
        Public Shared KurumsalRaporlama As String

        Public Shared EFaturaGelenDocumentPath As String
        Public Shared EFaturaGelenPaketDocumentPath As String
        Public Shared EFaturaGelenOnayBekleyenDocumentPath As String
        Public Shared EFaturaGelenKabulEdilenDocumentPath As String
        Public Shared EFaturaGelenRedEdilenDocumentPath As String
        Public Shared EFaturaGelenArsivlenenDocumentPath As String

        Public Shared EFaturaGidenDocumentPath As String
        Public Shared EFaturaGidenMuhursuzXmlDocumentPath As String
        Public Shared EFaturaGidenMuhurluXmlDocumentPath As String
        Public Shared EFaturaGidenPaketDocumentPath As String
        Public Shared EFaturaGidenArsivlenenDocumentPath As String
        Public Shared EFaturaGidenEArsivGelenDocumentPath As String

        Public Shared EIrsaliyeGelenDocumentPath As String
        Public Shared EIrsaliyeGidenDocumentPath As String

        Public Shared TESTPATH As String
        Public Shared UretimReceteDocumentPath As String
        Public Shared UretimEmriDocumentPath As String
        Public Shared BildirimPath As String
        Public Shared MAGTeknikServisDocumentPath As String
        Public Shared MasrafPath As String

    End Class

    ''' <summary>
    ''' Shared auto-properties typed as String, each Nothing until set; code needing a numeric width
    ''' must convert the value itself.
    ''' </summary>
    Public Class HaneBoy
        Public Shared Property Miktar As String
        Public Shared Property Fiyat As String
        Public Shared Property Tutar As String
        Public Shared Property DovizKur As String
        Public Shared Property DovizFiyat As String
        Public Shared Property DovizTutar As String
    End Class
End Class

End Namespace
