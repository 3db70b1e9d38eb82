Imports System.Data.SqlClient
Imports ObredexResources.Localization

Namespace Yetki
''' <summary>
''' Loads a user group's permission rows once, at construction, into DtYetki. Each public check maps
''' a module to a fixed module number and passes its enum argument as the topic number. Users
''' flagged KULYONETICI or KULADMIN pass every check without a lookup.
''' </summary>
Public Class Controls

    ''' <summary>
    ''' Created by its field initializer, which runs before either constructor body, so it already
    ''' exists when NewMethod reports a load failure through Hata. It takes Islemler.ApplicationName
    ''' as that value stands at construction. YetkiMesaj later uses the same instance for the denial
    ''' message.
    ''' </summary>
    Private Msg As New Editors.Messages(Islemler.ApplicationName)
    ''' <summary>
    ''' Holds rows from the first query, or from the fallback query when the first one returned
    ''' nothing; rows are never added after construction.
    ''' </summary>
    Public DtYetki As New DataTable()
    ''' <summary>
    ''' Replaced by DtYetki.DefaultView once loading succeeds. YetkiMesaj overwrites its RowFilter
    ''' on every call, so the filter left on it is always the last check's.
    ''' </summary>
    Public DwYetki As New DataView()
    Private MasterName As String = ""

    ''' <summary>
    ''' Assigns the shared Islemler.MasterName before loading, so this query and every other reader
    ''' of Islemler.MasterName target that database from now on.
    ''' </summary>
    Public Sub New(YetkiGrupId As Integer, Command As SqlCommand, _MasterName as String)
        ' Must come before NewMethod, because both query texts read Islemler.MasterName at the
        ' moment they are built. Swapping the two lines would load from whatever database the
        ' shared value named before.
        Islemler.MasterName = _MasterName
        ' Both constructors end in this same call, so they differ only in whether the shared
        ' Islemler.MasterName is replaced first.
        NewMethod(YetkiGrupId, Command)
    End Sub

    ''' <summary>
    ''' Queries whatever database Islemler.MasterName already holds.
    ''' </summary>
    Public Sub New(YetkiGrupId As Integer, Command As SqlCommand)
        ' Islemler.MasterName keeps whatever an earlier caller left in it, for example a
        ' three-argument construction of another instance, and that shared value decides which
        ' database is read.
        NewMethod(YetkiGrupId, Command)
    End Sub

    ''' <summary>
    ''' Opens a separate connection built from the command's connection string; the passed command's
    ''' own connection is only read. Any failure is shown through Msg.Hata rather than thrown, so
    ''' the object is still constructed. If that happens before the view is assigned, DwYetki stays
    ''' the unbound view from the field initializer.
    ''' </summary>
    Public Sub NewMethod(YetkiGrupId As Integer, Command As SqlCommand)
        ' Sits before the Try, so a Command whose Connection is Nothing, or whose connection
        ' string SqlConnection rejects, raises its exception to the constructor's caller instead
        ' of reaching Msg.Hata.
        Dim baglan As New SqlConnection(Command.Connection.ConnectionString)
        Try
            If baglan.State = ConnectionState.Open Then
                baglan.Close()
            End If

            ' If opening fails, control jumps to the Catch with DtYetki still empty and DwYetki
            ' still unbound, and the Finally disposes the connection.
            baglan.Open()

            ' One command serves both queries; the single @SIRKOD parameter is added once, and the
            ' fallback only replaces its Value.
            Dim komut As New SqlCommand
            komut.Connection = baglan
            ' Tables are qualified as database..table using Islemler.MasterName. Because the WHERE
            ' clause tests T2 columns, TYETKI rows without a matching TYETKIBAG row are dropped,
            ' so only linked rights for this group and company are returned.
            komut.CommandText = "SELECT * FROM " & Islemler.MasterName & "..TYETKI T1 " & vbCrLf _
                    & "LEFT JOIN " & Islemler.MasterName & "..TYETKIBAG  T2 ON(T1.YETGRUPID=T2.YETBAGKISIT)" & vbCrLf _
                    & "WHERE T2.YETBAGRUPID='" & YetkiGrupId & "' AND T2.YETBAGSIRKOD=@SIRKOD"
            ' A Nothing company code is sent as an empty string, so the parameter always has a
            ' value.
            komut.Parameters.AddWithValue("@SIRKOD", If(Islemler.SirketKodu, ""))
            ' The adapter keeps komut as its SelectCommand, so each Fill runs whatever text and
            ' parameter value komut holds at that moment. Because baglan is already open, Fill
            ' uses it as is and leaves it open.
            Dim Adaptor As New SqlDataAdapter(komut)
            ' The first Fill also creates DtYetki's columns from the columns the joined query
            ' returns. YetkiMesaj later reads YETMODUL, YETKONU and YETDEGER by name, so those
            ' must be among them, and the fallback Fill writes into the same columns.
            Adaptor.Fill(Me.DtYetki)

            ' Fallback when nothing matched the company code: the same YETBAGSIRKOD column is
            ' tried against the company name instead. It only runs on an empty table, so the two
            ' result sets never mix.
            If DtYetki.Rows.Count = 0 Then
                ' As in the first query, the Integer group id is concatenated as digits inside
                ' quotes; group 7 gives T2.YETBAGRUPID='7'.
                komut.CommandText = "SELECT * FROM " & Islemler.MasterName & "..TYETKI T1 " & vbCrLf _
                    & "LEFT JOIN " & Islemler.MasterName & "..TYETKIBAG T2 ON(T1.YETGRUPID=T2.YETBAGKISIT)" & vbCrLf _
                    & "WHERE T2.YETBAGRUPID='" & YetkiGrupId & "' AND T2.YETBAGSIRKOD=@SIRKOD"
                ' The command text is identical, so only the parameter value changes between the
                ' two fills.
                komut.Parameters("@SIRKOD").Value = If(Islemler.SirketName, "")
                ' If the name lookup also matches nothing, DtYetki stays empty, so every later
                ' YetkiMesaj call finds no row and returns False. Only KULYONETICI or KULADMIN
                ' users then pass any check.
                Adaptor.Fill(Me.DtYetki)
            End If

            ' Covers the success path only; after an exception this line is skipped and the
            ' Dispose in Finally releases the connection instead.
            If baglan.State = ConnectionState.Open Then
                baglan.Close()
            End If

            ' Assigned after both fills so the view covers the final contents of DtYetki.
            DwYetki = DtYetki.DefaultView
        Catch ex As Exception
            ' Handling the error here lets construction complete; a caller can only see that
            ' loading failed by inspecting DtYetki or DwYetki.
            Msg.Hata(ex)

        Finally
            ' Runs on both the success and failure paths; disposing a connection already closed
            ' above is harmless.
            baglan.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Pattern shared by every module check below: the enum value becomes the topic number compared
    ''' with YETKONU. Renumbering an enum member therefore changes which stored right it reads.
    ''' </summary>
    Public Function Stok(YetkiKonu As Stok, Mesaj As Boolean) As Boolean
        ' The Catch rethrows, so any exception from reading KulInfo or from the lookup still
        ' propagates to the caller.
        Try
            ' Starts as denied; it turns True only through an administrator flag or a lookup that
            ' finds an allowing row.
            Dim islemdurum As Boolean = False
            ' Either flag grants access before the table is consulted. No denial message is shown,
            ' even if DtYetki is empty.
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            ' Must equal the YETMODUL value stored for this module; every check in this class uses
            ' a different number.
            Dim YetkiModul As Integer = 1

            ' When a flag already granted access, YetkiMesaj is skipped, so DwYetki's RowFilter
            ' keeps the previous check's value.
            If (islemdurum = False) Then
                ' Only reached for users who are not administrators.
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            ' True for administrators; otherwise exactly the value YetkiMesaj returned.
            Return islemdurum

        Catch ex As Exception
            ' Errors, for example from KulInfo or YetkiMesaj, reach the caller; unlike the
            ' constructor, nothing is shown here.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same steps as Stok with module 2; a Cari member whose value is 4 is filtered as YETMODUL='2'
    ''' AND YETKONU='4'.
    ''' </summary>
    Public Function Cari(YetkiKonu As Cari, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 2

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 3; a denial shows the same fixed message as every other module, since YetkiMesaj has
    ''' no per-module text.
    ''' </summary>
    Public Function Fatura(YetkiKonu As Fatura, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 3

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 4; Mesaj is passed through unchanged, so False returns the denial without any
    ''' message.
    ''' </summary>
    Public Function Muhasebe(YetkiKonu As Muhasebe, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 4

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 5; the enum type limits callers to CekSenet members, but the stored row is matched
    ''' only by the member's numeric value.
    ''' </summary>
    Public Function CekSenet(YetkiKonu As CekSenet, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 5

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 6; a topic with no row for module 6 denies, even when the same topic number is
    ''' allowed under another module.
    ''' </summary>
    Public Function Irsaliye(YetkiKonu As Irsaliye, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 6

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 7 closes the consecutive run 1 to 7; the checks that follow use 15 and higher.
    ''' </summary>
    Public Function Uretim(YetkiKonu As Uretim, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 7

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 15; a Depo member with value 2 filters YETMODUL='15' AND YETKONU='2'.
    ''' </summary>
    Public Function Depo(YetkiKonu As Depo, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 15

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 17; changing this constant would make the check read another module's stored rows.
    ''' </summary>
    Public Function Siparis(YetkiKonu As Siparis, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 17

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 38, directly followed by Banka's 39; the two are separate modules with separate rows.
    ''' </summary>
    Public Function Kasa(YetkiKonu As Kasa, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 38

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 39; a row whose YETDEGER is 0 denies exactly as a missing row does, including the
    ''' message when Mesaj is True.
    ''' </summary>
    Public Function Banka(YetkiKonu As Banka, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 39

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 41; non-administrators depend entirely on the rows already loaded, since nothing in
    ''' this check reloads DtYetki.
    ''' </summary>
    Public Function Hizmet(YetkiKonu As Hizmet, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 41

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 43; a Satinalma member with value 10 filters YETMODUL='43' AND YETKONU='10'.
    ''' </summary>
    Public Function Satinalma(YetkiKonu As Satinalma, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 43

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 122; the numbers are not in source order, so Kalite's 122 sits above Crm's 103 and
    ''' Teklif's 101.
    ''' </summary>
    Public Function Kalite(YetkiKonu As Kalite, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 122

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 103; the whole number is compared, so rows stored for 1003 never match this check.
    ''' </summary>
    Public Function Crm(YetkiKonu As Crm, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 103

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 101; Teklif and ObredexTeklif are separate checks with module numbers 101 and 1003.
    ''' </summary>
    Public Function Teklif(YetkiKonu As Teklif, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 101

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 1003, one of the two four-digit numbers in this class, together with
    ''' MAGTeknikServis's 1004.
    ''' </summary>
    Public Function ObredexTeklif(YetkiKonu As ObredexTeklif, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 1003

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 124; a Servis member with value 5 filters YETMODUL='124' AND YETKONU='5'.
    ''' </summary>
    Public Function Servis(YetkiKonu As Servis, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 124

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 127; an administrator gets True here without any row for 127 existing.
    ''' </summary>
    Public Function Finans(YetkiKonu As Finans, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 127

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 121, lower than Kalite's 122 though declared after it, so source order gives no hint
    ''' of the number.
    ''' </summary>
    Public Function Personel(YetkiKonu As Personel, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 121

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 129; IseAlim below uses 128, so the two numbers must not be swapped when editing.
    ''' </summary>
    Public Function Puantaj(YetkiKonu As Puantaj, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 129

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 128; an IseAlim member with value 1 filters YETMODUL='128' AND YETKONU='1'.
    ''' </summary>
    Public Function IseAlim(YetkiKonu As IseAlim, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 128

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 18, next to Siparis's 17 numerically though declared much later.
    ''' </summary>
    Public Function Demirbas(YetkiKonu As Demirbas, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 18

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 130; it begins the run 130 to 142 used by most of the checks that follow, in which
    ''' 134 does not appear.
    ''' </summary>
    Public Function YerlesimAnalizi(YetkiKonu As YerlesimAnalizi, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 130

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 131; the method, enum and parameter type all share the name Nestning as spelled.
    ''' </summary>
    Public Function Nestning(YetkiKonu As Nestning, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 131

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 135; with Mesaj True the message appears once per denied call, so repeated checks
    ''' repeat it.
    ''' </summary>
    Public Function Sevkiyat(YetkiKonu As Sevkiyat, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 135

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 136; a Parti member with value 3 filters YETMODUL='136' AND YETKONU='3'.
    ''' </summary>
    Public Function Parti(YetkiKonu As Parti, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 136

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 137; the check sets the filter on the view shared by all checks on this instance, so
    ''' it must not overlap another call.
    ''' </summary>
    Public Function Fuar(YetkiKonu As Fuar, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 137

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 138; if YETDEGER holds a number, any non-zero value such as 2 counts as allowed,
    ''' since CBool maps every non-zero number to True.
    ''' </summary>
    Public Function IsZekasi(YetkiKonu As IsZekasi, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 138

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 139; the enum argument is converted to Integer when it is passed as Konu.
    ''' </summary>
    Public Function OnlineMutabakat(YetkiKonu As OnlineMutabakat, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 139

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 132, declared after 139 though numerically between Nestning's 131 and PDKS's 133.
    ''' </summary>
    Public Function Etiket(YetkiKonu As Etiket, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 132

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 133; a PDKS member with value 7 filters YETMODUL='133' AND YETKONU='7'.
    ''' </summary>
    Public Function PDKS(YetkiKonu As PDKS, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 133

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 141, declared before KurumsalRaporlama's 140.
    ''' </summary>
    Public Function Rota(YetkiKonu As Rota, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 141

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 140; both administrator flags are read on every call, since Or evaluates both
    ''' operands.
    ''' </summary>
    Public Function KurumsalRaporlama(YetkiKonu As KurumsalRaporlama, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 140

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Module 1004; like 1003, it only matches rows stored with that exact four-digit module
    ''' number.
    ''' </summary>
    Public Function MAGTeknikServis(YetkiKonu As MAGTeknikServis, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 1004

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 142, the highest three-digit module number in this class.
    ''' </summary>
    Public Function Maliyet(YetkiKonu As Maliyet, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 142

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' No matching row means denied. With several matching rows, only the first in view order
    ''' decides. Example: Modul 3, Konu 12 sets the filter YETMODUL='3' AND YETKONU='12'.
    ''' </summary>
    Private Function YetkiMesaj(Modul As Integer, Konu As Integer, Mesaj As Boolean) As Boolean
        Try
            ' Stays False when no row matches, which is the deny-by-default case.
            Dim islemdurum As Boolean = False
            ' The filter is set on the shared view, so checks on one instance must run one at a
            ' time.
            DwYetki.RowFilter = "YETMODUL='" & Modul & "' AND YETKONU='" & Konu & "'"
            ' Counts only the rows passing the filter just set; for example, two rows for module 3
            ' topic 12 give 2, and the first then decides.
            Dim Sonuc As Integer = DwYetki.Count()
            If Sonuc = 0 Then
                islemdurum = False
            Else
                ' A numeric 0 denies and any other number allows. A DBNull value makes CBool
                ' throw, and that exception reaches the caller.
                islemdurum = CBool(DwYetki(0).Item("YETDEGER"))
            End If
            ' The message only appears on denial and only when Mesaj is True; passing False checks
            ' silently.
            If islemdurum = False Then
                If Mesaj = True Then
                    ' The text is the same for every module and topic, so it does not tell which
                    ' right was missing.
                    Msg.Mesaj("Kullanıcı Yetki Hatası ...", True)
                End If
            End If

            Return islemdurum
        Catch ex As Exception
            ' Also catches filter evaluation errors, for example when YETMODUL or YETKONU is not a
            ' column of DtYetki.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Module 120, declared after YetkiMesaj but built the same way as every other check.
    ''' </summary>
    Public Function Arac(YetkiKonu As Arac, Mesaj As Boolean) As Boolean
        Try
            Dim islemdurum As Boolean = False
            If (Islemler.KulInfo.KULYONETICI Or Islemler.KulInfo.KULADMIN) Then
                islemdurum = True
            End If
            Dim YetkiModul As Integer = 120

            If (islemdurum = False) Then
                islemdurum = YetkiMesaj(YetkiModul, YetkiKonu, Mesaj)
            End If
            Return islemdurum

        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
End Namespace
