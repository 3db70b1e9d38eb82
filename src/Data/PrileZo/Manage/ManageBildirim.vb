Imports DevExpress.XtraEditors
Imports ElleVel.Obredex.Data.Eta
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Enums

Namespace Data.PrileZo.Manage
''' <summary>
''' Writes notifications to the company database and mirrors each one as a text file per recipient.
''' Every method runs its statements one after another on the single shared command, clearing its
''' parameters before each statement.
''' </summary>
Public Class ManageBildirim
    Inherits ModelBildirimGrup
    ''' <summary>
    ''' This is the only command used by every method. Each statement replaces its CommandText and
    ''' parameters, so a later statement overwrites an earlier one.
    ''' </summary>
    Dim Command As SqlClient.SqlCommand
    ''' <summary>
    ''' MasterName and SirketName are put in front of table names as database prefixes (db..table).
    ''' KulKod is the current user, who is left out of most recipient lists.
    ''' </summary>
    Dim MasterName, KulKod, KulAdi, SirketName As String
    Dim Msg As New Messages
    Dim Con As New Convert
    Dim General As Genel


    ''' <summary>
    ''' Holds the heading and the description that BildirimAciklamaGetir builds for a module and
    ''' topic pair.
    ''' </summary>
    Public Class BildirimResult
        Public Property Aciklama As String
        Public Property mesajBaslik As String
    End Class


    ''' <summary>
    ''' Needs a command whose connection already has a connection string, or it throws. If the
    ''' connection is not open yet, it is opened here and stays open for every later call.
    ''' </summary>
    Public Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String, _KulAdi As String, _SirketName As String)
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
        SirketName = _SirketName
        KulAdi = _KulAdi
        General = New Genel(Command)
    End Sub
    ''' <summary>
    ''' The notification row is inserted first, because its identity is needed for each recipient
    ''' row and for the file names. If the recipient query finds nobody, the notification is still
    ''' saved, but no recipient rows or files are created.
    ''' </summary>
    Public Sub BildirimYaz(Modul As Integer, Konu As Integer, Tipi As Integer, KytKod As String, KytRefNo As Integer, Optional mesaj As String = "")
        Try
            ' Each recipient file is written into this folder, so the folder is created first if
            ' it does not exist.
            Dim Path As String = Islemler.Path.BildirimPath
            If Not System.IO.Directory.Exists(Path) Then
                System.IO.Directory.CreateDirectory(Path)
            End If
            ' The heading comes from the module and topic. The description is "<KulAdi> Tarafından
            ' <heading>", using the user name given to the constructor.
            Dim BildirimResult = BildirimAciklamaGetir(Modul, Konu, KulAdi)
            Dim Aciklama As String = BildirimResult.Aciklama
            ' A non-empty mesaj replaces only the description; the heading still comes from the
            ' lookup.
            If mesaj <> "" Then Aciklama = mesaj
            Dim mesajBaslik = BildirimResult.mesajBaslik
            ' [Enum].ToObject also accepts integers that are not defined in Moduller. The stored
            ' module text is whatever Con.EnumToDescriptionStr returns for that value.
            Dim modulName = Con.EnumToDescriptionStr(CType([Enum].ToObject(GetType(Moduller), Modul), Moduller))

            ' The statement is sent as a batch with SELECT SCOPE_IDENTITY(), so ExecuteScalar
            ' returns the new row's identity, which is then narrowed to Integer.
            Command.CommandText = $"INSERT INTO {SirketName}..TBILDIRIM(MODUL,KONU,TIPI,ACIKLAMA,KYTKOD,KYTREFNO,OLUSTURAN,OLUSTURMATARIHI,MODULACIKLAMA,KONUACIKLAMA) VALUES(@MODUL,@KONU,@TIPI,@ACIKLAMA,@KYTKOD,@KYTREFNO,@OLUSTURAN,@OLUSTURMATARIHI,@MODULACIKLAMA,@KONUACIKLAMA) SELECT SCOPE_IDENTITY()"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@MODUL", Modul)
            Command.Parameters.AddWithValue("@MODULACIKLAMA", modulName)
            Command.Parameters.AddWithValue("@KONU", Konu)
            ' For modules that BildirimAciklamaGetir does not handle, the heading is Nothing, so
            ' an empty string is stored in its place.
            Command.Parameters.AddWithValue("@KONUACIKLAMA", If(mesajBaslik, ""))
            Command.Parameters.AddWithValue("@TIPI", Tipi)
            Command.Parameters.AddWithValue("@ACIKLAMA", Aciklama)
            Command.Parameters.AddWithValue("@KYTKOD", KytKod)
            Command.Parameters.AddWithValue("@KYTREFNO", KytRefNo)
            ' The stored creator comes from Islemler.KulKod, not from the constructor's KulKod. If
            ' it is blank, a fixed code is used instead, while the file body still shows the
            ' constructor's KulKod.
            Dim BildirimOlusturanKul = Islemler.KulKod
            If BildirimOlusturanKul Is Nothing OrElse BildirimOlusturanKul.Trim = "" Then
                BildirimOlusturanKul = "TFONTECH"
            End If
            Command.Parameters.AddWithValue("@OLUSTURAN", BildirimOlusturanKul)
            Command.Parameters.AddWithValue("@OLUSTURMATARIHI", Con.DateToSting(Now, True))
            Dim BildirimID As Integer = Command.ExecuteScalar()

            ' Recipients are users in the master table with a subscription for this company,
            ' module and topic, minus the current user. Modul and Konu are integers, so they are
            ' written straight into the SQL text.
            Command.CommandText = $"SELECT KULKOD FROM {MasterName}..TTANBILDIRIM WHERE SIRKETNAME=@SIRKETNAME AND MODUL='{Modul}' AND KONU='{Konu}' AND KULKOD<>@KULKOD"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@SIRKETNAME", SirketName)
            Command.Parameters.AddWithValue("@KULKOD", KulKod)
            Dim KulTable As New DataTable
            Dim ad As New SqlClient.SqlDataAdapter(Command)
            ad.Fill(KulTable)
            ' Each recipient gets its own row in TBILDIRIMAKT and its own file. Both are named
            ' after that row's identity.
            For i As Integer = 0 To KulTable.Rows.Count - 1
                Dim LoopKulKod As String = KulTable(i)("KULKOD")
                Command.CommandText = $"INSERT INTO {SirketName}..TBILDIRIMAKT(BILDIRIMID,KULKOD,OKUNDU,OKUNMATARIHI) VALUES(@BILDIRIMID,@KULKOD,@OKUNDU,@OKUNMATARIHI) SELECT SCOPE_IDENTITY()"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@BILDIRIMID", BildirimID)
                Command.Parameters.AddWithValue("@KULKOD", LoopKulKod)
                Command.Parameters.AddWithValue("@OKUNDU", 0)
                Command.Parameters.AddWithValue("@OKUNMATARIHI", 0)
                Dim BildirimAKTID As Integer = Command.ExecuteScalar()

                ' The name is built as recipient_module_topic_type_key_rowid. The key is KytKod
                ' when Tipi is 1 and KytRefNo otherwise. For example, U1, 2, 5, Tipi 1, KytKod
                ' A100, row 77 gives "U1_2_5_1_A100_77.obredex".
                Dim BildirimID_File As String = $"{LoopKulKod}_{Modul}_{Konu}_{Tipi}_{If(Tipi = 1, KytKod, KytRefNo)}_{BildirimAKTID}.obredex"
                Dim BildirimFullName As String = System.IO.Path.Combine(Path, BildirimID_File)
                Dim BildirimText As String = "BAŞLIK: " & mesajBaslik &
                    vbCrLf & "KOD: " & KytKod &
                    vbCrLf & "BİLDİRİM ID: " & BildirimAKTID &
                    vbCrLf & "REFNO: " & KytRefNo &
                    vbCrLf & "AÇIKLAMA: " & Aciklama &
                    vbCrLf & "OLUŞTURAN: " & KulKod &
                    vbCrLf & "TARİH: " & Now
                System.IO.File.WriteAllText(BildirimFullName, BildirimText)
            Next

        Catch ex As Exception
            ' Any SQL or file error is passed on to the caller. Rows already inserted before the
            ' error are not removed by this method.
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Sends free text to an explicit list of user codes, with module, topic, type and key all set
    ''' to zero. No subscription table is consulted, and the current user is not excluded.
    ''' </summary>
    Public Sub BildirimYaz(Baslik As String, BildirimIcerik As String, GonderilecekKullanicilar As List(Of String))
        Try
            Dim Path As String = Islemler.Path.BildirimPath
            If Not System.IO.Directory.Exists(Path) Then
                System.IO.Directory.CreateDirectory(Path)
            End If
            Dim Aciklama As String = ""
            ' This insert has no MODULACIKLAMA or KONUACIKLAMA columns, so those two parameters
            ' added below do not appear in the statement.
            Command.CommandText = $"INSERT INTO {SirketName}..TBILDIRIM(MODUL,KONU,TIPI,ACIKLAMA,KYTKOD,KYTREFNO,OLUSTURAN,OLUSTURMATARIHI) VALUES(@MODUL,@KONU,@TIPI,@ACIKLAMA,@KYTKOD,@KYTREFNO,@OLUSTURAN,@OLUSTURMATARIHI) SELECT SCOPE_IDENTITY()"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@MODUL", 0)
            Command.Parameters.AddWithValue("@MODULACIKLAMA", "")
            Command.Parameters.AddWithValue("@KONU", 0)
            Command.Parameters.AddWithValue("@KONUACIKLAMA", "")
            Command.Parameters.AddWithValue("@TIPI", 0)
            Command.Parameters.AddWithValue("@ACIKLAMA", BildirimIcerik)
            Command.Parameters.AddWithValue("@KYTKOD", "")
            Command.Parameters.AddWithValue("@KYTREFNO", 0)
            ' The creator here is the constructor's KulKod, with no fallback for a blank value.
            Command.Parameters.AddWithValue("@OLUSTURAN", KulKod)
            Command.Parameters.AddWithValue("@OLUSTURMATARIHI", Con.DateToSting(Now, True))
            Dim BildirimID As Integer = Command.ExecuteScalar()

            ' GonderilecekKullanicilar must not be Nothing, because .Count would throw. An empty
            ' list saves the notification with no recipients.
            For i As Integer = 0 To GonderilecekKullanicilar.Count - 1
                Dim LoopKulKod As String = GonderilecekKullanicilar(i)
                Command.CommandText = $"INSERT INTO {SirketName}..TBILDIRIMAKT(BILDIRIMID,KULKOD,OKUNDU,OKUNMATARIHI) VALUES(@BILDIRIMID,@KULKOD,@OKUNDU,@OKUNMATARIHI) SELECT SCOPE_IDENTITY()"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@BILDIRIMID", BildirimID)
                Command.Parameters.AddWithValue("@KULKOD", LoopKulKod)
                Command.Parameters.AddWithValue("@OKUNDU", 0)
                Command.Parameters.AddWithValue("@OKUNMATARIHI", 0)
                Dim BildirimAKTID As Integer = Command.ExecuteScalar()

                ' Every zero segment is fixed. For example, recipient U1 with row 77 gives
                ' "U1_0_0_0_0_77.obredex".
                Dim BildirimID_File As String = $"{LoopKulKod}_{"0"}_{"0"}_{"0"}_{"0"}_{BildirimAKTID}.obredex"
                Dim BildirimFullName As String = System.IO.Path.Combine(Path, BildirimID_File)
                Dim BildirimText As String = "BAŞLIK: " & Baslik &
                    vbCrLf & "KOD: " &
                    vbCrLf & "BİLDİRİM ID: " & BildirimAKTID &
                    vbCrLf & "REFNO: " & 0 &
                    vbCrLf & "AÇIKLAMA: " & BildirimIcerik &
                    vbCrLf & "OLUŞTURAN: " & KulKod &
                    vbCrLf & "TARİH: " & Now
                System.IO.File.WriteAllText(BildirimFullName, BildirimText)
            Next


        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Builds an activity or reminder notification for a customer (CARKART) or prospect (SATKART)
    ''' record. Gonderilecekler is inserted verbatim into an SQL IN(...) clause, so it must already
    ''' be a valid SQL list of user codes, such as 'U1','U2'.
    ''' </summary>
    Public Sub BildirimYazAkt(Konu As Integer, Tipi As Integer, KytKod As String, KytRefNo As Integer, KytSiraNo As Integer, KytModul As Integer, Tarih As Date, Gonderilecekler As String, HatirlatmaMi As Boolean, HatAciklama As String)
        Try
            Dim Path As String = Islemler.Path.BildirimPath
            If Not System.IO.Directory.Exists(Path) Then
                System.IO.Directory.CreateDirectory(Path)
            End If
            Dim Aciklama As String = ""
            Command.CommandText = $"SELECT TOP 1 CARUNVAN FROM {SirketName}..CARKART WHERE CARKOD=@KYTKOD"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@KYTKOD", KytKod)
            ' If no customer matches, ExecuteScalar returns Nothing. In VB, Nothing <> "" is
            ' False, so control falls through to the prospect lookup.
            Dim CariAdi As String = Command.ExecuteScalar()
            If CariAdi <> "" Then
                Aciklama = $"{KulAdi} Tarafından {CariAdi} Adlı Cari İçin Aktivite Oluşturuldu."
            Else
                Command.CommandText = $"SELECT TOP 1 SATUNVAN FROM {SirketName}..SATKART WHERE SATKOD=@KYTKOD"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@KYTKOD", KytKod)
                ' If neither table matches, the name stays Nothing and the description is built
                ' with an empty name.
                Dim PotansiyelAdi As String = Command.ExecuteScalar()
                CariAdi = PotansiyelAdi
                Aciklama = $"{KulAdi} Tarafından {PotansiyelAdi} Adlı Potansiyel Cari İçin Aktivite Oluşturuldu."
            End If

            'OLUŞTURULAN BİLDİRİMİ OLUŞTURALIM
            'kAYDET
            Command.CommandText = $"INSERT INTO {SirketName}..TBILDIRIM(MODUL,KONU,TIPI,ACIKLAMA,ICERIK,KYTKOD,KYTREFNO,KYTSIRANO,OLUSTURAN,OLUSTURMATARIHI) VALUES(@MODUL,@KONU,@TIPI,@ACIKLAMA,@ICERIK,@KYTKOD,@KYTREFNO,@KYTSIRANO,@OLUSTURAN,@OLUSTURMATARIHI) SELECT SCOPE_IDENTITY()"
            Command.Parameters.Clear()
            ' The row is stored with Moduller.Crm. The recipient query and the file name below use
            ' the literal 103 instead.
            Command.Parameters.AddWithValue("@MODUL", Moduller.Crm)
            Command.Parameters.AddWithValue("@KONU", Konu)
            Command.Parameters.AddWithValue("@TIPI", Tipi)
            Command.Parameters.AddWithValue("@ACIKLAMA", Aciklama)
            Command.Parameters.AddWithValue("@ICERIK", HatAciklama)
            Command.Parameters.AddWithValue("@KYTKOD", KytKod)
            Command.Parameters.AddWithValue("@KYTREFNO", KytRefNo)
            Command.Parameters.AddWithValue("@KYTSIRANO", KytSiraNo)
            Command.Parameters.AddWithValue("@OLUSTURAN", KulKod)
            Command.Parameters.AddWithValue("@OLUSTURMATARIHI", Con.DateToSting(Now, True))
            Dim BildirimID As Integer = Command.ExecuteScalar()

            'KULLANICILAR
            If HatirlatmaMi Then
                ' The subscription's KONU is matched against the Tipi argument, and recipients
                ' must also appear in Gonderilecekler.
                Command.CommandText = $"SELECT KULKOD FROM {MasterName}..TTANBILDIRIM WHERE SIRKETNAME=@SIRKETNAME AND MODUL='{103}' AND KONU='{Tipi}' AND KULKOD IN({Gonderilecekler})"
            Else
                Command.CommandText = $"SELECT KULKOD FROM {MasterName}..TTANBILDIRIM WHERE SIRKETNAME=@SIRKETNAME AND MODUL='{103}' AND KONU='{Tipi}' AND KULKOD<>@KULKOD AND KULKOD IN({Gonderilecekler})"
            End If
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@SIRKETNAME", SirketName)
            Command.Parameters.AddWithValue("@KULKOD", KulKod)
            Dim KulTable As New DataTable
            Dim ad As New SqlClient.SqlDataAdapter(Command)
            ad.Fill(KulTable)
            For i As Integer = 0 To KulTable.Rows.Count - 1
                Dim LoopKulKod As String = KulTable(i)("KULKOD")
                Command.CommandText = $"INSERT INTO {SirketName}..TBILDIRIMAKT(BILDIRIMID,KULKOD,OKUNDU,OKUNMATARIHI) VALUES(@BILDIRIMID,@KULKOD,@OKUNDU,@OKUNMATARIHI) SELECT SCOPE_IDENTITY()"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@BILDIRIMID", BildirimID)
                Command.Parameters.AddWithValue("@KULKOD", LoopKulKod)
                Command.Parameters.AddWithValue("@OKUNDU", 0)
                Command.Parameters.AddWithValue("@OKUNMATARIHI", 0)
                Dim BildirimAKTID As Integer = Command.ExecuteScalar()


                ' The key segment is chosen by Konu here, not by Tipi: KytKod when Konu is 1,
                ' otherwise KytRefNo.
                Dim BildirimID_File As String = $"{LoopKulKod}_{103}_{Konu}_{Tipi}_{If(Konu = 1, KytKod, KytRefNo)}_{BildirimAKTID}.obredex"
                Dim BildirimFullName As String = System.IO.Path.Combine(Path, BildirimID_File)
                Dim BildirimText As String = ""
                ' The reminder text uses the customer name and HatAciklama. The activity text uses
                ' the generated description. Both print the Tarih argument rather than the current
                ' time.
                If HatirlatmaMi Then
                    BildirimText = "BAŞLIK: " & KulAdi & " Tarafından " & CariAdi & " Adlı Cari İçin Oluşturulan Hatırlatma !" &
                        vbCrLf & "KOD: " & KytKod &
                        vbCrLf & "BİLDİRİM ID: " & BildirimAKTID &
                        vbCrLf & "AÇIKLAMA: " & HatAciklama &
                        vbCrLf & "OLUŞTURAN: " & KulKod &
                        vbCrLf & "AKTİVİTE MODUL: " & KytModul &
                        vbCrLf & "AKTİVİTE SIRA NO: " & KytSiraNo &
                        vbCrLf & "AKTİVİTE REF NO: " & KytRefNo &
                        vbCrLf & "TARİH: " & Tarih
                Else
                    BildirimText = "BAŞLIK: " & KulAdi & " Tarafından Aktivite Oluşturuldu." &
                        vbCrLf & "KOD: " & KytKod &
                        vbCrLf & "BİLDİRİM ID: " & BildirimAKTID &
                        vbCrLf & "AÇIKLAMA: " & Aciklama &
                        vbCrLf & "OLUŞTURAN: " & KulKod &
                        vbCrLf & "AKTİVİTE MODUL: " & KytModul &
                        vbCrLf & "AKTİVİTE SIRA NO: " & KytSiraNo &
                        vbCrLf & "AKTİVİTE REF NO: " & KytRefNo &
                        vbCrLf & "TARİH: " & Tarih
                End If
                System.IO.File.WriteAllText(BildirimFullName, BildirimText)
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' The KulAdi parameter shadows the field of the same name. Callers inside this class pass the
    ''' field, so the result matches the constructor's user.
    ''' </summary>
    Public Function BildirimAciklamaGetir(Modul As Moduller, Konu As Integer, KulAdi As String) As BildirimResult
        Dim result As New BildirimResult

        ' Only four modules get a heading. For any other module, mesajBaslik stays Nothing and the
        ' description becomes just "<KulAdi> Tarafından ".
        Select Case Modul
            Case Moduller.Stok
                ' Konu is read as a value of the module's own topic enum. For example, topic 3
                ' under Stok is described as StokLogKonu value 3, even if that value is not
                ' defined in the enum.
                result.mesajBaslik = Con.EnumToDescriptionStr(CType([Enum].ToObject(GetType(StokLogKonu), Konu), StokLogKonu))
            Case Moduller.SatinAlma
                result.mesajBaslik = Con.EnumToDescriptionStr(CType([Enum].ToObject(GetType(SatinalmaLogKonu), Konu), SatinalmaLogKonu))
            Case Moduller.Kalite
                result.mesajBaslik = Con.EnumToDescriptionStr(CType([Enum].ToObject(GetType(KaliteLogKonu), Konu), KaliteLogKonu))
            Case Moduller.Uretim
                result.mesajBaslik = Con.EnumToDescriptionStr(CType([Enum].ToObject(GetType(UrtLogKonu), Konu), UrtLogKonu))

        End Select

        result.Aciklama = $"{KulAdi} Tarafından {result.mesajBaslik}"
        Return result
    End Function

End Class
End Namespace
