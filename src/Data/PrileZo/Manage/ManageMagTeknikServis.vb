' Saves and reads technical service records: header rows in TMAGTEKSERFIS and their per-machine
' line rows in TMAGTEKSERHAR, both in the database named by Islemler.SirketName. Every method
' works through the one SqlCommand given to the constructor, which opens its connection. Each
' method overwrites the command's CommandText, and the parameterised ones also clear and refill
' Parameters, so calls must run one after another. Saving a header inserts or updates it, deletes
' its lines and re-inserts them from the object, then records an activity through ManageAktivite.
' The read methods fill a DataTable with a SqlDataAdapter and turn it into model objects with
' HelperList.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Data.Eta
Imports ElleVel.Obredex.Data.PrileZo.Models.ModelMagTeknikServis
Namespace Data.PrileZo.Manage
    Public Class ManageMagTeknikServis
        Inherits Models.ModelMagTeknikServis
        ''' <summary>
        ''' Shared by every method and handed on to Genel, Mizan and ManageAktivite. Each call
        ''' leaves its own text and parameters here for the next call to replace.
        ''' </summary>
        Dim Command As SqlCommand
        ''' <summary>
        ''' KulKod is written into the EKLEYEN and GUNCELLEYEN audit columns and into the activity
        ''' records. In the shown code MasterName and KulAdi are only stored.
        ''' </summary>
        Dim MasterName, KulKod, KulAdi As String
        Dim Msg As New Messages
        Dim Con As New Convert
        Dim General As Genel
        Dim Mizan As Mizan

        ''' <summary>
        ''' Throws if the connection string is empty. Any connection state other than Open,
        ''' including Closed, leads to Open(), so the connection is open once the constructor
        ''' returns.
        ''' </summary>
        Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String, _KulAdi As String, _SirketName As String)
            Command = _Command
            If Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            End If
            If Command.Connection.State = ConnectionState.Open Then
            Else
                Command.Connection.Open()

            End If
            MasterName = _MasterName
            KulKod = _KulKod
            KulAdi = _KulAdi
            General = New Genel(Command)
            Mizan = New Mizan(Command)
            ' Every query below puts this name in front of the table with "..", so a value X gives
            ' X..TMAGTEKSERFIS, which is the table in database X under the default schema.
            Islemler.SirketName = _SirketName
        End Sub

#Region "CRUD TMAGTEKSERFIS"
        ''' <summary>
        ''' Returns one result only for each header that was newly inserted. For input headers with
        ''' IDs [0, 5], the list holds a single item with the new key. The method also writes new
        ''' keys back into the input objects, and for both inserted and updated headers it rewrites
        ''' the lines and adds one activity.
        ''' </summary>
        Public Function InsertMAGTeknikServisFis(MagTeknikServisFis As List(Of TMAGTEKSERFIS)) As List(Of IResultMagTeknikServis)
            Try
                Dim Results As New List(Of IResultMagTeknikServis)
                Dim General As New Genel(Command)
                For Each MagFis In MagTeknikServisFis
                    If MagFis.ID = 0 Then
                        ' SELECT SCOPE_IDENTITY() runs in the same batch as the INSERT, so
                        ' ExecuteScalar returns the key generated by this insert and not one from
                        ' a trigger.
                        Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TMAGTEKSERFIS(TARIH,CARIKODU,CARIUNVAN,YETKILI,ACIKLAMA1,ACIKLAMA2,ACIKLAMA3,ENLEM,BOYLAM,EKLEYEN,EKLEMETAR,GUNCELLEYEN,GUNCELLEMETAR) 
VALUES(@TARIH,@CARIKODU,@CARIUNVAN,@YETKILI,@ACIKLAMA1,@ACIKLAMA2,@ACIKLAMA3,@ENLEM,@BOYLAM,@EKLEYEN,@EKLEMETAR,@GUNCELLEYEN,@GUNCELLEMETAR)
SELECT SCOPE_IDENTITY()"
                        Command.Parameters.Clear()
                        ' AddWithValue infers each SQL type from the .NET value. A property
                        ' holding Nothing gives a parameter with no value, and SqlClient rejects
                        ' that, so these properties need values.
                        Command.Parameters.AddWithValue("@TARIH", MagFis.TARIH)
                        Command.Parameters.AddWithValue("@CARIKODU", MagFis.CARIKODU)
                        Command.Parameters.AddWithValue("@CARIUNVAN", MagFis.CARIUNVAN)
                        Command.Parameters.AddWithValue("@YETKILI", MagFis.YETKILI)
                        Command.Parameters.AddWithValue("@ACIKLAMA1", MagFis.ACIKLAMA1)
                        Command.Parameters.AddWithValue("@ACIKLAMA2", MagFis.ACIKLAMA2)
                        Command.Parameters.AddWithValue("@ACIKLAMA3", MagFis.ACIKLAMA3)
                        Command.Parameters.AddWithValue("@ENLEM", MagFis.ENLEM)
                        Command.Parameters.AddWithValue("@BOYLAM", MagFis.BOYLAM)
                        Command.Parameters.AddWithValue("@EKLEYEN", KulKod)
                        ' The insert and update timestamps come from two separate reads of Now,
                        ' both formatted by Con.DateToSting.
                        Command.Parameters.AddWithValue("@EKLEMETAR", Con.DateToSting(Now, True))
                        Command.Parameters.AddWithValue("@GUNCELLEYEN", KulKod)
                        Command.Parameters.AddWithValue("@GUNCELLEMETAR", Con.DateToSting(Now, True))
                        ' The identity value is converted implicitly to the type of ID. Storing it
                        ' on MagFis lets the line loop below stamp FISID with the new key.
                        MagFis.ID = Command.ExecuteScalar()
                        Results.Add(New IResultMagTeknikServis With {.Id = MagFis.ID})
                    Else
                        ' The update path changes only the three description columns and the
                        ' updater audit fields. TARIH, CARIKODU, CARIUNVAN, YETKILI and the
                        ' location stay as stored.
                        Command.Parameters.Clear()
                        Command.Parameters.AddWithValue("@ID", MagFis.ID)
                        Command.Parameters.AddWithValue("@ACIKLAMA1", MagFis.ACIKLAMA1)
                        Command.Parameters.AddWithValue("@ACIKLAMA2", MagFis.ACIKLAMA2)
                        Command.Parameters.AddWithValue("@ACIKLAMA3", MagFis.ACIKLAMA3)
                        Command.Parameters.AddWithValue("@GUNCELLEYEN", KulKod)
                        Command.Parameters.AddWithValue("@GUNCELLEMETAR", Con.DateToSting(Now, True))
                        Command.CommandText = "UPDATE " & Islemler.SirketName & "..TMAGTEKSERFIS SET
                        ACIKLAMA1 =@ACIKLAMA1,
                        ACIKLAMA2 =@ACIKLAMA2,
                        ACIKLAMA3 =@ACIKLAMA3,
                        GUNCELLEYEN=@GUNCELLEYEN,
                        GUNCELLEMETAR=@GUNCELLEMETAR
                        WHERE ID=@ID"
                        Command.ExecuteNonQuery()

                        ' Deleting every stored line first means the loop below rebuilds the full
                        ' set from the incoming object, so a line missing from the object is gone
                        ' afterwards.
                        DeleteTeknikServisHar(MagFis.ID)
                    End If
                    For Each MagHar In MagFis.TEKNIKSERVISHAREKET
                        MagHar.FISID = MagFis.ID
                        ' VB string comparison treats Nothing as equal to "", so lines whose
                        ' MAKINEKODU is Nothing are skipped along with empty ones.
                        If MagHar.MAKINEKODU <> "" Then InsertTeknikServisHareket(MagHar)
                    Next

                    '<aktivite>
                    Dim ManageActivity As New ManageAktivite(Command, Islemler.SirketName)
                    ' This runs for every header in the list, new or updated, so each save adds
                    ' another activity row.
                    Dim Aktivite As New MdlAktivite.Aktivite
                    Dim Iliski As New MdlAktivite.Ilgili
                    Iliski.TEKAKTILGSATKOD = KulKod
                    Iliski.TEKAKTILGREFNO = MagFis.ID
                    Iliski.TEKAKTILGSIRANO = 0
                    Iliski.TEKAKTILGTAMAM = True
                    Iliski.TEKAKTILGKOD = MagFis.CARIKODU
                    Iliski.TEKAKTILGMODUL = Enums.Moduller.Cari
                    ' The activity points back to the header through its ID and to the customer
                    ' through CARIKODU under the Cari module, with sequence 0.
                    Aktivite.TEKAKTREFNO = MagFis.ID
                    Aktivite.TEKAKTKOD = MagFis.CARIKODU
                    Aktivite.TEKAKTSIRANO = 0
                    Aktivite.TEKAKTMODUL = Enums.Moduller.Cari
                    Aktivite.TEKAKTTAMAM = True
                    Aktivite.TEKAKTTAR = Now
                    Aktivite.TEKAKTNOT = "Teknik Servis İçin Ziyaret Edildi"
                    Aktivite.TEKAKTEKLEYEN = KulKod
                    Aktivite.TEKAKTGUNCELLEYEN = KulKod
                    Aktivite.TEKAKTEKLEMETAR = Now
                    Aktivite.TEKAKTGUNCELLEMETAR = Now
                    Aktivite.TEKAKTDURUMU = "Teknik Servis"
                    Aktivite.TEKAKTOKMESAJ = Aktivite.TEKAKTNOT
                    ' The activity carries the header's coordinates, taken as the caller sent them
                    ' even on update.
                    Aktivite.TEKAKTENLEM = MagFis.ENLEM
                    Aktivite.TEKAKTBOYLAM = MagFis.BOYLAM
                    ' ManageAktivite was built on the same command object, so the next header's
                    ' queries set their own text and parameters again before running.
                    ManageActivity.InsertAktivite(Aktivite)
                    '</aktivite>
                Next
                Return Results
            Catch ex As Exception
                ' No rollback is issued here, so headers, lines and activities already written
                ' before a failure stay in the database unless the caller's command carries a
                ' transaction.
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Deletes the header first and its lines second. The integer is placed inside quotes, and
        ''' SQL Server converts the quoted literal to the ID column's type before comparing.
        ''' </summary>
        Public Sub DeleteMAGTeknikServisFis(ID As Integer)
            Try
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TMAGTEKSERFIS WHERE ID='" & ID & "'"
                Command.ExecuteNonQuery()
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TMAGTEKSERHAR WHERE FISID='" & ID & "'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Writes one line row. The caller must set FISID first, as InsertMAGTeknikServisFis does
        ''' from the saved header's ID.
        ''' </summary>
        Public Sub InsertTeknikServisHareket(TeknikServisHareket As TMAGTEKSERHAR)
            Try
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TMAGTEKSERHAR(FISID,MAKINEKODU,MAKINEADI,KULLANILANURUN,REFRAKTOMETREDEGERBAS,REFRAKTOMETREDEGERBIT,
IDEALKONSANTRASYONBAS,IDEALKONSANTRASYONBIT,IDEALPHBAS,IDEALPHBIT,ILETKENLIKDEGERIMAX,REFRAKTOMETREDEGERI,IDEALKONSANTRASYONDEGERI,PHDEGERI,ILETKENLIKDEGERI,KAPALIMAKINE,TEMIZLIK,ACIKLAMA1,ACIKLAMA2,ACIKLAMA3) 
VALUES(@FISID,@MAKINEKODU,@MAKINEADI,@KULLANILANURUN,@REFRAKTOMETREDEGERBAS,@REFRAKTOMETREDEGERBIT,@IDEALKONSANTRASYONBAS,@IDEALKONSANTRASYONBIT,@IDEALPHBAS,@IDEALPHBIT,
@ILETKENLIKDEGERIMAX,@REFRAKTOMETREDEGERI,@IDEALKONSANTRASYONDEGERI,@PHDEGERI,@ILETKENLIKDEGERI,@KAPALIMAKINE,@TEMIZLIK,@ACIKLAMA1,@ACIKLAMA2,@ACIKLAMA3)"
                Command.Parameters.Clear()

                Command.Parameters.AddWithValue("@FISID", TeknikServisHareket.FISID)
                Command.Parameters.AddWithValue("@MAKINEKODU", TeknikServisHareket.MAKINEKODU)
                Command.Parameters.AddWithValue("@MAKINEADI", TeknikServisHareket.MAKINEADI)
                Command.Parameters.AddWithValue("@KULLANILANURUN", TeknikServisHareket.KULLANILANURUN)
                Command.Parameters.AddWithValue("@REFRAKTOMETREDEGERBAS", TeknikServisHareket.REFRAKTOMETREDEGERBAS)
                Command.Parameters.AddWithValue("@REFRAKTOMETREDEGERBIT", TeknikServisHareket.REFRAKTOMETREDEGERBIT)
                Command.Parameters.AddWithValue("@IDEALKONSANTRASYONBAS", TeknikServisHareket.IDEALKONSANTRASYONBAS)
                Command.Parameters.AddWithValue("@IDEALKONSANTRASYONBIT", TeknikServisHareket.IDEALKONSANTRASYONBIT)
                Command.Parameters.AddWithValue("@IDEALPHBAS", TeknikServisHareket.IDEALPHBAS)
                Command.Parameters.AddWithValue("@IDEALPHBIT", TeknikServisHareket.IDEALPHBIT)
                Command.Parameters.AddWithValue("@ILETKENLIKDEGERIMAX", TeknikServisHareket.ILETKENLIKDEGERIMAX)
                Command.Parameters.AddWithValue("@REFRAKTOMETREDEGERI", TeknikServisHareket.REFRAKTOMETREDEGERI)
                Command.Parameters.AddWithValue("@IDEALKONSANTRASYONDEGERI", TeknikServisHareket.IDEALKONSANTRASYONDEGERI)
                Command.Parameters.AddWithValue("@PHDEGERI", TeknikServisHareket.PHDEGERI)
                Command.Parameters.AddWithValue("@ILETKENLIKDEGERI", TeknikServisHareket.ILETKENLIKDEGERI)
                Command.Parameters.AddWithValue("@KAPALIMAKINE", TeknikServisHareket.KAPALIMAKINE)
                Command.Parameters.AddWithValue("@TEMIZLIK", TeknikServisHareket.TEMIZLIK)
                Command.Parameters.AddWithValue("@ACIKLAMA1", TeknikServisHareket.ACIKLAMA1)
                Command.Parameters.AddWithValue("@ACIKLAMA2", TeknikServisHareket.ACIKLAMA2)
                Command.Parameters.AddWithValue("@ACIKLAMA3", TeknikServisHareket.ACIKLAMA3)
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Removes all lines of one header. The update path calls it before re-inserting lines from
        ''' the object.
        ''' </summary>
        Public Sub DeleteTeknikServisHar(FisId As Integer)
            Try
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TMAGTEKSERHAR WHERE FISID=" & FisId & ""
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Returns every header with no filter, in the order the server reads them, mapped column
        ''' by column through HelperList.DataTableToList.
        ''' </summary>
        Public Function GetMAGTeknikServisFisList() As List(Of TMAGTEKSERFIS)
            Try
                Dim MagTeknikServisFisList As New List(Of TMAGTEKSERFIS)
                Command.CommandText = "SELECT * FROM " & Islemler.SirketName & "..TMAGTEKSERFIS WHERE 1=1"
                Dim dtList As New DataTable
                ' The adapter uses the shared command as its SelectCommand. Fill runs on the
                ' already open connection and leaves it open.
                Dim daList As New SqlDataAdapter(Command)
                daList.Fill(dtList)
                MagTeknikServisFisList = HelperList.DataTableToList(Of TMAGTEKSERFIS)(dtList)
                Return MagTeknikServisFisList
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns all lines of one header, selected by FISID. The integer is joined into the SQL
        ''' text without quotes.
        ''' </summary>
        Public Function GetMAGTeknikServisHarList(TeknikServisFisId As Integer) As List(Of TMAGTEKSERHAR)
            Try
                Dim TeknikServisHarList As New List(Of TMAGTEKSERHAR)
                Command.CommandText = "SELECT * FROM " & Islemler.SirketName & "..TMAGTEKSERHAR WHERE FISID=" & TeknikServisFisId & ""
                Dim dtList As New DataTable
                Dim daList As New SqlDataAdapter(Command)
                daList.Fill(dtList)
                TeknikServisHarList = HelperList.DataTableToList(Of TMAGTEKSERHAR)(dtList)
                Return TeknikServisHarList
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Lists only stock cards whose STKACIK5 column equals '1', and selects just the code and
        ''' name columns.
        ''' </summary>
        Public Function GetMAGTeknikServisKullanilanUrunList() As List(Of Eta.Models.ModelStokGrup.STKKART)
            Try
                Dim StokList As New List(Of Eta.Models.ModelStokGrup.STKKART)
                Command.CommandText = "SELECT STKKOD,STKCINSI FROM " & Islemler.SirketName & "..STKKART WHERE 1=1 AND  STKACIK5='1'"
                Dim dtList As New DataTable
                Dim daList As New SqlDataAdapter(Command)
                daList.Fill(dtList)
                StokList = HelperList.DataTableToList(Of Eta.Models.ModelStokGrup.STKKART)(dtList)
                Return StokList
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Builds a header from the customer's most recent record. If that customer has headers 3,
        ''' 8 and 12, ORDER BY ID DESC with TOP 1 picks 12, and its name, contact and machine lines
        ''' are returned.
        ''' </summary>
        Public Function GetMAGTeknikServisCariMakineGetir(CarKod As String) As TMAGTEKSERFIS
            Try
                Dim TeknikServisFis As New TMAGTEKSERFIS
                Dim TeknikServisHarList As New List(Of TMAGTEKSERHAR)
                Command.CommandText = "SELECT TOP 1 TX.ID FROM " & Islemler.SirketName & "..TMAGTEKSERFIS TX WHERE TX.CARIKODU=@CARIKODU ORDER BY TX.ID DESC"
                Command.Parameters.Clear()
                ' If(CarKod, "") sends an empty string in place of Nothing, so the parameter
                ' always carries a value.
                Command.Parameters.AddWithValue("@CARIKODU", If(CarKod, ""))
                ' When the customer has no header, ExecuteScalar returns Nothing, which converts
                ' to 0 here. The two queries below then look up ID 0.
                Dim FisId As Integer = Command.ExecuteScalar()
                Command.CommandText = "SELECT FIS.CARIUNVAN,FIS.YETKILI FROM  " & Islemler.SirketName & "..TMAGTEKSERFIS FIS WHERE FIS.ID='" & FisId & "'"
                Dim dtMagList As New DataTable
                Dim daMagList As New SqlDataAdapter(Command)
                daMagList.Fill(dtMagList)
                ' Only CARIUNVAN and YETKILI are selected, so other header properties come only
                ' from what DataTableToClass produces for these two columns.
                TeknikServisFis = HelperList.DataTableToClass(Of TMAGTEKSERFIS)(dtMagList)
                ' Reads only machine identity, product and the range and limit columns. Measured
                ' values such as REFRAKTOMETREDEGERI and PHDEGERI, the notes, ID and FISID are not
                ' copied to the returned lines.
                Command.CommandText = "SELECT HAR.MAKINEKODU,HAR.MAKINEADI,HAR.KULLANILANURUN,HAR.REFRAKTOMETREDEGERBAS,HAR.REFRAKTOMETREDEGERBIT,
                HAR.IDEALKONSANTRASYONBAS,HAR.IDEALKONSANTRASYONBIT,HAR.IDEALPHBAS,HAR.IDEALPHBIT,HAR.ILETKENLIKDEGERIMAX 
                FROM  " & Islemler.SirketName & "..TMAGTEKSERHAR HAR 
                WHERE HAR.FISID='" & FisId & "'"
                Dim dtList As New DataTable
                Dim daList As New SqlDataAdapter(Command)
                daList.Fill(dtList)
                For index = 0 To dtList.Rows.Count - 1
                    ' Each cell is assigned by implicit conversion to the property's type, one row
                    ' per new line object, in the order the server returns the rows.
                    TeknikServisHarList.Add(New TMAGTEKSERHAR() With {.MAKINEKODU = dtList.Rows(index)("MAKINEKODU"),
                                            .MAKINEADI = dtList.Rows(index)("MAKINEADI"),
                                            .KULLANILANURUN = dtList.Rows(index)("KULLANILANURUN"),
                                            .REFRAKTOMETREDEGERBAS = dtList.Rows(index)("REFRAKTOMETREDEGERBAS"),
                                            .REFRAKTOMETREDEGERBIT = dtList.Rows(index)("REFRAKTOMETREDEGERBIT"),
                                            .IDEALKONSANTRASYONBAS = dtList.Rows(index)("IDEALKONSANTRASYONBAS"),
                                            .IDEALKONSANTRASYONBIT = dtList.Rows(index)("IDEALKONSANTRASYONBIT"),
                                            .IDEALPHBAS = dtList.Rows(index)("IDEALPHBAS"),
                                            .IDEALPHBIT = dtList.Rows(index)("IDEALPHBIT"),
                                            .ILETKENLIKDEGERIMAX = dtList.Rows(index)("ILETKENLIKDEGERIMAX")
                                             })
                Next
                ' The returned lines have no FISID. When they are saved through
                ' InsertMAGTeknikServisFis, that method sets FISID from the header being saved.
                TeknikServisFis.TEKNIKSERVISHAREKET = TeknikServisHarList
                Return TeknikServisFis
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Carries the key of one newly inserted header. Id starts at 0 and is set from the
        ''' identity value.
        ''' </summary>
        Public Class IResultMagTeknikServis
            Public Sub New()
                Id = 0
            End Sub
            Public Property Id As Integer

        End Class

    End Class

End Namespace
