' Builds DevExpress lookup editors, grid repository items and an image combo box from SQL Server
' tables. It also loads company and mail settings into shared model properties. The nested editor
' classes either create a Repository and call its data methods (OperatorData, KullaniciData,
' DepartmanData) or run their own query, then bind the rows by value and display member. Queries
' run on a caller-supplied SqlCommand; several methods open its connection when it is closed and
' leave it open. Table names are prefixed with database names from Islemler.SirketName or
' Islemler.MasterName. Because one command is reused, each method sets its own CommandText and
' closes its reader before the next query on that connection.
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Data.Eta.Models
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils

Namespace Data.PrileZo
''' <summary>
''' The lookup data methods are instance methods, so the nested editor classes create a fresh
''' Repository only to call them. Mutabakat.FirmaData, Sirket.SirketData and
''' KullaniciBilgileriniDoldur are Shared and need no instance.
''' </summary>
Public Class Repository

    ''' <summary>
    ''' Shared column definition for a hidden key column on field id. Being Shared, this one object
    ''' is what any editor adding it receives.
    ''' </summary>
    Public Shared id As New LookUpColumnInfo With {.FieldName = "id", .Visible = False}
    ''' <summary>
    ''' Visible column on field name, captioned with the selection prompt. It pairs with id for a
    ''' key/name lookup.
    ''' </summary>
    Public Shared Name As New LookUpColumnInfo With {.FieldName = "name", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."}


    ''' <summary>
    ''' Standalone operator picker. The hidden OPRKOD column is the stored value, OPRADISOYADI is
    ''' what the user sees, and the rows come from OperatorData filtered by the given status.
    ''' </summary>
    Public Class OperatorLook
        Inherits DevExpress.XtraEditors.LookUpEdit


        Public Sub New(Cmd As SqlClient.SqlCommand, ByVal _durum As Durum)
            Properties.NullText = ""
            Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "OPRKOD", .Visible = False})
            Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "OPRADISOYADI", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."})
            ' Rows are fetched once, at construction. A later change of status needs a new editor
            ' or a new DataSource.
            Properties.DataSource = (New ElleVel.Obredex.Data.PrileZo.Repository).OperatorData(Cmd, _durum)
            Properties.ValueMember = "OPRKOD"
            Properties.DisplayMember = "OPRADISOYADI"
        End Sub
    End Class

    ''' <summary>
    ''' Same operator lookup as OperatorLook, but as a repository item for in-place editing in grid
    ''' columns. Its settings are applied to the item itself rather than through Properties.
    ''' </summary>
    Public Class OperatorGrid
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit


        Public Sub New(Cmd As SqlClient.SqlCommand, ByVal _durum As Durum)
            NullText = ""
            Columns.Add(New LookUpColumnInfo With {.FieldName = "OPRKOD", .Visible = False})
            Columns.Add(New LookUpColumnInfo With {.FieldName = "OPRADISOYADI", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."})
            Me.DataSource = (New ElleVel.Obredex.Data.PrileZo.Repository).OperatorData(Cmd, _durum)
            Me.ValueMember = "OPRKOD"
            Me.DisplayMember = "OPRADISOYADI"
        End Sub
    End Class

    ''' <summary>
    ''' Configures the LookUpEdit passed in as _look, not the instance being constructed. It fills
    ''' that editor with all users from KullaniciData, with no status filter.
    ''' </summary>
    Public Class KullaniciLook
        Inherits DevExpress.XtraEditors.LookUpEdit


        Public Sub New(Cmd As SqlClient.SqlCommand, ByVal _look As DevExpress.XtraEditors.LookUpEdit)
            _look.Properties.NullText = ""
            ' Columns.Add appends, so running this twice against the same _look leaves duplicate
            ' KULKOD and KULADI columns. Makine and TeslimatTip clear the columns first.
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "KULKOD", .Visible = False})
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "KULADI", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."})
            _look.Properties.DataSource = (New ElleVel.Obredex.Data.PrileZo.Repository).KullaniciData(Cmd)
            _look.Properties.ValueMember = "KULKOD"
            _look.Properties.DisplayMember = "KULADI"
        End Sub
    End Class

    ''' <summary>
    ''' Grid repository-item form of the unfiltered user lookup, configured on itself. The stored
    ''' value is KULKOD and the shown text is KULADI.
    ''' </summary>
    Public Class KullaniciGrid
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

        Public Sub New(Cmd As SqlClient.SqlCommand)
            NullText = ""
            Columns.Add(New LookUpColumnInfo With {.FieldName = "KULKOD", .Visible = False})
            Columns.Add(New LookUpColumnInfo With {.FieldName = "KULADI", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."})
            Me.DataSource = (New ElleVel.Obredex.Data.PrileZo.Repository).KullaniciData(Cmd)
            Me.ValueMember = "KULKOD"
            Me.DisplayMember = "KULADI"
        End Sub
    End Class

    ''' <summary>
    ''' Like KullaniciLook, but the list is filtered by _durum through the KullaniciData overload
    ''' that takes a status. Again, it is the caller's _look that gets configured.
    ''' </summary>
    Public Class KullaniciDurumLook
        Inherits DevExpress.XtraEditors.LookUpEdit


        Public Sub New(Cmd As SqlClient.SqlCommand, ByVal _look As DevExpress.XtraEditors.LookUpEdit, ByVal _durum As Durum)
            _look.Properties.NullText = ""
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "KULKOD", .Visible = False})
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "KULADI", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."})
            _look.Properties.DataSource = (New ElleVel.Obredex.Data.PrileZo.Repository).KullaniciData(Cmd, _durum)
            _look.Properties.ValueMember = "KULKOD"
            _look.Properties.DisplayMember = "KULADI"
        End Sub
    End Class

    ''' <summary>
    ''' Grid repository-item form of the status-filtered user lookup, configured on itself.
    ''' </summary>
    Public Class KullaniciDurumGrid
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

        Public Sub New(Cmd As SqlClient.SqlCommand, ByVal _durum As Durum)
            NullText = ""
            Columns.Add(New LookUpColumnInfo With {.FieldName = "KULKOD", .Visible = False})
            Columns.Add(New LookUpColumnInfo With {.FieldName = "KULADI", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."})
            Me.DataSource = (New ElleVel.Obredex.Data.PrileZo.Repository).KullaniciData(Cmd, _durum)
            Me.ValueMember = "KULKOD"
            Me.DisplayMember = "KULADI"
        End Sub
    End Class


    ''' <summary>
    ''' Department picker with no code column. Value and display are both DEPADI, so the selected
    ''' value is the department name itself.
    ''' </summary>
    Public Class DepartmanLook
        Inherits DevExpress.XtraEditors.LookUpEdit

        Public Sub New(Cmd As SqlClient.SqlCommand, ByVal _look As DevExpress.XtraEditors.LookUpEdit)
            _look.Properties.NullText = ""
            ' Both columns use DEPADI: the first is hidden and the second shows the name under the
            ' prompt caption.
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "DEPADI", .Visible = False})
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "DEPADI", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."})
            _look.Properties.DataSource = (New ElleVel.Obredex.Data.PrileZo.Repository).DepartmanData(Cmd)
            _look.Properties.ValueMember = "DEPADI"
            _look.Properties.DisplayMember = "DEPADI"
            ' ForceInitialize makes the properties finish initialization with the new source and
            ' members already set. Refresh then repaints _look.
            _look.Properties.ForceInitialize()
            _look.Refresh()
        End Sub
    End Class

    ''' <summary>
    ''' Grid repository-item form of the department picker; the department name again serves as both
    ''' value and display text.
    ''' </summary>
    Public Class DepartmanGrid
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

        Public Sub New(Cmd As SqlClient.SqlCommand)
            NullText = ""
            Columns.Add(New LookUpColumnInfo With {.FieldName = "DEPADI", .Visible = False})
            Columns.Add(New LookUpColumnInfo With {.FieldName = "DEPADI", .Visible = True, .Caption = "Lütfen Seçim Yapınız ..."})
            Me.DataSource = (New ElleVel.Obredex.Data.PrileZo.Repository).DepartmanData(Cmd)
            Me.ValueMember = "DEPADI"
            Me.DisplayMember = "DEPADI"
        End Sub
    End Class

    ''' <summary>
    ''' Loads the reconciliation company record, including its mail server settings, into the shared
    ''' properties of Models.Mutabakat.
    ''' </summary>
    Public Class Mutabakat
        Public Shared Sub FirmaData(ByVal Cmd As SqlClient.SqlCommand)
            Try
                ' The connection is opened only when it is closed, and it is left open afterward
                ' for later queries on the same command.
                If (Cmd.Connection.State = ConnectionState.Closed) Then Cmd.Connection.Open()
                ' Reads TEFIRMA in the company database named by Islemler.SirketName. Only the
                ' first row returned is used, and there is no ORDER BY, so with several rows which
                ' one is read is not fixed.
                Cmd.CommandText = "SELECT * FROM " & Islemler.SirketName & "..TEFIRMA WITH(NOLOCK)"
                Dim _Reader As SqlClient.SqlDataReader = Cmd.ExecuteReader
                ' When there is no row, every shared property keeps the value it held before this
                ' call.
                If _Reader.Read Then
                    ' Each column is read by name and trimmed. DBNull becomes an empty string
                    ' through ToString, and a column name the table lacks raises an exception.
                    PrileZo.Models.Mutabakat.FIRMAKOD = _Reader("MUTFIRKOD").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAUNVAN = _Reader("MUTFIRUNVAN").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMADRES = _Reader("MUTFIRADRADRES").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAEPOSTA = _Reader("MUTFIREPOSTA").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMATEL = _Reader("MUTFIRTELEFON").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAULKE = _Reader("MUTFIRADRULKE").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAIL = _Reader("MUTFIRADRIL").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAILCE = _Reader("MUTFIRADRILCE").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAEPOSTAUNVAN = _Reader("MUTFIREPOSTAUNVAN").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAEPOSTASIFRE = _Reader("MUTFIREPOSTASIFRE").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAEPOSTAPORT = _Reader("MUTFIREPOSTAPORT").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAEPOSTAHOST = _Reader("MUTFIREPOSTAHOST").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAEPOSTASSL = _Reader("MUTFIREPOSTASSL").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAKONU = _Reader("MUTFIREPOSTAKONU").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAICERIK = _Reader("MUTFIREPOSTAICERIK").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAFAXNO = _Reader("MUTFIRFAXNO").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAVERDAIRE = _Reader("MUTFIRVERDAIRE").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAVERNO = _Reader("MUTFIRVERHESNO").ToString.Trim
                    PrileZo.Models.Mutabakat.FIRMAWEBADRES = _Reader("MUTFIRWEBADRES").ToString.Trim
                    ' The reader has to be closed before the same connection can run another
                    ' command, which is why both branches close it.
                    _Reader.Close()
                Else
                    _Reader.Close()
                End If
            Catch ex As Exception
                ' Exceptions go back to the caller. A failure partway through the assignments
                ' leaves the earlier properties already updated.
                Throw ex
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Same pattern as Mutabakat, but it reads TSIRKETMAIL from the master database into the shared
    ''' properties of Models.SIRKETMAIL.
    ''' </summary>
    Public Class Sirket
        Public Shared Sub SirketData(ByVal Cmd As SqlClient.SqlCommand)
            Try
                If (Cmd.Connection.State = ConnectionState.Closed) Then Cmd.Connection.Open()
                ' The table comes from Islemler.MasterName rather than the company database. Only
                ' the first row is read, with no ordering.
                Cmd.CommandText = "SELECT * FROM " & Islemler.MasterName & "..TSIRKETMAIL WITH(NOLOCK)"
                Dim _Reader As SqlClient.SqlDataReader = Cmd.ExecuteReader
                ' Some property names differ from their columns. For example, SIRKETADRADRES feeds
                ' SIRKETDRES and SIRKETVERHESNO feeds SIRKETVERNO.
                If _Reader.Read Then
                    PrileZo.Models.SIRKETMAIL.SIRKETKOD = _Reader("SIRKETKOD").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETUNVAN = _Reader("SIRKETUNVAN").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETDRES = _Reader("SIRKETADRADRES").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETEPOSTA = _Reader("SIRKETEPOSTA").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETTEL = _Reader("SIRKETTELEFON").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETULKE = _Reader("SIRKETADRULKE").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETIL = _Reader("SIRKETADRIL").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETILCE = _Reader("SIRKETADRILCE").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETEPOSTAUNVAN = _Reader("SIRKETEPOSTAUNVAN").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETEPOSTASIFRE = _Reader("SIRKETEPOSTASIFRE").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETEPOSTAPORT = _Reader("SIRKETEPOSTAPORT").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETEPOSTAHOST = _Reader("SIRKETEPOSTAHOST").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETEPOSTASSL = _Reader("SIRKETEPOSTASSL").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETKONU = _Reader("SIRKETEPOSTAKONU").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETEPOSTAICERIK = _Reader("SIRKETEPOSTAICERIK").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETFAXNO = _Reader("SIRKETFAXNO").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETVERDAIRE = _Reader("SIRKETVERDAIRE").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETVERNO = _Reader("SIRKETVERHESNO").ToString.Trim
                    PrileZo.Models.SIRKETMAIL.SIRKETWEBADRES = _Reader("SIRKETWEBADRES").ToString.Trim
                    _Reader.Close()
                Else
                    _Reader.Close()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Fills a caller-supplied LookUpEdit with the machines of the database named by _SirketName.
    ''' The class keeps no state and is used only for its constructor's effect on _look.
    ''' </summary>
    Public Class Makine
        Public Sub New(ByVal _cmd As SqlClient.SqlCommand, ByVal _look As LookUpEdit, ByVal _SirketName As String)
            If (_cmd.Connection.State = ConnectionState.Closed) Then _cmd.Connection.Open()
            ' The LEFT JOIN keeps machines whose MAKTIPI matches no MAKTIP row, and no MAKTIP
            ' column is selected. Rows arrive sorted by MAKADI.
            _cmd.CommandText = "
SELECT  TMAKINE.MAKKOD, TMAKINE.MAKADI, TMAKINE.MAKMT, TMAKINE.MAKKW 
FROM " & _SirketName & "..TMAKINE WITH(NOLOCK)
LEFT JOIN " & _SirketName & "..MAKTIP WITH(NOLOCK) ON (MAKTIP.MAKTIPID = TMAKINE.MAKTIPI) ORDER BY MAKADI"
            ' SqlDataAdapter.Fill opens a closed connection and closes it again afterward. Here
            ' the connection is already open, so it stays open after Fill.
            Dim _Adp As New SqlClient.SqlDataAdapter(_cmd)
            Dim _Tablo As New DataTable
            _Adp.Fill(_Tablo)
            ' The columns are cleared first, so calling this again on the same editor replaces the
            ' column set instead of appending to it.
            _look.Properties.Columns.Clear()
            ' The dropdown shows name, MT, power, then code. The constructor arguments are field
            ' name, width and caption.
            _look.Properties.Columns.Add(New LookUpColumnInfo("MAKADI", 0, "Makine Adı"))
            _look.Properties.Columns.Add(New LookUpColumnInfo("MAKMT", 0, "MT"))
            _look.Properties.Columns.Add(New LookUpColumnInfo("MAKKW", 0, "Kw Gücü"))
            _look.Properties.Columns.Add(New LookUpColumnInfo("MAKKOD", 0, "Makine Kodu"))
            ' MAKKOD is the stored value and MAKADI is shown. The data source is assigned last,
            ' after the columns and members are in place.
            _look.Properties.ValueMember = "MAKKOD"
            _look.Properties.DisplayMember = "MAKADI"
            _look.Properties.NullText = ""
            _look.Properties.DataSource = _Tablo
        End Sub
    End Class

    ''' <summary>
    ''' Grid repository-item form of Makine. It sets the source, members and empty NullText on
    ''' itself but adds no columns.
    ''' </summary>
    Public Class MakineGrid
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

        Public Sub New(ByVal _cmd As SqlClient.SqlCommand, ByVal _SirketName As String)
            If (_cmd.Connection.State = ConnectionState.Closed) Then _cmd.Connection.Open()
            _cmd.CommandText = "
SELECT  TMAKINE.MAKKOD, TMAKINE.MAKADI, TMAKINE.MAKMT, TMAKINE.MAKKW 
FROM " & _SirketName & "..TMAKINE   WITH(NOLOCK)
LEFT JOIN " & _SirketName & "..MAKTIP WITH(NOLOCK) ON (MAKTIP.MAKTIPID = TMAKINE.MAKTIPI)
ORDER BY MAKADI"
            Dim _Adp As New SqlClient.SqlDataAdapter(_cmd)
            Dim _Tablo As New DataTable
            _Adp.Fill(_Tablo)
            Me.DataSource = _Tablo
            Me.ValueMember = "MAKKOD"
            Me.DisplayMember = "MAKADI"
            Me.NullText = ""
            If (_cmd.Connection.State = ConnectionState.Closed) Then _cmd.Connection.Open()
        End Sub
    End Class

    ''' <summary>
    ''' Delivery-type picker with two constructors, one for a standalone LookUpEdit and one for a
    ''' grid repository item. Both make sure the table exists, then load it with a leading blank
    ''' row.
    ''' </summary>
    Public Class TeslimatTip
        Public Sub New(ByVal _cmd As SqlClient.SqlCommand, ByVal _look As LookUpEdit)
            If (_cmd.Connection.State = ConnectionState.Closed) Then _cmd.Connection.Open()
            ' The existence check and CREATE TABLE run in the connection's current database,
            ' through sys.tables and dbo. The SELECT below names Islemler.SirketName explicitly,
            ' so both refer to the same table only when the connection's database is that company
            ' database.
            _cmd.CommandText = "IF NOT EXISTS(SELECT * FROM sys.tables where name='TTANTESLIMAT') BEGIN
SET ANSI_NULLS ON
SET QUOTED_IDENTIFIER ON
CREATE TABLE [dbo].[TTANTESLIMAT](
	[TESLIMID] [int] IDENTITY(1,1) NOT NULL,
	[TESLIMATKOD] [varchar](80) NULL,
	[TESLIMATACIKLAMA] [varchar](80) NULL
) ON [PRIMARY]
END"
            ' The DDL has to finish before CommandText is replaced. The IF NOT EXISTS guard means
            ' repeated construction creates the table at most once.
            _cmd.ExecuteNonQuery()
            ' The first SELECT adds a row with TESLIMID 0 and empty texts so the user can pick no
            ' delivery type; identity values start at 1, so 0 matches no stored id. ORDER BY sorts
            ' the whole UNION, and '' sorts before any non-empty description, so the blank row
            ' comes first unless some descriptions are NULL, which sort ahead of it.
            _cmd.CommandText = "
select 0 TESLIMID,'' TESLIMATKOD,'' TESLIMATACIKLAMA
UNION ALL
select TESLIMID,TESLIMATKOD,TESLIMATACIKLAMA FROM " & Islemler.SirketName & "..TTANTESLIMAT WITH(NOLOCK) ORDER BY TESLIMATACIKLAMA"
            Dim _Adp As New SqlClient.SqlDataAdapter(_cmd)
            Dim _Tablo As New DataTable
            _Adp.Fill(_Tablo)
            _look.Properties.Columns.Clear()
            ' TESLIMID is the hidden value. The dropdown shows both code and description, while
            ' the edit box shows the description.
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "TESLIMID", .Visible = False})
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "TESLIMATKOD", .Visible = True, .Caption = "Teslimat Kodu"})
            _look.Properties.Columns.Add(New LookUpColumnInfo With {.FieldName = "TESLIMATACIKLAMA", .Visible = True, .Caption = "Açıklama"})
            _look.Properties.ValueMember = "TESLIMID"
            _look.Properties.DisplayMember = "TESLIMATACIKLAMA"
            _look.Properties.NullText = ""
            _look.Properties.DataSource = _Tablo
        End Sub
        ''' <summary>
        ''' Overload for a RepositoryItemLookUpEdit owned by the caller. It runs the same table
        ''' check, query and column layout, applied directly on the item instead of through
        ''' Properties.
        ''' </summary>
        Public Sub New(ByVal _cmd As SqlClient.SqlCommand, ByVal _look As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit)
            If (_cmd.Connection.State = ConnectionState.Closed) Then _cmd.Connection.Open()
            _cmd.CommandText = "IF NOT EXISTS(SELECT * FROM sys.tables where name='TTANTESLIMAT') BEGIN
SET ANSI_NULLS ON
SET QUOTED_IDENTIFIER ON
CREATE TABLE [dbo].[TTANTESLIMAT](
	[TESLIMID] [int] IDENTITY(1,1) NOT NULL,
	[TESLIMATKOD] [varchar](80) NULL,
	[TESLIMATACIKLAMA] [varchar](80) NULL
) ON [PRIMARY]
END"
            _cmd.ExecuteNonQuery()
            _cmd.CommandText = "
select 0 TESLIMID,'' TESLIMATKOD,'' TESLIMATACIKLAMA
UNION ALL
select TESLIMID,TESLIMATKOD,TESLIMATACIKLAMA FROM " & Islemler.SirketName & "..TTANTESLIMAT WITH(NOLOCK) ORDER BY TESLIMATACIKLAMA"
            Dim _Adp As New SqlClient.SqlDataAdapter(_cmd)
            Dim _Tablo As New DataTable
            _Adp.Fill(_Tablo)
            _look.Columns.Clear()
            _look.Columns.Add(New LookUpColumnInfo With {.FieldName = "TESLIMID", .Visible = False})
            _look.Columns.Add(New LookUpColumnInfo With {.FieldName = "TESLIMATKOD", .Visible = True, .Caption = "Teslimat Kodu"})
            _look.Columns.Add(New LookUpColumnInfo With {.FieldName = "TESLIMATACIKLAMA", .Visible = True, .Caption = "Açıklama"})
            _look.ValueMember = "TESLIMID"
            _look.DisplayMember = "TESLIMATACIKLAMA"
            _look.NullText = ""
            _look.DataSource = _Tablo
        End Sub
    End Class
    ''' <summary>
    ''' Self-configuring grid editor for delivery types. Unlike TeslimatTip it loads no blank row,
    ''' adds no columns and sets no NullText, so 0 is not among its values.
    ''' </summary>
    Public Class TeslimatTipGrid
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
        Public Sub New(ByVal _cmd As SqlClient.SqlCommand)
            If (_cmd.Connection.State = ConnectionState.Closed) Then _cmd.Connection.Open()
            _cmd.CommandText = "IF NOT EXISTS(SELECT * FROM sys.tables where name='TTANTESLIMAT') BEGIN
SET ANSI_NULLS ON
SET QUOTED_IDENTIFIER ON
CREATE TABLE [dbo].[TTANTESLIMAT](
	[TESLIMID] [int] IDENTITY(1,1) NOT NULL,
	[TESLIMATKOD] [varchar](80) NULL,
	[TESLIMATACIKLAMA] [varchar](80) NULL
) ON [PRIMARY]
END"
            _cmd.ExecuteNonQuery()
            ' Only stored rows are loaded, ordered by description.
            _cmd.CommandText = "select TESLIMID,TESLIMATKOD,TESLIMATACIKLAMA FROM " & Islemler.SirketName & "..TTANTESLIMAT WITH(NOLOCK) ORDER BY TESLIMATACIKLAMA"
            Dim _Adp As New SqlClient.SqlDataAdapter(_cmd)
            Dim _Tablo As New DataTable
            _Adp.Fill(_Tablo)
            Me.DataSource = _Tablo
            Me.ValueMember = "TESLIMID"
            Me.DisplayMember = "TESLIMATACIKLAMA"

        End Sub
    End Class
    ''' <summary>
    ''' Status filter for the operator and user queries. Pasif and Aktif are compared with OPRDURUM
    ''' or KULFLAG, while Tumu switches the filter off.
    ''' </summary>
    Enum Durum
        Pasif = 0
        Aktif = 1
        ''' <summary>
        ''' Tumu is never compared with a column value; the query methods test for it and build a
        ''' different condition.
        ''' </summary>
        Tumu = 2
    End Enum

    ''' <summary>
    ''' Returns operators filtered by status and sorted by name. TOPERATOR has no database prefix,
    ''' so it is read from the connection's current database.
    ''' </summary>
    Public Function OperatorData(ByVal Cmd As SqlClient.SqlCommand, ByVal _durum As Durum) As DataTable
        Try
            Dim tblCariTal As New DataTable
            ' For Tumu the condition becomes OPRDURUM=OPRDURUM, which keeps every row whose
            ' OPRDURUM is not NULL. For Pasif or Aktif, the enum value is concatenated in as the
            ' compared value.
            Cmd.CommandText = "select * from TOPERATOR WITH(NOLOCK) 
WHERE OPRDURUM=" & If(_durum = Durum.Tumu, "OPRDURUM", _durum) & " ORDER BY OPRADISOYADI"
            ' DataFill.View fills the table created here from Cmd, and the filled table is handed
            ' back to the caller.
            DataFill.View(Cmd, tblCariTal)
            Return tblCariTal
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Merges operators from the company database with users from the master database into one list
    ''' of KOD, ADISOYADI, DEPARTMAN, DURUM and KAYNAK, keeping one row per code.
    ''' </summary>
    Public Function PersonelVeKullaniciData(ByVal Cmd As SqlClient.SqlCommand, ByVal _durum As Durum) As DataTable
        Dim tblData As New DataTable
        ' Parameters are cleared so none left on the shared command by earlier calls reach this
        ' query. @Durum is added even for Tumu, when no condition refers to it.
        Cmd.Parameters.Clear()
        Cmd.Parameters.Add("@Durum", SqlDbType.Int).Value = CInt(_durum)

        ' OPERATOR ve KULLANICI için oluşturulacak koşullar
        Dim oprWhere As String = If(_durum = Durum.Tumu, "", " AND OPRDURUM = @Durum")
        ' Each source's WHERE starts with 1=1 in the SQL, so these fragments can be appended as "
        ' AND ..." or left empty for Tumu.
        Dim kulWhere As String = If(_durum = Durum.Tumu, "", " AND KULFLAG = @Durum")

        ' COLLATE DATABASE_DEFAULT gives text from both databases one collation, so the UNION, the
        ' partition and the sort can compare it. ONCELIK is 1 for operators and 2 for users, and
        ' ROW_NUMBER per KOD ordered by it keeps SATIRNO 1. If code A1 is in both tables, the
        ' operator row survives with empty DEPARTMAN and KAYNAK OPERATOR. Two rows with one code
        ' in the same source tie on ONCELIK, so which one remains is not fixed.
        Cmd.CommandText =
        ";WITH BirlesikListe AS (   SELECT        OPRKOD COLLATE DATABASE_DEFAULT AS KOD,        OPRADISOYADI COLLATE DATABASE_DEFAULT AS ADISOYADI,        '' COLLATE DATABASE_DEFAULT AS DEPARTMAN,        OPRDURUM AS DURUM,        'OPERATOR' COLLATE DATABASE_DEFAULT AS KAYNAK,        1 AS ONCELIK    FROM " & Islemler.SirketName &
        "       ..TOPERATOR WITH(NOLOCK)    WHERE 1=1 " & oprWhere &
        "   UNION ALL    SELECT        KULKOD COLLATE DATABASE_DEFAULT AS KOD,        KULADI COLLATE DATABASE_DEFAULT AS ADISOYADI,        KULDEPARTMAN COLLATE DATABASE_DEFAULT AS DEPARTMAN,        KULFLAG AS DURUM,        'KULLANICI' COLLATE DATABASE_DEFAULT AS KAYNAK,        2 AS ONCELIK    FROM " & Islemler.MasterName &
        "       ..TKULDETAY WITH(NOLOCK)    WHERE 1=1 " & kulWhere &
        "), SiraliListe AS (   SELECT *,        ROW_NUMBER() OVER (           PARTITION BY KOD COLLATE DATABASE_DEFAULT            ORDER BY ONCELIK       ) AS SATIRNO    FROM BirlesikListe ) SELECT KOD, ADISOYADI, DEPARTMAN, DURUM, KAYNAK FROM SiraliListe WHERE SATIRNO = 1 ORDER BY ADISOYADI COLLATE DATABASE_DEFAULT"

        ' The result carries DURUM from either OPRDURUM or KULFLAG, and KAYNAK tells which table
        ' the row came from.
        DataFill.View(Cmd, tblData)
        Return tblData
    End Function
    ''' <summary>
    ''' Returns every user's code, name, department and flag from the master database, sorted by
    ''' name, with no status filter. The overload below adds one.
    ''' </summary>
    Public Function KullaniciData(ByVal Cmd As SqlClient.SqlCommand) As DataTable
        Try
            Dim tblCariTal As New DataTable
            Cmd.CommandText = "SELECT KULKOD,KULADI,KULDEPARTMAN,KULFLAG FROM " & Islemler.MasterName & "..TKULDETAY WITH(NOLOCK) ORDER BY KULADI"
            DataFill.View(Cmd, tblCariTal)
            Return tblCariTal
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Reads the full TKULDETAY row for one user code into a KullaniciModel and returns it inside a
    ''' list.
    ''' </summary>
    Public Shared Function KullaniciBilgileriniDoldur(ByVal kulkod As String, ByVal Cmd As SqlClient.SqlCommand) As List(Of Eta.Models.ModelYardimciAraclarGrup.KullaniciModel)
        Dim _liste As New List(Of Eta.Models.ModelYardimciAraclarGrup.KullaniciModel)
        If (Cmd.Connection.State = ConnectionState.Closed) Then Cmd.Connection.Open()
        ' The code is bound through @KULKOD rather than concatenated. Setting CommandText before
        ' clearing the parameters works because parameters are only bound when the command
        ' executes.
        Cmd.CommandText = "SELECT [KULKOD], [KULADI], [KULSIFRE], [KULSEVNO], [KULDEPARTMAN], [KULFLAG], [KULLISAN], [KULOZELKOD1], [KULOZELKOD2], [KULOZELKOD3], [KULOZELKOD4], [KULOZELKOD5], [KULACIKLAMA1], [KULACIKLAMA2], [KULACIKLAMA3], [KULACIKLAMA4], [KULACIKLAMA5], [KULGRUPKOD], [KULGECTAR], [KULFOTO], [KULMAILADI], [KULMAIL], [KULMAILSIFRE], [KULMAILPORT], [KULMAILHOST], [KULMAILSSL], [KULMAILIMZA], [KULBANNER], [KULYONETICIFLAG], [KULYETKIKOD], [KULYETKIKODMOBIL], [KULKISITKOD], [KULTEMA], [KULADMINFLAG], [KULGOREV] FROM " & Islemler.MasterName & "..TKULDETAY WITH(NOLOCK) WHERE KULKOD=@KULKOD"
        Cmd.Parameters.Clear()
        ' A Nothing code is sent as an empty string so the parameter always has a value.
        ' AddWithValue infers the SQL type from the .NET String.
        Cmd.Parameters.AddWithValue("@KULKOD", If(kulkod, ""))
        ' Using disposes the reader even on an exception, which frees the connection for the next
        ' command. Only the first matching row is read.
        Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader
            If dr.Read Then
                Dim tmp As New Eta.Models.ModelYardimciAraclarGrup.KullaniciModel
                ' ToString turns DBNull into an empty string, so the text fields never hold
                ' Nothing.
                tmp.KULKOD = dr("KULKOD").ToString
                tmp.KULADI = dr("KULADI").ToString
                tmp.KULSIFRE = dr("KULSIFRE").ToString


                ' A NULL numeric column maps to 0, since the model's Integer fields cannot hold
                ' DBNull. Otherwise CType requires the stored value to convert to Integer.
                If Information.IsDBNull(dr("KULSEVNO")) Then
                    tmp.KULSEVNO = 0
                Else
                    tmp.KULSEVNO = CType(dr("KULSEVNO"), Integer)
                End If

                tmp.KULDEPARTMAN = dr("KULDEPARTMAN").ToString

                If Information.IsDBNull(dr("KULFLAG")) Then
                    tmp.KULFLAG = 0
                Else
                    tmp.KULFLAG = CType(dr("KULFLAG"), Integer)
                End If

                tmp.KULLISAN = dr("KULLISAN").ToString

                'OZELKOD 1-5
                tmp.KULOZELKOD1 = dr("KULOZELKOD1").ToString
                tmp.KULOZELKOD2 = dr("KULOZELKOD2").ToString
                tmp.KULOZELKOD3 = dr("KULOZELKOD3").ToString
                tmp.KULOZELKOD4 = dr("KULOZELKOD4").ToString
                tmp.KULOZELKOD5 = dr("KULOZELKOD5").ToString

                'ACIKLAMA 1-5
                tmp.KULACIKLAMA1 = dr("KULACIKLAMA1").ToString
                tmp.KULACIKLAMA2 = dr("KULACIKLAMA2").ToString
                tmp.KULACIKLAMA3 = dr("KULACIKLAMA3").ToString
                tmp.KULACIKLAMA4 = dr("KULACIKLAMA4").ToString
                tmp.KULACIKLAMA5 = dr("KULACIKLAMA5").ToString

                tmp.KULGRUPKOD = dr("KULGRUPKOD").ToString

                ' A NULL KULGECTAR becomes Date.MinValue, which callers can test for as the
                ' absence of a date.
                If Information.IsDBNull(dr("KULGECTAR")) Then
                    tmp.KULGECTAR = Date.MinValue
                Else
                    tmp.KULGECTAR = CType(dr("KULGECTAR"), Date)
                End If

                tmp.KULMAILADI = dr("KULMAILADI").ToString
                tmp.KULMAIL = dr("KULMAIL").ToString
                tmp.KULMAILSIFRE = dr("KULMAILSIFRE").ToString
                ' KULMAILPORT is read as text, while KULMAILSSL below is numeric and follows the
                ' same NULL-to-0 rule.
                tmp.KULMAILPORT = dr("KULMAILPORT").ToString
                tmp.KULMAILHOST = dr("KULMAILHOST").ToString

                If Information.IsDBNull(dr("KULMAILSSL")) Then
                    tmp.KULMAILSSL = 0
                Else
                    tmp.KULMAILSSL = CType(dr("KULMAILSSL"), Integer)
                End If

                tmp.KULMAILIMZA = dr("KULMAILIMZA").ToString

                If Information.IsDBNull(dr("KULYONETICIFLAG")) Then
                    tmp.KULYONETICIFLAG = 0
                Else
                    tmp.KULYONETICIFLAG = CType(dr("KULYONETICIFLAG"), Integer)
                End If

                If Information.IsDBNull(dr("KULYETKIKOD")) Then
                    tmp.KULYETKIKOD = 0
                Else
                    tmp.KULYETKIKOD = CType(dr("KULYETKIKOD"), Integer)
                End If

                If Information.IsDBNull(dr("KULYETKIKODMOBIL")) Then
                    tmp.KULYETKIKODMOBIL = 0
                Else
                    tmp.KULYETKIKODMOBIL = CType(dr("KULYETKIKODMOBIL"), Integer)
                End If

                tmp.KULKISITKOD = dr("KULKISITKOD").ToString
                tmp.KULTEMA = dr("KULTEMA").ToString

                If Information.IsDBNull(dr("KULADMINFLAG")) Then
                    tmp.KULADMINFLAG = 0
                Else
                    tmp.KULADMINFLAG = CType(dr("KULADMINFLAG"), Integer)
                End If

                tmp.KULGOREV = dr("KULGOREV").ToString

                _liste.Add(tmp)
            End If
        End Using
        ' The model is added only when a row was read, so callers get an empty list, not Nothing,
        ' for an unknown code.
        Return _liste
    End Function
    ''' <summary>
    ''' Returns distinct department names from the master database, sorted. DISTINCT keeps each name
    ''' once, which matters because the department pickers use the name as their value member.
    ''' </summary>
    Public Function DepartmanData(ByVal Cmd As SqlClient.SqlCommand) As DataTable
        Try
            Dim tblCariTal As New DataTable
            Cmd.CommandText = "SELECT DISTINCT DEPADI FROM " & Islemler.MasterName & "..TKULDEPARTMAN ORDER BY DEPADI"
            DataFill.View(Cmd, tblCariTal)
            Return tblCariTal
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Status-filtered user list. For Tumu the condition is KULFLAG=KULFLAG, which keeps every row
    ''' whose KULFLAG is not NULL. Otherwise the enum value is concatenated in as the compared
    ''' value.
    ''' </summary>
    Public Function KullaniciData(ByVal Cmd As SqlClient.SqlCommand, ByVal _durum As Durum) As DataTable
        Try
            Dim tblCariTal As New DataTable
            Cmd.CommandText = "SELECT KULKOD,KULADI,KULDEPARTMAN,KULFLAG FROM " & Islemler.MasterName & "..TKULDETAY WITH(NOLOCK) WHERE KULFLAG=" & If(_durum = Durum.Tumu, "KULFLAG", _durum) & " ORDER BY KULADI "
            DataFill.View(Cmd, tblCariTal)
            Return tblCariTal
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns SATPLSKOD and SATPLSUNVAN from SATPLSKART in the company database named by
    ''' Islemler.SirketName, sorted by SATPLSUNVAN.
    ''' </summary>
    Public Function PlasiyerData(ByVal Cmd As SqlClient.SqlCommand) As DataTable
        Try
            Dim tblCariTal As New DataTable
            Cmd.CommandText = "select SATPLSKOD,SATPLSUNVAN FROM " & Islemler.SirketName & "..SATPLSKART WITH(NOLOCK) order by SATPLSUNVAN"
            DataFill.View(Cmd, tblCariTal)
            Return tblCariTal
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' CRM aktivite tiplerini veritabanından yükler ve ImageComboBoxEdit'e atar
    ''' </summary>
    ''' <param name="aktiviteTipiComboBox">Doldurulacak ImageComboBoxEdit nesnesi</param>
    ''' <param name="imageCollection">İkon koleksiyonu (null ise otomatik oluşturulur)</param>
    ''' <param name="sabitTipleriEkle">Varsayılan tipleri eklemek için (varsayılan: True)</param>
    ''' <param name="aktifKayitlariGetir">Sadece aktif kayıtları getir (varsayılan: True)</param>
    ''' <returns>Oluşturulan ImageCollection nesnesi</returns>
    Public Function AktiviteTipleriniYukle(ByVal aktiviteTipiComboBox As DevExpress.XtraEditors.ImageComboBoxEdit,
                                          Optional ByVal imageCollection As ImageCollection = Nothing,
                                          Optional ByVal sabitTipleriEkle As Boolean = True,
                                          Optional ByVal aktifKayitlariGetir As Boolean = True) As ImageCollection

        ' ImageCollection nesnesini oluştur (dışarıdan gelmemişse)
        If imageCollection Is Nothing Then
            ' A new collection holds 24x24 icons in a fixed order, so index 0 is Telefon24 and
            ' indexes 6 and 7 are MailGelen24 and MailGiden24. The fixed items below rely on these
            ' positions.
            imageCollection = New ImageCollection()
            imageCollection.ImageSize = New Drawing.Size(24, 24)

            ' Varsayılan ikonları ekle
            imageCollection.AddImage(My.Resources.Telefon24) ' Telefon Görüşmesi
            imageCollection.AddImage(My.Resources.Ziyaret24) ' Ziyaret
            imageCollection.AddImage(My.Resources.Not24) ' Not
            imageCollection.AddImage(My.Resources.Mail24)
            imageCollection.AddImage(My.Resources.Close24)
            imageCollection.AddImage(My.Resources.connected24)
            imageCollection.AddImage(My.Resources.MailGelen24)
            imageCollection.AddImage(My.Resources.MailGiden24)
        End If

        ' ComboBox'ı yapılandır
        aktiviteTipiComboBox.Properties.SmallImages = imageCollection

        ' Sabit değerli varsayılan tipleri ekle
        If sabitTipleriEkle Then
            ' The first fixed item is blank, with ImageIndex -1 for no icon. If the caller passed
            ' its own collection, indexes 0, 1, 2, 6 and 7 point at whatever that collection holds
            ' in those positions.
            aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = -1, .Description = "", .Value = ""})
            ' Items are appended without clearing, so calling the method again on the same combo
            ' adds the fixed items a second time.
            aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = 6, .Description = "E-Posta (Gelen)", .Value = "E-Posta (Gelen)"})
            aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = 7, .Description = "E-Posta (Giden)", .Value = "E-Posta (Giden)"})
            aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = 0, .Description = "Telefon Görüşmesi (Gelen)", .Value = "Telefon Görüşmesi (Gelen)"})
            aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = 0, .Description = "Telefon Görüşmesi (Giden)", .Value = "Telefon Görüşmesi (Giden)"})
            aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = 1, .Description = "Ziyaret (Gelen)", .Value = "Ziyaret (Gelen)"})
            aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = 1, .Description = "Ziyaret (Giden)", .Value = "Ziyaret (Giden)"})
            aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = 2, .Description = "Not", .Value = "Not"})
        End If

        ' A separate connection is built from the shared command's connection string, so
        ' Islemler.Command is not used for this query. Using disposes the connection when the
        ' block ends.
        Using conn As New SqlClient.SqlConnection(Islemler.Command.Connection.ConnectionString)
            Try
                ' Bağlantıyı aç
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Open()
                Dim cmd As New SqlClient.SqlCommand()
                cmd.Connection = conn

                ' SQL sorgusunu oluştur - sadece aktif veya tüm kayıtlar
                Dim sql As String = "SELECT ID, ACIKLAMA, RESIM FROM " & Islemler.SirketName & "..TTANAKTTIP WITH(NOLOCK) "
                ' When aktifKayitlariGetir is False, inactive types are returned too.
                If aktifKayitlariGetir Then
                    sql &= "WHERE AKTIF = 1 "
                End If
                sql &= "ORDER BY ID"

                cmd.CommandText = sql

                ' Sonuçları oku ve ComboBox'a ekle
                Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()

                ' Mevcut ComboBox'taki tüm öğelerin açıklamalarını almak için yardımcı liste oluştur
                Dim existingDescriptions As New List(Of String)
                ' The descriptions already in the combo, fixed ones included, are collected once
                ' before reading. Empty descriptions are skipped, so the blank item is not part of
                ' the check.
                For Each item As DevExpress.XtraEditors.Controls.ImageComboBoxItem In aktiviteTipiComboBox.Properties.Items
                    If Not String.IsNullOrEmpty(item.Description) Then
                        existingDescriptions.Add(item.Description)
                    End If
                Next

                While reader.Read()
                    ' ACIKLAMA is trimmed before the check, so " Not " from the database matches
                    ' the fixed "Not" item and is skipped. The list is not updated inside the
                    ' loop, so two database rows with the same text are both added.
                    Dim tipAcikla As String = reader("ACIKLAMA").ToString().Trim()

                    ' Eğer bu açıklama zaten varsa, atlayalım
                    If existingDescriptions.Contains(tipAcikla) Then
                        Continue While
                    End If

                    ' Resimi yüklemeyi dene
                    Dim imageIndex As Integer = -1
                    ' A NULL RESIM leaves the item with ImageIndex -1; an image that fails to load
                    ' does the same, and the item is still added.
                    If Not IsDBNull(reader("RESIM")) Then
                        Try
                            Dim imageBytes As Byte() = CType(reader("RESIM"), Byte())
                            If imageBytes IsNot Nothing AndAlso imageBytes.Length > 0 Then
                                Using ms As New MemoryStream(imageBytes)
                                    ' Resmi doğrudan byte dizisinden oluştur
                                    Dim resim As Drawing.Image = Drawing.Image.FromStream(ms)
                                    imageCollection.AddImage(resim)
                                    ' Each image is appended at the end, so its index is Count -
                                    ' 1. With a freshly created collection of 8 icons, the first
                                    ' database image gets index 8.
                                    imageIndex = imageCollection.Images.Count - 1
                                End Using
                            End If
                        Catch ex As Exception
                            ' Resim yüklenirken hata olursa görmezden gel
                            imageIndex = -1
                        End Try
                    End If

                    ' ComboBox'a öğeyi ekle
                    aktiviteTipiComboBox.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem With {.ImageIndex = imageIndex, .Description = tipAcikla, .Value = tipAcikla})
                End While

                ' Reaching Close means every row was read. An exception anywhere in the Try lands
                ' in the empty Catch, which keeps the items added so far, and the method still
                ' returns the collection.
                reader.Close()
            Catch ex As Exception
                ' Hata durumunda herhangi bir mesaj gösterme
            Finally
                ' Bağlantıyı kapat
                If conn.State = ConnectionState.Open Then conn.Close()
            End Try
        End Using

        ' Oluşturulan veya ayarlanan ImageCollection'ı döndür
        Return imageCollection
    End Function

End Class
End Namespace
