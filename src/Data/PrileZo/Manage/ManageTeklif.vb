' Keeps the extra-field rows of a quote (TTEKFIS) and of its lines, and turns an approved quote
' into a sales order. Every method uses the one SqlCommand given to the constructor, in turn, by
' swapping its CommandText and parameters, so calls must not overlap. Every table is named as
' SirketName..Table, so Islemler.SirketName chooses the database. CreateToplam and CreateHarToplam
' write the header-level and line-level extra rows that TeklifOnay later reads back. TeklifOnay
' reads the lines, item features, customer, extras and header, then passes one SIPFIS to
' ManageSiparis.CreateSiparis. It then records the approval, links the quote, copies descriptions
' and the payment plan, and logs an activity.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.PrileZo.Models.ModelTeklif

Namespace Data.PrileZo.Manage
    ''' <summary>
    ''' Derives from ModelTeklif, so the TTEKFIS, TTEKFISTOPLAM and TTEKHARTOPLAM row types are used
    ''' here without qualification.
    ''' </summary>
    Public Class ManageTeklif
        Inherits Models.ModelTeklif
        ''' <summary>
        ''' Set once in Hazirla. Every query and write in this class runs through this one command,
        ''' and each method sets CommandText before it executes. Parameters are cleared around each
        ''' parameterised statement, so leftovers from one call do not reach the next.
        ''' </summary>
        Private Command As SqlCommand
        ''' <summary>
        ''' Kept only to be handed on, together with KulKod, to the ManageSiparis that TeklifOnay
        ''' creates.
        ''' </summary>
        Dim MasterName As String
        Dim KulKod As String
        Dim Msg As New Editors.Messages
        ''' <summary>
        ''' Turns dates and decimals into the text that is spliced between quotes in the INSERT
        ''' statements of CreateToplam and CreateHarToplam.
        ''' </summary>
        Dim Con As New Convert

        Private General As Data.Eta.Genel
        Private Mizan As Data.Eta.Mizan

        Public Shared TeklifTName As String = "TTEKFIS"
        Public Shared TekHarTName As String = "TTEKHAR"
        Public Shared TekTopTName As String = "TTEKFISTOPLAM"
        ''' <summary>
        ''' Uses whatever database Islemler.SirketName already names.
        ''' </summary>
        Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String)
            Hazirla(_Command, _MasterName, _KulKod)
        End Sub
        ''' <summary>
        ''' Runs the same preparation and then sets Islemler.SirketName. That value prefixes every
        ''' table name in this class, so it applies to every later statement that reads it.
        ''' </summary>
        Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String, _SirketName As String)
            Hazirla(_Command, _MasterName, _KulKod)

            Islemler.SirketName = _SirketName
        End Sub

        ''' <summary>
        ''' The command must be assigned before General and Mizan are built, because both are given
        ''' it.
        ''' </summary>
        Private Sub Hazirla(_Command As SqlCommand, _MasterName As String, _KulKod As String)
            Command = _Command
            ' A command whose connection has no connection string is rejected before any attempt
            ' to open it.
            If Command.Connection.ConnectionString = "" Then Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            ' Open is called for any state other than Open, so a closed connection is opened here
            ' and stays open for the later calls.
            If Command.Connection.State <> ConnectionState.Open Then Command.Connection.Open()
            MasterName = _MasterName
            KulKod = _KulKod
            General = New Data.Eta.Genel(Command)
            Mizan = New Data.Eta.Mizan(Command)
        End Sub

        ''' <summary>
        ''' Writes one TTEKFISTOPLAM row per entry. The date, TFTREFNO (Fis.TEKFISID), source,
        ''' customer code and first two document numbers come from the header Fis, so these header
        ''' values replace whatever the entries hold. The other columns come from each entry.
        ''' </summary>
        Public Sub CreateToplam(_Toplam As List(Of TTEKFISTOPLAM), Fis As TTEKFIS)
            Try

                ' Rows go in ascending TFTKONU order. For example, entries with TFTKONU 6757 and
                ' 6417 are inserted as 6417 first, then 6757.
                For Each satir In _Toplam.OrderBy(Function(x) x.TFTKONU)
                    ' Numbers and dates are spliced in as text made by Con. Every string that can
                    ' be Nothing goes through a named parameter instead.
                    Command.CommandText = $"INSERT INTO {Islemler.SirketName}..TTEKFISTOPLAM(TFTTAR,TFTREFNO,TFTTIPI,TFTGCFLAG,TFTKAYONC,TFTAKFLAG,
TFTKAYNAK,TFTIADEFLAG,TFTKDVDAHILFLAG,TFTCARKOD,TFTEVRAKNO1,TFTEVRAKNO2,TFTEVRAKNO3,TFTKONU,TFTBASLIK,TFTTUTAR,TFTONCELIK,TFTFORMUL,TFTMATRAH,TFTORAN,TFTKDVORAN,
TFTDOVKOD,TFTDOVTUR,TFTDOVTUTAR,TFTVADETAR,TFTTAMSAYI1,TFTTAMSAYI2,TFTTAMSAYI3,TFTKOSUL,TFTACIKLAMA1,TFTSAYI1,TFTVADESAYI,TFTKARTKOD,TFTEFATFLAG) 
VALUES('{Con.DateToSting(Fis.TEKFISTAR)}','{Fis.TEKFISID}','{satir.TFTTIPI}','{satir.TFTGCFLAG}','{satir.TFTKAYONC}',
'{satir.TFTAKFLAG}','{Fis.TEKFISKAYNAK}','{satir.TFTIADEFLAG}','{satir.TFTKDVDAHILFLAG}',@carkod,
@evrakno1,@evrakno2,@evrakno3,'{satir.TFTKONU}',@baslik,
'{Con.DecimalToSting(satir.TFTTUTAR)}','{satir.TFTONCELIK}',@formul,'{Con.DecimalToSting(satir.TFTMATRAH)}',
'{Con.DecimalToSting(satir.TFTORAN)}','{Con.DecimalToSting(satir.TFTKDVORAN)}',@dovkod,@dovtur,
'{Con.DecimalToSting(satir.TFTDOVTUTAR)}','{Con.DateToSting(satir.TFTVADETAR)}','{satir.TFTTAMSAYI1}','{satir.TFTTAMSAYI2}',
'{satir.TFTTAMSAYI3}',@kosul,@aciklama1,'{Con.DecimalToSting(satir.TFTSAYI1)}','{satir.TFTVADESAYI}',
@kartkod,'{satir.TFTEFATFLAG}')"
                    ' A stale parameter collection would break the statement, because AddWithValue
                    ' below fails on a name that is already present.
                    Command.Parameters.Clear()
                    ' If(x, "") sends an empty text in place of a Nothing value, so these columns
                    ' never get NULL from this method.
                    Command.Parameters.AddWithValue("@carkod", If(Fis.TEKFISCARKOD, ""))
                    Command.Parameters.AddWithValue("@evrakno1", If(Fis.TEKFISEVRAKNO, ""))
                    Command.Parameters.AddWithValue("@evrakno2", If(Fis.TEKFISEVRAKNO2, ""))
                    Command.Parameters.AddWithValue("@evrakno3", If(satir.TFTEVRAKNO3, ""))
                    Command.Parameters.AddWithValue("@baslik", If(satir.TFTBASLIK, ""))
                    Command.Parameters.AddWithValue("@formul", If(satir.TFTFORMUL, ""))
                    Command.Parameters.AddWithValue("@dovkod", If(satir.TFTDOVKOD, ""))
                    Command.Parameters.AddWithValue("@dovtur", If(satir.TFTDOVTUR, ""))
                    Command.Parameters.AddWithValue("@kosul", If(satir.TFTKOSUL, ""))
                    Command.Parameters.AddWithValue("@aciklama1", If(satir.TFTACIKLAMA1, ""))
                    Command.Parameters.AddWithValue("@kartkod", If(satir.TFTKARTKOD, ""))
                    ' Each entry is its own INSERT. If one fails, the rows already inserted stay
                    ' unless the caller has attached a transaction to Command.
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                Next
            Catch ex As Exception
                ' Folds the message and the stack trace into the text of a plain Exception.
                ' Callers see only that type, and the original exception is not attached as an
                ' inner exception.
                Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Rows written by CreateToplam carry Fis.TEKFISID in TFTREFNO, so passing that id removes
        ''' all header extras of the quote.
        ''' </summary>
        Public Sub DeleteToplam(RefNo As Integer)
            Try
                ' Deleting rows that do not exist is not an error; ExecuteNonQuery just affects
                ' zero rows.
                Command.CommandText = $"DELETE FROM {Islemler.SirketName}..TTEKFISTOPLAM WHERE TFTREFNO='{RefNo}'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Writes one TTEKHARTOPLAM row per entry. Unlike CreateToplam, every column, including
        ''' THTREFNO and THTTIPI, comes from the entry itself. TeklifOnay matches THTREFNO to a
        ''' quote line id and THTTIPI to the quote id.
        ''' </summary>
        Public Sub CreateHarToplam(_Toplam As List(Of TTEKHARTOPLAM))
            Try
                For Each satir In _Toplam.OrderBy(Function(x) x.THTKONU)
                    ' Rows with THTKONU '1' and '2' are the ones TeklifOnay reads back as a line's
                    ' packaging text and packaging quantity.
                    Command.CommandText = $"INSERT INTO {Islemler.SirketName}..TTEKHARTOPLAM(THTTAR,THTREFNO,THTTIPI,THTGCFLAG,THTKAYONC,THTAKFLAG,THTKAYNAK,THTIADEFLAG,THTKDVDAHILFLAG,
THTCARKOD,THTEVRAKNO1,THTEVRAKNO2,THTEVRAKNO3,THTKONU,THTBASLIK,THTTUTAR,THTONCELIK,THTFORMUL,THTMATRAH,THTORAN,THTKDVORAN,THTDOVKOD,THTDOVTUR,THTDOVTUTAR,
THTVADETAR,THTTAMSAYI1,THTTAMSAYI2,THTTAMSAYI3,THTKOSUL,THTACIKLAMA1,THTSAYI1,THTVADESAYI,THTKARTKOD,THTEFATFLAG) 
VALUES('{Con.DateToSting(satir.THTTAR)}','{satir.THTREFNO}','{satir.THTTIPI}','{satir.THTGCFLAG}','{satir.THTKAYONC}',
'{satir.THTAKFLAG}','{satir.THTKAYNAK}','{satir.THTIADEFLAG}','{satir.THTKDVDAHILFLAG}',@carkod,
@evrakno1,@evrakno2,@evrakno3,'{satir.THTKONU}',@baslik,
'{Con.DecimalToSting(satir.THTTUTAR)}','{satir.THTONCELIK}',@formul,'{Con.DecimalToSting(satir.THTMATRAH)}',
'{Con.DecimalToSting(satir.THTORAN)}','{Con.DecimalToSting(satir.THTKDVORAN)}',@dovkod,@dovtur,
'{Con.DecimalToSting(satir.THTDOVTUTAR)}','{Con.DateToSting(satir.THTVADETAR)}','{satir.THTTAMSAYI1}','{satir.THTTAMSAYI2}',
'{satir.THTTAMSAYI3}',@kosul,@aciklama1,'{Con.DecimalToSting(satir.THTSAYI1)}','{satir.THTVADESAYI}'
,@kartkod,'{satir.THTEFATFLAG}')"
                    Command.Parameters.Clear()
                    ' Nothing values are sent as empty text, as in CreateToplam.
                    Command.Parameters.AddWithValue("@carkod", If(satir.THTCARKOD, ""))
                    Command.Parameters.AddWithValue("@evrakno1", If(satir.THTEVRAKNO1, ""))
                    Command.Parameters.AddWithValue("@evrakno2", If(satir.THTEVRAKNO2, ""))
                    Command.Parameters.AddWithValue("@evrakno3", If(satir.THTEVRAKNO3, ""))
                    Command.Parameters.AddWithValue("@baslik", If(satir.THTBASLIK, ""))
                    Command.Parameters.AddWithValue("@formul", If(satir.THTFORMUL, ""))
                    Command.Parameters.AddWithValue("@dovkod", If(satir.THTDOVKOD, ""))
                    Command.Parameters.AddWithValue("@dovtur", If(satir.THTDOVTUR, ""))
                    Command.Parameters.AddWithValue("@kosul", If(satir.THTKOSUL, ""))
                    Command.Parameters.AddWithValue("@aciklama1", If(satir.THTACIKLAMA1, ""))
                    Command.Parameters.AddWithValue("@kartkod", If(satir.THTKARTKOD, ""))
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                Next
            Catch ex As Exception
                Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
            End Try
        End Sub
        ''' <summary>
        ''' Filters on THTTIPI, the column TeklifOnay matches to the quote id. Passing a quote id
        ''' therefore removes the line-level extras of every line of that quote.
        ''' </summary>
        Public Sub DeleteHarToplam(RefNo As Integer)
            Try
                ' The number is compared as quoted text, so SQL Server converts it for the
                ' comparison.
                Command.CommandText = $"DELETE FROM {Islemler.SirketName}..TTEKHARTOPLAM WHERE THTTIPI='{RefNo}'"
                Command.ExecuteNonQuery()
            Catch ex As Exception
                Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Builds a sales order from quote TeklifId. It copies the lines, matching item attributes,
        ''' extra fields, ACIKTIP 2 descriptions and, when enabled, the payment plan. It then
        ''' records the approval, links the quote to the order and logs a won or lost activity.
        ''' Returns the new order ref number, or 0 when the quote header does not exist. A rejected
        ''' quote gets only the approval row and the lost activity, and 0 is returned.
        ''' </summary>
        Public Function TeklifOnay(TeklifId As Integer, _FisTipi As Integer, Kaynak As ElleVel.Obredex.Enums.Moduller, _TeklifOnay As List(Of TTEKFISONAY)) As Integer
            Try
                ' Shares this class's command and company, so the order is written on the same
                ' connection.
                Dim mngSiparis As New Data.Eta.Manage.ManageSiparis(Command, MasterName, KulKod, Islemler.SirketName)
                ' Holds at most one header. SIPHAREKET and SIPHAROZELLIK below point at the two
                ' lists that follow, so those lists must be complete before CreateSiparis runs.
                Dim _Fis As New List(Of Data.Eta.Models.ModelSiparisGrup.SIPFIS)
                Dim _Satirlar As New List(Of Data.Eta.Models.ModelSiparisGrup.SIPHAR)
                Dim _Toplam As New List(Of Data.Eta.Models.ModelSiparisGrup.SIPFISTOPLAM)
                Dim _Ozellik As New List(Of Data.Eta.Models.ModelSiparisGrup.TSTKHAROZELLIK)


                ' For each quote line, the subqueries pick the first line-extra row whose THTREFNO
                ' is the line id and whose THTTIPI is the quote id. THTKONU '1' gives
                ' TEKHARAMBALAJ and '2' gives TEKHARAMBALAJMIK. A line with no such row gets an
                ' empty text and 0.
                Command.CommandText = $"SELECT *,
ISNULL((SELECT TOP 1 THTACIKLAMA1 FROM {Islemler.SirketName}..TTEKHARTOPLAM WHERE THTREFNO=TEKHARID AND THTTIPI=TEKHARTEKFISID AND THTKONU='{1}'),'') AS TEKHARAMBALAJ,
ISNULL((SELECT TOP 1 THTSAYI1 FROM {Islemler.SirketName}..TTEKHARTOPLAM WHERE THTREFNO=TEKHARID AND THTTIPI=TEKHARTEKFISID AND THTKONU='{2}'),0) AS TEKHARAMBALAJMIK 
FROM {Islemler.SirketName}..TTEKHAR WITH(NOLOCK) WHERE TEKHARTEKFISID='{TeklifId}'"

                ' The adapter keeps a reference to Command as its select command, so each later
                ' Fill runs whatever CommandText holds at that moment.
                Dim Adp As New SqlClient.SqlDataAdapter(Command)
                Dim DtList As New DataTable
                Adp.Fill(DtList)

                ' Uses the Kaynak passed in by the caller. Kaynak is replaced by the header's
                ' value further down, and only the later queries see that new value.
                Command.CommandText = $"SELECT * FROM {Islemler.SirketName}..TSTKHAROZELLIK WHERE STKFISID='{TeklifId}' AND STKMODUL='{CInt(Kaynak)}'"
                Dim DtOzellik As New DataTable
                ' Runs the TSTKHAROZELLIK query through the adapter built on the same command.
                Adp.Fill(DtOzellik)


                ' Called after the order is created, with the new order's ref number.
                Dim Mzn As New Data.Eta.Mizan(Command)

                ' Lines are added in the order the table returns them, because the query has no
                ' ORDER BY.
                For i As Integer = 0 To DtList.Rows.Count - 1
                    Dim Row As DataRow = DtList(i)

                    ' Most values are copied as text and converted by the property types.
                    ' SIPHARTOPLAMTUT is worked out here: with TEKHARKDVTUTAR 18 and
                    ' TEKHARNETFIYAT 100 it is 118. A NULL in either column gives an empty text,
                    ' and CDec then throws. Every line is marked with SIPHARKARSILAFLAG 1.
                    _Satirlar.Add(New Data.Eta.Models.ModelSiparisGrup.SIPHAR With {.SIPHARSIRANO = Row("TEKHARSIRANO").ToString,
                   .SIPHARACIKLAMA1 = Row("TEKHARACIKLAMA").ToString,
                   .SIPHARACIKLAMA2 = Row("TEKHARACIKLAMA2").ToString,
                   .SIPHARACIKLAMA3 = Row("TEKHARACIKLAMA3").ToString,
                   .SIPHARFIYAT = Row("TEKHARFIYAT").ToString,
                   .SIPHARMIKTAR = Row("TEKHARMIKTAR").ToString,
                   .SIPHARMIKTAR2 = Row("TEKHARMIKTAR2").ToString,
                   .SIPHARMIKTAR3 = Row("TEKHARMIKTAR3").ToString,
                   .SIPHARACIKLAMA = Row("TEKHARACIKLAMA").ToString,
                   .SIPHARTUTAR = Row("TEKHARTUTAR").ToString,
                   .SIPHARSTKBRM = Row("TEKHARSTKBRM").ToString,
                   .SIPHARSTKCINS = Row("TEKHARSTKCINS").ToString,
                   .SIPHARSTKKOD = Row("TEKHARSTKKOD").ToString,
                   .SIPHARKDVYUZ = Row("TEKHARKDVYUZ").ToString,
                   .SIPHARKDVTUTAR = Row("TEKHARKDVTUTAR").ToString,
                   .SIPHARDOVKOD = Row("TEKHARDOVKOD").ToString,
                   .SIPHARDOVTUR = Row("TEKHARDOVTUR").ToString,
                   .SIPHARDOVKUR = Row("TEKHARDOVKUR").ToString,
                   .SIPHARDOVFIYAT = Row("TEKHARDOVFIYAT").ToString,
                   .SIPHARDOVTUTAR = Row("TEKHARDOVTUTAR").ToString,
                   .SIPHARISKYUZ1 = Row("TEKHARISKYUZ1").ToString,
                   .SIPHARISKYUZ2 = Row("TEKHARISKYUZ2").ToString,
                   .SIPHARISKYUZ3 = Row("TEKHARISKYUZ3").ToString,
                   .SIPHARISKYUZ4 = Row("TEKHARISKYUZ4").ToString,
                   .SIPHARISKYUZ5 = Row("TEKHARISKYUZ5").ToString,
                   .SIPHARISKYTUT1 = Row("TEKHARISKYTUT1").ToString,
                   .SIPHARISKYTUT2 = Row("TEKHARISKYTUT2").ToString,
                   .SIPHARISKYTUT3 = Row("TEKHARISKYTUT3").ToString,
                   .SIPHARISKYTUT4 = Row("TEKHARISKYTUT4").ToString,
                   .SIPHARISKYTUT5 = Row("TEKHARISKYTUT5").ToString,
                   .SIPHARTERMINTAR = Row("TEKHARTERMINTAR").ToString,
                   .SIPHAREBTAGR = Row("TEKHARAGIRLIK").ToString,
                   .SIPHAREBTEN = Row("TEKHAREN").ToString,
                   .SIPHAREBTHCM = Row("TEKHARHACIM").ToString,
                   .SIPHAREBTBOY = Row("TEKHARBOY").ToString,
                   .SIPHAREBTYUK = Row("TEKHARYUKSEKLIK").ToString,
                   .SIPHARTOPLAMIND = Row("TEKHARINDTOP").ToString,
                   .SIPHARBARKOD = Row("TEKHARBARKOD").ToString.Trim,
                   .SIPHARBENZERKOD = Row("TEKHARBENZERKOD").ToString.Trim,
                   .SIPHAROZDESKOD = Row("TEKHAROZDESKOD").ToString.Trim,
                   .SIPHARNETFIYAT = Row("TEKHARNETFIYAT").ToString,
                   .SIPHARKDVMATRAH = Row("TEKHARKDVMATRAH").ToString,
                   .SIPHARKODTIP = Row("TEKHARKODTIP").ToString,
                   .SIPHAROZKOD = Row("TEKHAROZKOD").ToString.Trim,
                   .SIPHARDEPOKOD = Row("TEKHARDEPOKOD").ToString.Trim,
                   .SIPHARFIYTIP = Row("TEKHARFIYTIP").ToString,
                   .SIPHARTOPLAMTUT = CDec(Row("TEKHARKDVTUTAR").ToString) + CDec(Row("TEKHARNETFIYAT").ToString),
                   .SIPHARNETTUTAR = Row("TEKHARNETFIYAT").ToString,
                   .SIPHAROTVMATRAH = Row("TEKHARNETFIYAT").ToString,
                   .SIPHAROTVTUTAR = Row("TEKHARNETFIYAT").ToString,
                   .SIPHARAMBALAJ = Row("TEKHARAMBALAJ").ToString,
                   .SIPHARAMBALAJMIK = Row("TEKHARAMBALAJMIK").ToString,
                   .SIPHARPARTINO = Row("TEKHARPARTINO").ToString.Trim,
                   .SIPHARKARSILAFLAG = 1})

                    ' Every feature row whose trimmed stock code equals this line's stock code is
                    ' added. Two lines with the same stock code therefore add the same feature
                    ' rows twice.
                    For t As Integer = 0 To DtOzellik.Rows.Count - 1
                        If Row("TEKHARSTKKOD").ToString.Trim = DtOzellik(t)("STKHAROZSTKKOD").ToString().Trim Then
                            ' The copy gets STKFISID 0 and STKMODUL 17 in place of the quote's
                            ' values.
                            _Ozellik.Add(New Data.Eta.Models.ModelSiparisGrup.TSTKHAROZELLIK With {.STKFISID = 0,
                                                .STKHAROZSTKKOD = DtOzellik(t)("STKHAROZSTKKOD").ToString().Trim,
                                                .STKHARDEGER = DtOzellik(t)("STKHARDEGER").ToString().Trim,
                                                .STKHARDEGER2 = DtOzellik(t)("STKHARDEGER2").ToString().Trim,
                                                .STKHARDEGER3 = DtOzellik(t)("STKHARDEGER3").ToString().Trim,
                                                .STKHARDEGER4 = DtOzellik(t)("STKHARDEGER4").ToString().Trim,
                                                .STKHARDEGER5 = DtOzellik(t)("STKHARDEGER5").ToString().Trim,
                                                .STKHAROZELLIK = DtOzellik(t)("STKHAROZELLIK").ToString().Trim,
                                                .STKMODUL = 17})
                        End If
                    Next
                Next


                Dim Cnv As New Convert
                Dim CariKod As String = ""
                Dim CariTip As String = ""
                Dim CariUnv As String = ""
                ' If the header row is missing, all three values stay empty here.
                Command.CommandText = $"SELECT TOP 1 TEKFISCARKOD, TEKFISCARTIP, TEKFISCARUNVAN 
                       FROM {Islemler.SirketName}..TTEKFIS WITH(NOLOCK) 
                       WHERE TEKFISID='{TeklifId}'"
                Using dr As SqlDataReader = Command.ExecuteReader
                    If dr.Read Then
                        CariTip = dr("TEKFISCARTIP").ToString.Trim
                        CariKod = dr("TEKFISCARKOD").ToString.Trim
                        CariUnv = dr("TEKFISCARUNVAN").ToString.Trim
                    End If
                End Using
                ' Any customer type other than "Kayıtlı" is looked up in CARKART, matching the
                ' quote's customer code to CAROZELKARTNO.
                If CariTip <> "Kayıtlı" Then
                    Command.CommandText = $"SELECT TOP 1 CARKOD, CARUNVAN 
                           FROM {Islemler.SirketName}..CARKART WITH(NOLOCK) 
                           WHERE CAROZELKARTNO=@ozelkartno"
                    Command.Parameters.Clear()
                    ' The code goes in as a parameter. It is cleared after the lookup, so the
                    ' extras query below runs with no parameters.
                    Command.Parameters.AddWithValue("@ozelkartno", CariKod)
                    Using dr2 As SqlDataReader = Command.ExecuteReader
                        ' If no card matches, the quote's code, title and type are kept as they
                        ' are.
                        If dr2.Read Then
                            ' A match with a non-empty code replaces the code and title with the
                            ' card's values and marks the customer as "Kayıtlı". A match with an
                            ' empty code stops the whole approval with the message below.
                            If CariKod <> "" Then
                                CariKod = dr2("CARKOD").ToString.Trim
                                CariUnv = dr2("CARUNVAN").ToString.Trim
                                CariTip = "Kayıtlı"
                            Else
                                Throw New Exception("Lütfen Potansiyel Kartı Cari Karta Dönüştürünüz ...")
                            End If
                        End If
                    End Using
                    Command.Parameters.Clear()
                End If

                ' TEKİFTEKİ EK ALANLARI AL
                Command.CommandText = $"SELECT * FROM {Islemler.SirketName}..TTEKFISTOPLAM WHERE TFTREFNO ='{TeklifId}' ORDER BY TFTKONU"
                ' Extras come in ascending TFTKONU order. When the same TFTKONU appears twice, the
                ' later row overwrites the earlier value in the loop.
                Dim adp2 As New SqlClient.SqlDataAdapter(Command)
                Dim ds2 As New DataTable
                adp2.Fill(ds2)

                Dim SevkEden, TasUnvan As String
                SevkEden = "" : TasUnvan = ""
                Dim VerKimTip As Integer = 0
                Dim VerKimNo, ProjeNo, SurucuKod, SurucuAdı, SurucuSoyadı, SurucuTc, Arac As String
                VerKimNo = "" : ProjeNo = "" : SurucuKod = "" : SurucuAdı = "" : SurucuSoyadı = "" : SurucuTc = "" : Arac = ""

                Dim Kapora As Integer = 0
                Dim KaporaDovkod As String = ""

                ' Each recognised TFTKONU fills one order header field. Rows with other values are
                ' read but ignored.
                For i As Integer = 0 To ds2.Rows.Count - 1
                    Dim tmskonu As String = ds2(i)("TFTKONU").ToString
                    Dim Aciklama1 As String = ds2(i)("TFTACIKLAMA1").ToString
                    ' CInt requires TFTTAMSAYI1 to hold a number in every row, including rows
                    ' whose TFTKONU is not used. A NULL gives an empty text and throws.
                    Dim tmsayi1 As String = CInt(ds2(i)("TFTTAMSAYI1").ToString())
                    ' An empty TFTTUTAR or TFTORAN counts as 0. Any other text must convert to
                    ' Decimal or the approval fails.
                    Dim Tutar As Decimal = If(ds2(i)("TFTTUTAR").ToString = "", 0, CDec(ds2(i)("TFTTUTAR").ToString))
                    Dim Orani As Decimal = If(ds2(i)("TFTORAN").ToString = "", 0, CDec(ds2(i)("TFTORAN").ToString))
                    ' Only TFTKONU 6418 uses TFTTAMSAYI1, and only 6759 uses TFTTUTAR. The other
                    ' listed values take TFTACIKLAMA1.
                    Select Case tmskonu
                        Case 6757
                            SevkEden = Aciklama1
                        Case 6417
                            TasUnvan = Aciklama1
                        Case 6418
                            VerKimTip = tmsayi1
                        Case 6419
                            VerKimNo = Aciklama1
                        Case 6753
                            ProjeNo = Aciklama1
                        Case 6758
                            SurucuKod = Aciklama1
                        Case 6421
                            SurucuAdı = Aciklama1
                        Case 6422
                            SurucuSoyadı = Aciklama1
                        Case 6423
                            SurucuTc = Aciklama1
                        Case 6424
                            Arac = Aciklama1
                        Case 6759
                            KaporaDovkod = Aciklama1
                            ' Convert.ToInt32 rounds the decimal amount to the nearest integer,
                            ' with ties going to the even number. So 250.5 becomes 250 and 251.5
                            ' becomes 252.
                            Kapora = System.Convert.ToInt32(Tutar)
                    End Select
                Next
                Dim Adres1, Adres2, Adres3 As String
                Adres1 = "" : Adres2 = "" : Adres3 = ""
                ' Reads the full header row. The order is built only if this row exists.
                Command.CommandText = $"SELECT TOP 1 * FROM {Islemler.SirketName}..TTEKFIS WITH(NOLOCK) WHERE TEKFISID='{TeklifId}'"
                Using drSip As SqlDataReader = Command.ExecuteReader
                    If drSip.Read Then
                        If Islemler.Config(0).MdlTeklifYusal Then
                            Adres1 = drSip("TEKFISSEVKCARUNVAN").ToString.Trim
                            Adres2 = drSip("TEKFISCARADR1").ToString.Trim
                            Adres3 = drSip("TEKFISCARADR2").ToString.Trim
                        Else
                            Adres1 = drSip("TEKFISCARADR1").ToString.Trim
                            Adres2 = drSip("TEKFISCARADR2").ToString.Trim
                            Adres3 = drSip("TEKFISCARADR3").ToString.Trim
                        End If

                        ' Replaces the caller's Kaynak with the header's source. The descriptions
                        ' and payment-plan queries and the activity below use this value. The text
                        ' must convert to the enum, or an exception is thrown.
                        Kaynak = drSip("TEKFISKAYNAK").ToString.Trim
                        Dim GNSKYZ As Decimal = drSip("TEKFISGENISKYUZ").ToString.Trim

                        ' The order date is the current time. The ref number starts at 0,
                        ' SIPFISKAYNAK is 17 and the address number is 2. The lines, features and
                        ' extras gathered above are attached here, and the type comes from
                        ' _FisTipi.
                        _Fis.Add(New Data.Eta.Models.ModelSiparisGrup.SIPFIS With {.SIPFISADRES1 = Adres1,
                              .SIPFISADRES2 = Adres2,
                              .SIPFISADRES3 = Adres3,
                              .SIPFISCARUNVAN = CariUnv,
                              .SIPFISCARKOD = CariKod,
                              .SIPFISEVRAKNO2 = drSip("TEKFISEVRAKNO").ToString.Trim,
                              .SIPFISANADEPO = drSip("TEKFISDEPOKOD").ToString.Trim,
                              .SIPFISHAZKOD = drSip("TEKFISHAZKOD").ToString.Trim,
                              .SIPFISHAZNOT = drSip("TEKFISHAZNOT").ToString.Trim,
                              .SIPFISHAZTAR = Cnv.StringToDate(drSip("TEKFISHAZTAR").ToString.Trim),
                              .SIPFISONAYKOD = drSip("TEKFISONAYKOD").ToString.Trim,
                              .SIPFISONAYTAR = Cnv.StringToDate(drSip("TEKFISONAYTAR").ToString.Trim),
                              .SIPFISONAYNOT = drSip("TEKFISONAYNOT").ToString.Trim,
                              .SIPFISKONTKOD = drSip("TEKFISKONTKOD").ToString.Trim,
                              .SIPFISKONTTAR = Cnv.StringToDate(drSip("TEKFISKONTTAR").ToString.Trim),
                              .SIPFISKONTNOT = drSip("TEKFISKONTNOT").ToString.Trim,
                              .SIPFISEVRAKNO3 = drSip("TEKFISTALEPNO").ToString.Trim,
                              .SIPFISTAR = Cnv.StringToDate(Now),
                              .SIPFISSEVNO = drSip("TEKFISSEVNO").ToString.Trim,
                              .SIPFISISYKOD = drSip("TEKFISISYKOD").ToString.Trim,
                              .SIPFISIL = drSip("TEKFISCARIL").ToString,
                              .SIPFISILCE = drSip("TEKFISCARILCE").ToString,
                              .SIPFISDOVKOD = drSip("TEKFISDOVKOD").ToString,
                              .SIPFISDOVKUR = drSip("TEKFISDOVKUR").ToString,
                              .SIPFISDOVTAR = Cnv.StringToDate(drSip("TEKFISDOVTAR").ToString.Trim),
                              .SIPFISDOVTUR = drSip("TEKFISDOVTUR").ToString,
                              .SIPFISKAYNAK = 17,
                              .SIPFISVERDAIRE = drSip("TEKFISVERDAIRE").ToString,
                              .SIPFISVERHESNO = drSip("TEKFISVERHESNO").ToString,
                              .SIPFISOZKOD1 = drSip("TEKFISOZKOD1").ToString,
                              .SIPFISOZKOD2 = drSip("TEKFISOZKOD2").ToString,
                              .SIPFISOZKOD3 = drSip("TEKFISOZKOD3").ToString,
                              .SIPFISVADETAR = Cnv.StringToDate(drSip("TEKFISVADETAR").ToString.Trim),
                              .SIPFISADRESNO = 2,
                              .SIPFISACIKLAMA1 = drSip("TEKFISODEMESEKLI").ToString.Trim,
                              .SIPFISACIKLAMA2 = drSip("TEKFISTESLIMATSEKLI").ToString.Trim,
                              .SIPFISACIKLAMA3 = drSip("TEKFISACIKLAMA").ToString.Trim,
                              .SIPFISGECERTAR = Cnv.StringToDate(drSip("TEKFISGECERLILIKSURE").ToString.Trim),
                              .SIPFISSATKOD = drSip("TEKFISSATKOD").ToString,
                              .SIPFISTIPI = _FisTipi,
                              .SIPFISREFNO = 0,
                              .SIPFISULKE = drSip("TEKFISCARULKE").ToString.Trim,
                              .SIPFISKARSILAFLAG = 1,
                              .SIPFISKESINFLAG = 1,
                              .SIPFISMALTOP = drSip("TEKFISMALTOP").ToString,
                              .SIPFISGENTOPLAM = drSip("TEKFISGENTOP").ToString,
                              .SIPFISGENINDTOP = drSip("TEKFISGENISKTUT").ToString,
                              .SIPFISARATOPLAM = drSip("TEKFISKDVMATRAHI").ToString,
                              .SIPFISTERMINTAR = Cnv.StringToDate(drSip("TEKFISTESLIMATSURE").ToString.Trim),
                              .SIPFISPOSTAKOD = drSip("TEKFISPOSTAKODU").ToString,
                              .SIPFISADRSEVKTELEFON = drSip("TEKFISCARTEL").ToString,
                              .SIPFISADRSEVKYETKILI = drSip("TEKFISSEVKYETKILI").ToString,
                              .SIPFISGENDOVTOP = drSip("TEKFISGENDOVTOP").ToString,
                              .SIPFISFATADR1 = drSip("TEKFISFATADR1").ToString.Trim,
                              .SIPFISFATADR2 = drSip("TEKFISFATADR2").ToString.Trim,
                              .SIPFISFATADR3 = drSip("TEKFISFATADR3").ToString.Trim,
                              .SIPFISFATADRIL = drSip("TEKFISFATIL").ToString.Trim,
                              .SIPFISFATADRULKE = drSip("TEKFISFATULKE").ToString.Trim,
                              .SIPFISFATADRILCE = drSip("TEKFISFATILCE").ToString.Trim,
                              .SIPFISFATADRPOSTA = drSip("TEKFISFATPOSTAKODU").ToString.Trim,
                              .SIPFISFATADRNO = drSip("TEKFISFATADRTIP").ToString.Trim,
                              .SIPFISFATADRTELEFON = drSip("TEKFISCARTEL2").ToString.Trim,
                              .SIPFISFATADRYETKILI = drSip("TEKFISSEVKYETKILI").ToString.Trim,
                              .SIPFISKALINDYTOP = drSip("TEKFISKALINDTYOP").ToString,
                              .SIPFISBRUTTOPLAM = drSip("TEKFISKDVMATRAHI").ToString,
                              .SIPFISYETKILI = drSip("TEKFISYETKILI").ToString.Trim,
                              .SIPFISIHRAC = drSip("TEKFISIHRAC").ToString.Trim,
                              .SIPHAREKET = _Satirlar,
                              .SIPFISTASKOD = SevkEden,
                              .SIPFISTASUNVAN = TasUnvan,
                              .SIPFISVERKIMTIP = VerKimTip,
                              .SIPFISVERKIMNO = VerKimNo,
                              .SIPFISTESLIMEDEN = ProjeNo,
                              .SIPFISSURUCUKODU = SurucuKod,
                              .SIPFISSURUCUADI = SurucuAdı,
                              .SIPFISSURUCUSOYADI = SurucuSoyadı,
                              .SIPFISSURUCUTCNO = SurucuTc,
                              .SIPFISKAPORA = Kapora,
                              .SIPFISKAPORADOVKOD = KaporaDovkod,
                              .SIPFISARACPLAKA = Arac,
                              .SIPHAROZELLIK = _Ozellik,
                              .SIPFISKDVMATRAHI = drSip("TEKFISKDVMATRAHI").ToString,
                              .SIPFISKDVTUTARI = drSip("TEKFISKDVTUTARI").ToString
                              })
                        ' The reader has to be closed before Command runs another statement,
                        ' because without MARS a connection allows only one open reader.
                        drSip.Close()
                        ' rslt(0).RefNo is the new order's ref number. Every record written after
                        ' this point is linked to it. Only an approved quote becomes an order; for
                        ' a rejected one rslt(0).RefNo is 0. Only the first entry of _TeklifOnay is
                        ' used, and an empty list throws here, before the order is created.
                        Dim Onaylandi As Boolean = _TeklifOnay(0).TEKFISONAYFLAG = Enums.TeklifOnayDurum.Onaylandi
                        Dim rslt = If(Onaylandi, mngSiparis.CreateSiparis(_Fis), New List(Of Data.Eta.Manage.ManageSiparis.Result) From {New Data.Eta.Manage.ManageSiparis.Result})

                        ' Runs only when an order was created, so it always gets a real ref
                        ' number.
                        If Onaylandi Then Mzn.Siparis(rslt(0).RefNo)

                        ' The approval time is written as text in yyyyMMdd HH:mm:ss form.
                        Command.CommandText = $"INSERT INTO {Islemler.SirketName}..TTEKFISONAY(TEKFISONAYREFNO, TEKFISONAYKULKOD, TEKFISONAYKULADI, TEKFISONAYFLAG, TEKFISONAYMESAJ, TEKFISONAYTAR, TEKFISONAYPCNAME)
VALUES('{TeklifId}',@kulkod,@kuladi,'{CInt(_TeklifOnay(0).TEKFISONAYFLAG)}',@mesaj,'{Now.ToString("yyyyMMdd HH:mm:ss")}',@pcname)"
                        Command.Parameters.Clear()
                        Command.Parameters.AddWithValue("@kulkod", If(_TeklifOnay(0).TEKFISONAYKULKOD, ""))
                        Command.Parameters.AddWithValue("@kuladi", If(_TeklifOnay(0).TEKFISONAYKULADI, ""))
                        Command.Parameters.AddWithValue("@mesaj", If(_TeklifOnay(0).TEKFISONAYMESAJ, ""))
                        Command.Parameters.AddWithValue("@pcname", If(_TeklifOnay(0).TEKFISONAYPCNAME, ""))
                        Command.ExecuteNonQuery()
                        Command.Parameters.Clear()
                        ' The update is prepared here but runs only on approval. A rejected quote
                        ' keeps its previous TEKFISSIPREFNO.
                        Command.CommandText = $"UPDATE {Islemler.SirketName}..TTEKFIS SET TEKFISSIPREFNO='{rslt(0).RefNo}' WHERE TEKFISID='{TeklifId}' "
                        If Onaylandi Then Command.ExecuteNonQuery()

                        '############ AÇIKLAMALARI AKTAR ...

                        Command.CommandText = $"SELECT * FROM {Islemler.SirketName}..ACIKLAMALAR WHERE ACIKREFNO='{TeklifId}' AND ACIKMODUL='{CInt(Kaynak)}' AND ACIKTIP='2' ORDER BY ACIKITEMNO"
                        ' The table is filled only on approval. On rejection it stays empty and
                        ' the copy loop does nothing.
                        Dim DtAcik As New DataTable
                        If Onaylandi Then Adp.Fill(DtAcik)
                        For i As Integer = 0 To DtAcik.Rows.Count - 1

                            ' Changes only the in-memory row, so the copy is written under the
                            ' order module while the quote's own descriptions stay as they are.
                            DtAcik(i)("ACIKMODUL") = Enums.Moduller.Siparis

                            ' The copy is attached to the new order's ref number. Konu, tip, kod,
                            ' item number and detail are carried over from the source row.
                            Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..ACIKLAMALAR (ACIKMODUL,ACIKKONU,ACIKTIP,ACIKKOD,ACIKREFNO, ACIKITEMNO,ACIKDETAY) VALUES ('" & DtAcik(i)("ACIKMODUL").ToString.Trim & "',@konu,@tip,
                             @kod,'" & rslt(0).RefNo & "',@itemno,@detay)"
                            Command.Parameters.Clear()
                            Command.Parameters.AddWithValue("@konu", DtAcik(i)("ACIKKONU").ToString)
                            Command.Parameters.AddWithValue("@tip", DtAcik(i)("ACIKTIP").ToString)
                            Command.Parameters.AddWithValue("@kod", DtAcik(i)("ACIKKOD").ToString)
                            Command.Parameters.AddWithValue("@itemno", DtAcik(i)("ACIKITEMNO").ToString)
                            Command.Parameters.AddWithValue("@detay", DtAcik(i)("ACIKDETAY").ToString)
                            Command.ExecuteNonQuery()
                            Command.Parameters.Clear()

                        Next

                        ' The payment plan is copied only when the quote is approved and the
                        ' GSatisSiparisFinansYayinIzinVer parameter is 1. Rows come in ODEREFNO
                        ' order.
                        If Onaylandi AndAlso Params.ParamList.Siparis.GSatisSiparisFinansYayinIzinVer = 1 Then
                            Command.CommandText = $"SELECT * FROM {Islemler.SirketName}..TODEMEPLAN WITH(NOLOCK) WHERE ODEKAYNAKREFNO='{TeklifId}' AND ODEMODUL='{CInt(Kaynak)}'  ORDER BY ODEREFNO"
                            Dim AdpOde As New SqlDataAdapter(Command)
                            Dim dt3 As New DataTable
                            AdpOde.Fill(dt3)

                            For i As Integer = 0 To dt3.Rows.Count - 1
                                dt3(i)("ODEMODUL") = Enums.Moduller.Siparis
                                ' A plan row with a blank ODETIP is skipped, so it gets no FINPLN
                                ' entry.
                                If dt3(i)("ODETIP").ToString.Trim = "" Then Continue For
                                ' Each plan row becomes an unpaid collection ("Tahsilat") for the
                                ' order's customer. Its due date, description, amount and currency
                                ' come from the row, and it is linked to the order through
                                ' FINPLNKAYNAKID.
                                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..FINPLN(FINPLNTOPID, FINPLNFIRMA, FINPLNTAR, FINPLNKATEGORI, FINPLNISLEM, FINPLNKARTTIPI, FINPLNKARTKODU, FINPLNKARTUNVAN, FINPLNODEMESEKLI, FINPLNVADETAR, FINPLNACIKLAMA, FINPLNTUTAR, FINPLNDDOVIZKODU, FINPLNDOVIZTURU, FINPLNODEMETAR, FINPLNODENENTUTAR, FINPLNODENDIFLAG, FINPLNTEKRARTIPI, FINPLNTEKRARSAYISI, FINPLNTEKRARHSONU, FINPLNILKKULKOD, FINPLNSONKULKOD, FINPLNILKTAR, FINPLNSONTAR, FINPLNKAYNAKID, FINPLNKAYNAK) VALUES (@topid, @firma, @tar, @kategori, @islem, @karttip, @kartkodu, @kartunvan, @odemesekli, @vadetar, @aciklama, @tutar, @dovkod, @dovtur, @odemetar, @odenentutar, @odeniflag, @tekrartipi, @tekrarsayisi, @tekrarhsonu, @ilkkulkod, @sonkulkod, @ilktar, @sontar, @kaynakid, @kaynakmodul)"
                                Command.Parameters.Clear()
                                Command.Parameters.AddWithValue("@topid", 0)
                                Command.Parameters.AddWithValue("@firma", 0)
                                Command.Parameters.AddWithValue("@tar", Now)
                                Command.Parameters.AddWithValue("@kategori", dt3(i)("ODETIP"))
                                Command.Parameters.AddWithValue("@islem", "Tahsilat")
                                Command.Parameters.AddWithValue("@karttip", "Cari")
                                Command.Parameters.AddWithValue("@kartkodu", CariKod)
                                Command.Parameters.AddWithValue("@kartunvan", CariUnv)
                                Command.Parameters.AddWithValue("@odemesekli", "")
                                Command.Parameters.AddWithValue("@vadetar", dt3(i)("ODEVADETAR"))
                                Command.Parameters.AddWithValue("@aciklama", dt3(i)("ODEACIKLAMA"))
                                ' The amount is sent as the text that DecimalToSting produces, not
                                ' as a decimal.
                                Command.Parameters.AddWithValue("@tutar", Cnv.DecimalToSting(dt3(i)("ODETUTAR")))
                                Command.Parameters.AddWithValue("@dovkod", dt3(i)("ODEDOVKOD"))
                                Command.Parameters.AddWithValue("@dovtur", "")
                                Command.Parameters.AddWithValue("@odemetar", DBNull.Value)
                                Command.Parameters.AddWithValue("@odenentutar", 0)
                                Command.Parameters.AddWithValue("@odeniflag", 0)
                                Command.Parameters.AddWithValue("@tekrartipi", "False")
                                Command.Parameters.AddWithValue("@tekrarsayisi", 0)
                                Command.Parameters.AddWithValue("@tekrarhsonu", 0)
                                Command.Parameters.AddWithValue("@ilkkulkod", Islemler.KulKod)
                                Command.Parameters.AddWithValue("@sonkulkod", Islemler.KulKod)
                                ' The record and update stamps are text in yyyyMMdd HH:mm:ss form,
                                ' while @tar above is sent as a DateTime.
                                Command.Parameters.AddWithValue("@ilktar", Now.ToString("yyyyMMdd HH:mm:ss"))
                                Command.Parameters.AddWithValue("@sontar", Now.ToString("yyyyMMdd HH:mm:ss"))
                                ' Links the entry to the new order. The module comes from the row,
                                ' which was set to the order module just above.
                                Command.Parameters.AddWithValue("@kaynakid", rslt(0).RefNo)
                                Command.Parameters.AddWithValue("@kaynakmodul", dt3(i)("ODEMODUL"))
                                Command.ExecuteNonQuery()
                            Next
                        End If

                        Dim Aciklama, Detay, OkMesaj As String
                        Aciklama = "" : Detay = "" : OkMesaj = ""
                        ' Tests the same condition as Onaylandi, so the won text always goes with
                        ' an order that has been created.
                        If _TeklifOnay(0).TEKFISONAYFLAG = Enums.TeklifOnayDurum.Onaylandi Then
                            Detay = "Teklif Başarıyla Onaylandı ..."
                            Aciklama = "Kazanıldı"
                            OkMesaj = _TeklifOnay(0).TEKFISONAYKULADI + " Tarafından Teklif Kazanıldı"
                        Else
                            Detay = "Teklif Başarıyla Reddedildi ..."
                            Aciklama = "Kaybedildi"
                            OkMesaj = _TeklifOnay(0).TEKFISONAYKULADI + " Tarafından Teklif Kaybedildi"
                        End If
                        ' The activity is written for both outcomes and refers to the quote id,
                        ' not the order.
                        Dim MngAktivite As New ManageAktivite(Command, Islemler.SirketName)
                        Dim Akt As New MdlAktivite.Aktivite
                        ' Marked as completed, with no reminder. The user who approved or rejected
                        ' is recorded as both the creator and the last updater.
                        Akt.TEKAKTREFNO = TeklifId
                        Akt.TEKAKTSIRANO = 0
                        Akt.TEKAKTKOD = ""
                        Akt.TEKAKTMODUL = Kaynak
                        Akt.TEKAKTDURUMU = Aciklama
                        Akt.TEKAKTTAR = Now
                        Akt.TEKAKTEKLEMETAR = Now
                        Akt.TEKAKTGUNCELLEMETAR = Now
                        Akt.TEKAKTEKLEYEN = _TeklifOnay(0).TEKFISONAYKULKOD
                        Akt.TEKAKTGUNCELLEYEN = _TeklifOnay(0).TEKFISONAYKULKOD
                        Akt.TEKAKTHATIRLAT = False
                        Akt.TEKAKTHATNOT = ""
                        Akt.TEKAKTHATTAR = Nothing
                        Akt.TEKAKTTAMAM = True
                        Akt.TEKAKTOKMESAJ = OkMesaj
                        Akt.TEKAKTNEDEN = 0
                        Akt.TEKAKTNOT = OkMesaj

                        ' This write runs after all the others. If it fails, the order and
                        ' approval rows already written stay unless Command is in a caller's
                        ' transaction.
                        MngAktivite.InsertAktivite(Akt)


                        ' On rejection this is the RefNo of the default Result, which is 0.
                        Return rslt(0).RefNo
                    End If
                    drSip.Close()
                    ' Reached only when the header row is missing. Every statement this method ran
                    ' before this point was a SELECT.
                    Return 0
                End Using
            Catch ex As Exception
                ' Rethrows the caught exception as it is, so callers get its original type, unlike
                ' the wrapping done in the other methods.
                Throw ex
            End Try
        End Function

        Public Class Result
            Public Property RefNo As Integer
            Public Property EvrakNo As String
        End Class


    End Class
End Namespace
