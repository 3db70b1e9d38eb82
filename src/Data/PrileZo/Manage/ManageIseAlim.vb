' Saves one job-application candidate and all of its detail lists to a SQL Server database whose
' name is passed to the constructor. The constructor takes an existing SqlCommand, checks it and
' opens its connection, and every later statement reuses that one command by swapping its text and
' parameters. InsertIseAlim first inserts or updates the candidate row to obtain its id. It then
' replaces each child table's rows for that id by deleting them and inserting the model's list.
' All of this runs in a single transaction, and the new id is returned in an IResultIseAlim.
Namespace Data.PrileZo.Manage
Public Class ManageIseAlim
    Inherits Models.ModelIseAlimGrup
    ''' <summary>
    ''' The single command shared by every statement below. Each statement resets CommandText and
    ''' clears Parameters before running, so nothing from the previous statement carries over.
    ''' </summary>
    Private Command As SqlClient.SqlCommand
    ''' <summary>
    ''' IKName is put in front of every table name as a database prefix. A database name is an
    ''' identifier, not a value, so it is joined into the SQL text rather than passed as a
    ''' parameter.
    ''' </summary>
    Private MasterName, IKName, KulKod, KulAdi As String
    Private Msg As New Editors.Messages
    Private Con As New Convert


    ''' <summary>
    ''' Both are built in the constructor on the same command, so they use the same connection and
    ''' whatever transaction is attached to the command.
    ''' </summary>
    Private General As Eta.Genel
    Private Mizan As Eta.Mizan

    ''' <summary>
    ''' The command must have a Connection. If Command or its Connection is Nothing, the check below
    ''' fails with a NullReferenceException before the message check is reached.
    ''' </summary>
    Public Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String, _KulAdi As String, _SirketName As String, _IKName As String)
        Command = _Command
        If Command.Connection.ConnectionString = "" Then
            Throw New System.Exception("Sql Connection String Özelliği Başlatılmamış ...")
        End If

        ' Opens the connection only if it is not already open. A caller's open connection, and any
        ' transaction on it, is therefore reused rather than reopened.
        If Not Command.Connection.State = ConnectionState.Open Then
            Command.Connection.Open()
        End If
        MasterName = _MasterName
        IKName = _IKName
        KulKod = _KulKod
        KulAdi = _KulAdi
        ' Created after the connection is known to be open, so both get a command that is ready to
        ' run.
        General = New Eta.Genel(Command)
        Mizan = New Eta.Mizan(Command)
        ' The company name is not stored in a field of this class; it is handed to
        ' Islemler.SirketName.
        Islemler.SirketName = _SirketName
    End Sub



    ''' <summary>
    ''' Upserts the candidate, then rewrites each of the eight child lists in a fixed order:
    ''' certificates, links, references, experience, hobbies, education, languages and skills. The
    ''' candidate goes first because every child row needs its id. On success it returns that id. On
    ''' any failure it throws, so a returned result always holds a real id.
    ''' </summary>
    Public Function InsertIseAlim(model As Models.ModelIseAlimGrup) As IResultIseAlim
        Dim Result As New IResultIseAlim

        Dim Aday = model.Aday
        Dim Sertifikalar = model.Sertifikalar
        Dim Baglantilar = model.Baglantilar
        Dim Referanslar = model.Referanslar
        Dim Tecrubeler = model.Tecrubeler
        Dim Hobiler = model.Hobiler
        Dim Ogrenimler = model.Ogrenim
        Dim Diller = model.Diller
        Dim Beceriler = model.Beceriler

        ' Each statement runs inside one transaction, begun here unless the command already has
        ' one. If one fails partway, the deletes and inserts already done are rolled back.
        Dim Tran As SqlClient.SqlTransaction = Nothing
        ' Records whether this call inserted the candidate. On rollback the catch then knows
        ' whether to reset the id it assigned.
        Dim YeniAday As Boolean = False
        Try
            ' If the caller already attached a transaction, Tran stays Nothing. This method then
            ' neither commits nor rolls back, and the caller decides the outcome of all statements
            ' below.
            If Command.Transaction Is Nothing Then
                Tran = Command.Connection.BeginTransaction()
                Command.Transaction = Tran
            End If
            ' Aday kaydet
            If Aday.ADAYID = 0 Then
                YeniAday = True
                ' The INSERT and SELECT SCOPE_IDENTITY() run as one batch. The identity returned
                ' belongs to this insert only, not to rows written by triggers or other sessions.
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMADAY (" & _
                                        "ADAYTCFLAG,ADAYADI,ADAYSOYAD,ADAYTCNO,ADAYBASVURTAR,ADAYCINSIYET,ADAYDOGTAR,ADAYDOGYER,ADAYMEDENIHAL,ADAYEHLIYETFLAG,ADAYEHLIYETSINIF,ADAYBASVURUSEKLI,ADAYESDURUM,ADAYESMESLEK,ADAYCOCUKSAY,ADAYASKERLIKDURUM," & _
                                        "ADAYTECILTAR,ADAYSABIKAFLAG,ADAYOZURFLAG,ADAYTELNO,ADAYTELNO2,ADAYEPOSTA,ADAYEVDURUM,ADAYADRES,ADAYUCRETBEKLENTI,ADAYBASVURUDEP,ADAYBASVURUPOZISYON,ADAYVARDIYAFLAG,ADAYMESAIFLAG,ADAYSEYEHATFLAG,ADAYKANGRUBU," & _
                                        "ADAYSIGARAFLAG,ADAYFIZIKENGELFLAG,ADAYGECIRHASTALIK,ADAYKRONIKFLAG,ADAYGECIRAMELIYAT,ADAYACIK1,ADAYACIK2,ADAYACIK3,ADAYACIK4,ADAYACIK5) VALUES (" & _
                                        "@ADAYTCFLAG,@ADAYADI,@ADAYSOYAD,@ADAYTCNO,@ADAYBASVURTAR,@ADAYCINSIYET,@ADAYDOGTAR,@ADAYDOGYER,@ADAYMEDENIHAL,@ADAYEHLIYETFLAG,@ADAYEHLIYETSINIF,@ADAYBASVURUSEKLI,@ADAYESDURUM,@ADAYESMESLEK,@ADAYCOCUKSAY,@ADAYASKERLIKDURUM," & _
                                        "@ADAYTECILTAR,@ADAYSABIKAFLAG,@ADAYOZURFLAG,@ADAYTELNO,@ADAYTELNO2,@ADAYEPOSTA,@ADAYEVDURUM,@ADAYADRES,@ADAYUCRETBEKLENTI,@ADAYBASVURUDEP,@ADAYBASVURUPOZISYON,@ADAYVARDIYAFLAG,@ADAYMESAIFLAG,@ADAYSEYEHATFLAG,@ADAYKANGRUBU," & _
                                        "@ADAYSIGARAFLAG,@ADAYFIZIKENGELFLAG,@ADAYGECIRHASTALIK,@ADAYKRONIKFLAG,@ADAYGECIRAMELIYAT,@ADAYACIK1,@ADAYACIK2,@ADAYACIK3,@ADAYACIK4,@ADAYACIK5); SELECT SCOPE_IDENTITY()"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYTCFLAG", Aday.ADAYTCFLAG)
                Command.Parameters.AddWithValue("@ADAYADI", Aday.ADAYADI)
                Command.Parameters.AddWithValue("@ADAYSOYAD", Aday.ADAYSOYAD)
                Command.Parameters.AddWithValue("@ADAYTCNO", Aday.ADAYTCNO)
                Command.Parameters.AddWithValue("@ADAYBASVURTAR", Aday.ADAYBASVURTAR)
                Command.Parameters.AddWithValue("@ADAYCINSIYET", Aday.ADAYCINSIYET)
                Command.Parameters.AddWithValue("@ADAYDOGTAR", Aday.ADAYDOGTAR)
                Command.Parameters.AddWithValue("@ADAYDOGYER", Aday.ADAYDOGYER)
                Command.Parameters.AddWithValue("@ADAYMEDENIHAL", Aday.ADAYMEDENIHAL)
                Command.Parameters.AddWithValue("@ADAYEHLIYETFLAG", Aday.ADAYEHLIYETFLAG)
                Command.Parameters.AddWithValue("@ADAYEHLIYETSINIF", Aday.ADAYEHLIYETSINIF)
                Command.Parameters.AddWithValue("@ADAYBASVURUSEKLI", Aday.ADAYBASVURUSEKLI)
                Command.Parameters.AddWithValue("@ADAYESDURUM", Aday.ADAYESDURUM)
                Command.Parameters.AddWithValue("@ADAYESMESLEK", Aday.ADAYESMESLEK)
                Command.Parameters.AddWithValue("@ADAYCOCUKSAY", Aday.ADAYCOCUKSAY)
                Command.Parameters.AddWithValue("@ADAYASKERLIKDURUM", Aday.ADAYASKERLIKDURUM)
                Command.Parameters.AddWithValue("@ADAYTECILTAR", Aday.ADAYTECILTAR)
                Command.Parameters.AddWithValue("@ADAYSABIKAFLAG", Aday.ADAYSABIKAFLAG)
                Command.Parameters.AddWithValue("@ADAYOZURFLAG", Aday.ADAYOZURFLAG)
                Command.Parameters.AddWithValue("@ADAYTELNO", Aday.ADAYTELNO)
                Command.Parameters.AddWithValue("@ADAYTELNO2", Aday.ADAYTELNO2)
                Command.Parameters.AddWithValue("@ADAYEPOSTA", Aday.ADAYEPOSTA)
                Command.Parameters.AddWithValue("@ADAYEVDURUM", Aday.ADAYEVDURUM)
                Command.Parameters.AddWithValue("@ADAYADRES", Aday.ADAYADRES)
                Command.Parameters.AddWithValue("@ADAYUCRETBEKLENTI", Aday.ADAYUCRETBEKLENTI)
                Command.Parameters.AddWithValue("@ADAYBASVURUDEP", Aday.ADAYBASVURUDEP)
                Command.Parameters.AddWithValue("@ADAYBASVURUPOZISYON", Aday.ADAYBASVURUPOZISYON)
                Command.Parameters.AddWithValue("@ADAYVARDIYAFLAG", Aday.ADAYVARDIYAFLAG)
                Command.Parameters.AddWithValue("@ADAYMESAIFLAG", Aday.ADAYMESAIFLAG)
                Command.Parameters.AddWithValue("@ADAYSEYEHATFLAG", Aday.ADAYSEYEHATFLAG)
                Command.Parameters.AddWithValue("@ADAYKANGRUBU", Aday.ADAYKANGRUBU)
                Command.Parameters.AddWithValue("@ADAYSIGARAFLAG", Aday.ADAYSIGARAFLAG)
                Command.Parameters.AddWithValue("@ADAYFIZIKENGELFLAG", Aday.ADAYFIZIKENGELFLAG)
                Command.Parameters.AddWithValue("@ADAYGECIRHASTALIK", Aday.ADAYGECIRHASTALIK)
                Command.Parameters.AddWithValue("@ADAYKRONIKFLAG", Aday.ADAYKRONIKFLAG)
                Command.Parameters.AddWithValue("@ADAYGECIRAMELIYAT", Aday.ADAYGECIRAMELIYAT)
                Command.Parameters.AddWithValue("@ADAYACIK1", Aday.ADAYACIK1)
                Command.Parameters.AddWithValue("@ADAYACIK2", Aday.ADAYACIK2)
                Command.Parameters.AddWithValue("@ADAYACIK3", Aday.ADAYACIK3)
                Command.Parameters.AddWithValue("@ADAYACIK4", Aday.ADAYACIK4)
                Command.Parameters.AddWithValue("@ADAYACIK5", Aday.ADAYACIK5)
                ' ExecuteScalar returns the identity from the batch, which is converted on
                ' assignment and written back into the caller's model. For example, if the new row
                ' gets 57, Aday.ADAYID becomes 57 and every child row below is saved with 57.
                Aday.ADAYID = Command.ExecuteScalar
            Else
                ' The update keys on ADAYID alone. If no row has that id, nothing is updated and
                ' no error is raised, and the child rows are still written under that id.
                Command.CommandText = "UPDATE " & IKName & "..TIK_ISEALIMADAY SET " & _
                                        "ADAYTCFLAG=@ADAYTCFLAG,ADAYADI=@ADAYADI,ADAYSOYAD=@ADAYSOYAD,ADAYTCNO=@ADAYTCNO,ADAYBASVURTAR=@ADAYBASVURTAR,ADAYCINSIYET=@ADAYCINSIYET,ADAYDOGTAR=@ADAYDOGTAR,ADAYDOGYER=@ADAYDOGYER,ADAYMEDENIHAL=@ADAYMEDENIHAL," & _
                                        "ADAYEHLIYETFLAG=@ADAYEHLIYETFLAG,ADAYEHLIYETSINIF=@ADAYEHLIYETSINIF,ADAYBASVURUSEKLI=@ADAYBASVURUSEKLI,ADAYESDURUM=@ADAYESDURUM,ADAYESMESLEK=@ADAYESMESLEK,ADAYCOCUKSAY=@ADAYCOCUKSAY,ADAYASKERLIKDURUM=@ADAYASKERLIKDURUM," & _
                                        "ADAYTECILTAR=@ADAYTECILTAR,ADAYSABIKAFLAG=@ADAYSABIKAFLAG,ADAYOZURFLAG=@ADAYOZURFLAG,ADAYTELNO=@ADAYTELNO,ADAYTELNO2=@ADAYTELNO2,ADAYEPOSTA=@ADAYEPOSTA,ADAYEVDURUM=@ADAYEVDURUM,ADAYADRES=@ADAYADRES,ADAYUCRETBEKLENTI=@ADAYUCRETBEKLENTI,ADAYBASVURUDEP=@ADAYBASVURUDEP,ADAYBASVURUPOZISYON=@ADAYBASVURUPOZISYON,ADAYVARDIYAFLAG=@ADAYVARDIYAFLAG,ADAYMESAIFLAG=@ADAYMESAIFLAG,ADAYSEYEHATFLAG=@ADAYSEYEHATFLAG,ADAYKANGRUBU=@ADAYKANGRUBU," & _
                                        "ADAYSIGARAFLAG=@ADAYSIGARAFLAG,ADAYFIZIKENGELFLAG=@ADAYFIZIKENGELFLAG,ADAYGECIRHASTALIK=@ADAYGECIRHASTALIK,ADAYKRONIKFLAG=@ADAYKRONIKFLAG,ADAYGECIRAMELIYAT=@ADAYGECIRAMELIYAT,ADAYACIK1=@ADAYACIK1,ADAYACIK2=@ADAYACIK2,ADAYACIK3=@ADAYACIK3,ADAYACIK4=@ADAYACIK4,ADAYACIK5=@ADAYACIK5 " & _
                                        "WHERE ADAYID=@ADAYID"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", Aday.ADAYID)
                Command.Parameters.AddWithValue("@ADAYTCFLAG", Aday.ADAYTCFLAG)
                Command.Parameters.AddWithValue("@ADAYADI", Aday.ADAYADI)
                Command.Parameters.AddWithValue("@ADAYSOYAD", Aday.ADAYSOYAD)
                Command.Parameters.AddWithValue("@ADAYTCNO", Aday.ADAYTCNO)
                Command.Parameters.AddWithValue("@ADAYBASVURTAR", Aday.ADAYBASVURTAR)
                Command.Parameters.AddWithValue("@ADAYCINSIYET", Aday.ADAYCINSIYET)
                Command.Parameters.AddWithValue("@ADAYDOGTAR", Aday.ADAYDOGTAR)
                Command.Parameters.AddWithValue("@ADAYDOGYER", Aday.ADAYDOGYER)
                Command.Parameters.AddWithValue("@ADAYMEDENIHAL", Aday.ADAYMEDENIHAL)
                Command.Parameters.AddWithValue("@ADAYEHLIYETFLAG", Aday.ADAYEHLIYETFLAG)
                Command.Parameters.AddWithValue("@ADAYEHLIYETSINIF", Aday.ADAYEHLIYETSINIF)
                Command.Parameters.AddWithValue("@ADAYBASVURUSEKLI", Aday.ADAYBASVURUSEKLI)
                Command.Parameters.AddWithValue("@ADAYESDURUM", Aday.ADAYESDURUM)
                Command.Parameters.AddWithValue("@ADAYESMESLEK", Aday.ADAYESMESLEK)
                Command.Parameters.AddWithValue("@ADAYCOCUKSAY", Aday.ADAYCOCUKSAY)
                Command.Parameters.AddWithValue("@ADAYASKERLIKDURUM", Aday.ADAYASKERLIKDURUM)
                Command.Parameters.AddWithValue("@ADAYTECILTAR", Aday.ADAYTECILTAR)
                Command.Parameters.AddWithValue("@ADAYSABIKAFLAG", Aday.ADAYSABIKAFLAG)
                Command.Parameters.AddWithValue("@ADAYOZURFLAG", Aday.ADAYOZURFLAG)
                Command.Parameters.AddWithValue("@ADAYTELNO", Aday.ADAYTELNO)
                Command.Parameters.AddWithValue("@ADAYTELNO2", Aday.ADAYTELNO2)
                Command.Parameters.AddWithValue("@ADAYEPOSTA", Aday.ADAYEPOSTA)
                Command.Parameters.AddWithValue("@ADAYEVDURUM", Aday.ADAYEVDURUM)
                Command.Parameters.AddWithValue("@ADAYADRES", Aday.ADAYADRES)
                Command.Parameters.AddWithValue("@ADAYUCRETBEKLENTI", Aday.ADAYUCRETBEKLENTI)
                Command.Parameters.AddWithValue("@ADAYBASVURUDEP", Aday.ADAYBASVURUDEP)
                Command.Parameters.AddWithValue("@ADAYBASVURUPOZISYON", Aday.ADAYBASVURUPOZISYON)
                Command.Parameters.AddWithValue("@ADAYVARDIYAFLAG", Aday.ADAYVARDIYAFLAG)
                Command.Parameters.AddWithValue("@ADAYMESAIFLAG", Aday.ADAYMESAIFLAG)
                Command.Parameters.AddWithValue("@ADAYSEYEHATFLAG", Aday.ADAYSEYEHATFLAG)
                Command.Parameters.AddWithValue("@ADAYKANGRUBU", Aday.ADAYKANGRUBU)
                Command.Parameters.AddWithValue("@ADAYSIGARAFLAG", Aday.ADAYSIGARAFLAG)
                Command.Parameters.AddWithValue("@ADAYFIZIKENGELFLAG", Aday.ADAYFIZIKENGELFLAG)
                Command.Parameters.AddWithValue("@ADAYGECIRHASTALIK", Aday.ADAYGECIRHASTALIK)
                Command.Parameters.AddWithValue("@ADAYKRONIKFLAG", Aday.ADAYKRONIKFLAG)
                Command.Parameters.AddWithValue("@ADAYGECIRAMELIYAT", Aday.ADAYGECIRAMELIYAT)
                Command.Parameters.AddWithValue("@ADAYACIK1", Aday.ADAYACIK1)
                Command.Parameters.AddWithValue("@ADAYACIK2", Aday.ADAYACIK2)
                Command.Parameters.AddWithValue("@ADAYACIK3", Aday.ADAYACIK3)
                Command.Parameters.AddWithValue("@ADAYACIK4", Aday.ADAYACIK4)
                Command.Parameters.AddWithValue("@ADAYACIK5", Aday.ADAYACIK5)
                ' The id is already known on this path, so a non-query is enough and the row count
                ' is not checked.
                Command.ExecuteNonQuery()
            End If

            ' Read once after the upsert, so every child statement below uses the same id, whether
            ' it was new or existing.
            Dim AdayId = Aday.ADAYID

            'Sertifika kaydet
            Command.CommandText = "DELETE FROM " & IKName & "..TIK_ISEALIMSERTIFIKA WHERE ADAYID=@ADAYID"
            ' Delete-then-insert makes each child table match the model's list exactly. For
            ' example, an existing candidate with 3 certificate rows and a list of 2 ends with
            ' those 2 rows. An empty list leaves the table with no rows for this candidate.
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@ADAYID", AdayId)
            Command.ExecuteNonQuery()
            ' The delete for this table has already run when the loop starts. If the list is
            ' Nothing, the exception goes to the Catch, which rolls the delete back.
            For Each Sertifika In Sertifikalar
                ' The SQL text is reassigned on each pass because the parameters are cleared per
                ' row. Every row is therefore a separate round trip inside the same transaction.
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMSERTIFIKA (" &
                                        "ADAYID,SRTKURSAD,SRTVERENFIRMA,SRTTAR,SRTSURE,SRTAD) VALUES (" & _
                                        "@ADAYID,@SRTKURSAD,@SRTVERENFIRMA,@SRTTAR,@SRTSURE,@SRTAD)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", AdayId)
                Command.Parameters.AddWithValue("@SRTKURSAD", Sertifika.SRTKURSAD)
                Command.Parameters.AddWithValue("@SRTVERENFIRMA", Sertifika.SRTVERENFIRMA)
                Command.Parameters.AddWithValue("@SRTTAR", Sertifika.SRTTAR)
                Command.Parameters.AddWithValue("@SRTSURE", Sertifika.SRTSURE)
                Command.Parameters.AddWithValue("@SRTAD", Sertifika.SRTAD)
                Command.ExecuteNonQuery()
            Next

            'Baglanti kaydet
            Command.CommandText = "DELETE FROM " & IKName & "..TIK_ISEALIMBAGLANTI WHERE ADAYID=@ADAYID"
            ' Same replace-all pattern as the certificates: clear this candidate's links, then
            ' insert one row per item in the list.
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@ADAYID", AdayId)
            Command.ExecuteNonQuery()
            For Each Baglanti In Baglantilar
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMBAGLANTI (" &
                                        "ADAYID,BGLTUR,BGLADRES) VALUES (" & _
                                        "@ADAYID,@BGLTUR,@BGLADRES)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", AdayId)
                Command.Parameters.AddWithValue("@BGLTUR", Baglanti.BGLTUR)
                Command.Parameters.AddWithValue("@BGLADRES", Baglanti.BGLADRES)
                Command.ExecuteNonQuery()
            Next

            'Referans kaydet
            Command.CommandText = "DELETE FROM " & IKName & "..TIK_ISEALIMREFERANS WHERE ADAYID=@ADAYID"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@ADAYID", AdayId)
            Command.ExecuteNonQuery()
            For Each Referans In Referanslar
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMREFERANS (" &
                                        "ADAYID,REFADSOYAD,REFFIRMA,REFPOZISYON,REFTELNO) VALUES (" & _
                                        "@ADAYID,@REFADSOYAD,@REFFIRMA,@REFPOZISYON,@REFTELNO)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", AdayId)
                Command.Parameters.AddWithValue("@REFADSOYAD", Referans.REFADSOYAD)
                Command.Parameters.AddWithValue("@REFFIRMA", Referans.REFFIRMA)
                Command.Parameters.AddWithValue("@REFPOZISYON", Referans.REFPOZISYON)
                Command.Parameters.AddWithValue("@REFTELNO", Referans.REFTELNO)
                Command.ExecuteNonQuery()
            Next

            'Tecrube kaydet
            Command.CommandText = "DELETE FROM " & IKName & "..TIK_ISEALIMTECRUBE WHERE ADAYID=@ADAYID"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@ADAYID", AdayId)
            Command.ExecuteNonQuery()
            For Each Tecrube In Tecrubeler
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMTECRUBE (" &
                                        "ADAYID,TECFIRMA,TECGOREV,TECGIRTAR,TECCIKTAR,TECTOPLAMCALISMA,TECAYRILISNEDEN,TECACIK1) VALUES (" & _
                                        "@ADAYID,@TECFIRMA,@TECGOREV,@TECGIRTAR,@TECCIKTAR,@TECTOPLAMCALISMA,@TECAYRILISNEDEN,@TECACIK1)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", AdayId)
                Command.Parameters.AddWithValue("@TECFIRMA", Tecrube.TECFIRMA)
                Command.Parameters.AddWithValue("@TECGOREV", Tecrube.TECGOREV)
                Command.Parameters.AddWithValue("@TECGIRTAR", Tecrube.TECGIRTAR)
                Command.Parameters.AddWithValue("@TECCIKTAR", Tecrube.TECCIKTAR)
                Command.Parameters.AddWithValue("@TECTOPLAMCALISMA", Tecrube.TECTOPLAMCALISMA)
                Command.Parameters.AddWithValue("@TECAYRILISNEDEN", Tecrube.TECAYRILISNEDEN)
                Command.Parameters.AddWithValue("@TECACIK1", Tecrube.TECACIK1)
                Command.ExecuteNonQuery()
            Next

            'Hobi kaydet
            Command.CommandText = "DELETE FROM " & IKName & "..TIK_ISEALIMHOBI WHERE ADAYID=@ADAYID"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@ADAYID", AdayId)
            Command.ExecuteNonQuery()
            ' Hobby rows carry only a description besides the candidate id, so duplicates in the
            ' list become duplicate rows.
            For Each Hobi In Hobiler
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMHOBI (" &
                                        "ADAYID,HOBIACIK) VALUES (" & _
                                        "@ADAYID,@HOBIACIK)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", AdayId)
                Command.Parameters.AddWithValue("@HOBIACIK", Hobi.HOBIACIK)
                Command.ExecuteNonQuery()
            Next

            'Ogrenim kaydet
            Command.CommandText = "DELETE FROM " & IKName & "..TIK_ISEALIMOGRENIM WHERE ADAYID=@ADAYID"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@ADAYID", AdayId)
            Command.ExecuteNonQuery()
            ' Reads from model.Ogrenim, the only list whose model property name differs from its
            ' local variable.
            For Each OgrenimSatiri In Ogrenimler
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMOGRENIM (" &
                                        "ADAYID,OGROKUL,OGROKULBOLUM,OGRIL,OGRBASTAR,OGRBITTAR,OGRNOTORT) VALUES (" & _
                                        "@ADAYID,@OGROKUL,@OGROKULBOLUM,@OGRIL,@OGRBASTAR,@OGRBITTAR,@OGRNOTORT)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", AdayId)
                Command.Parameters.AddWithValue("@OGROKUL", OgrenimSatiri.OGROKUL)
                Command.Parameters.AddWithValue("@OGROKULBOLUM", OgrenimSatiri.OGROKULBOLUM)
                Command.Parameters.AddWithValue("@OGRIL", OgrenimSatiri.OGRIL)
                Command.Parameters.AddWithValue("@OGRBASTAR", OgrenimSatiri.OGRBASTAR)
                Command.Parameters.AddWithValue("@OGRBITTAR", OgrenimSatiri.OGRBITTAR)
                Command.Parameters.AddWithValue("@OGRNOTORT", OgrenimSatiri.OGRNOTORT)
                Command.ExecuteNonQuery()
            Next

            'Dil kaydet
            Command.CommandText = "DELETE FROM " & IKName & "..TIK_ISEALIMDIL WHERE ADAYID=@ADAYID"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@ADAYID", AdayId)
            Command.ExecuteNonQuery()
            For Each Dil In Diller
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMDIL (" &
                                        "ADAYID,DILAD,DILOKUMA,DILYAZMA,DILKONUSMA) VALUES (" & _
                                        "@ADAYID,@DILAD,@DILOKUMA,@DILYAZMA,@DILKONUSMA)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", AdayId)
                Command.Parameters.AddWithValue("@DILAD", Dil.DILAD)
                Command.Parameters.AddWithValue("@DILOKUMA", Dil.DILOKUMA)
                Command.Parameters.AddWithValue("@DILYAZMA", Dil.DILYAZMA)
                Command.Parameters.AddWithValue("@DILKONUSMA", Dil.DILKONUSMA)
                Command.ExecuteNonQuery()
            Next

            'Beceri kaydet
            Command.CommandText = "DELETE FROM " & IKName & "..TIK_ISEALIMBECERI WHERE ADAYID=@ADAYID"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@ADAYID", AdayId)
            Command.ExecuteNonQuery()
            ' Skills are the last table written. Any failure up to this point leaves nothing
            ' committed when this method owns the transaction.
            For Each Beceri In Beceriler
                Command.CommandText = "INSERT INTO " & IKName & "..TIK_ISEALIMBECERI (" &
                                        "ADAYID,BECERITIP,BECERIADI,BECERIDERECE,BECERIACIK) VALUES (" & _
                                        "@ADAYID,@BECERITIP,@BECERIADI,@BECERIDERECE,@BECERIACIK)"
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@ADAYID", AdayId)
                Command.Parameters.AddWithValue("@BECERITIP", Beceri.BECERITIP)
                Command.Parameters.AddWithValue("@BECERIADI", Beceri.BECERIADI)
                Command.Parameters.AddWithValue("@BECERIDERECE", Beceri.BECERIDERECE)
                Command.Parameters.AddWithValue("@BECERIACIK", Beceri.BECERIACIK)
                Command.ExecuteNonQuery()
            Next

            ' Commit happens only when this method began the transaction. A caller-supplied
            ' transaction stays open and attached to the command.
            If Tran IsNot Nothing Then
                Tran.Commit()
                ' Detaching the finished transaction stops later statements on this shared command
                ' from referring to a transaction that has already completed.
                Command.Transaction = Nothing
            End If

            ' Set only after a successful commit or a caller-owned run. The default of 0 never
            ' reaches the caller, because the failure path throws instead of returning.
            Result.AdayId = AdayId

            Return Result
        Catch ex As Exception
            If Tran IsNot Nothing Then
                ' Detached before rolling back, so the command is free of the transaction even if
                ' Rollback itself throws.
                Command.Transaction = Nothing
                ' An error from Rollback, for example when the connection has already dropped, is
                ' discarded. The rethrow below then carries the original failure's message.
                Try
                    Tran.Rollback()
                Catch
                End Try
                ' Undoes the id written into the caller's model by the rolled-back insert. A retry
                ' with the same model will then insert again instead of updating a row that no
                ' longer exists. With a caller-owned transaction the id is left as assigned.
                If YeniAday Then Aday.ADAYID = 0
            End If
            ' Only the message is carried over, with a prefix. The original exception is not
            ' attached as the inner exception, so its type and stack trace are not passed to the
            ' caller.
            Throw New System.Exception("Hata oluştu: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Nested result type. Its only content is the candidate id produced by InsertIseAlim.
    ''' </summary>
    Public Class IResultIseAlim
        Public Property AdayId As Integer = 0
    End Class
End Class
End Namespace
