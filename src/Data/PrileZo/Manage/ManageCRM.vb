' Reads CRM activity lists for one user from the company database whose name is passed in at
' construction. The constructor opens the given SqlCommand's connection, keeps that one command,
' and stores the company name and the user's department on Islemler, where the query methods read
' them back. Each query method rewrites the command's text and parameters, runs it, and clears the
' parameters afterwards, so an instance runs one query at a time. Every query unions four branches
' of TEKAKT rows joined to their TEKAKTILG assignment lines, one branch per source module, and
' adds a type label, the counterpart's code and title, and the first address fields. The methods
' differ only in which rows they keep: open ones, completed ones in a date range, or all in a date
' range filtered by account code or by reference number.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.PrileZo
Imports System
Imports ElleVel.Obredex.Editors


Namespace Data.PrileZo.Manage

    ''' <summary>
    ''' Holds one SqlCommand and the current user's identity; the constructor must run before any
    ''' query, because the queries read Islemler.SirketName and Islemler.KulDepartman, which it
    ''' sets.
    ''' </summary>
    Public Class ManageCRM
        ''' <summary>
        ''' Every query in the class goes through this one command, so its CommandText and
        ''' Parameters are overwritten on each call and cleared in each method's Finally block.
        ''' </summary>
        Dim Command As SqlCommand
        ''' <summary>
        ''' Database name put in front of "..TKULDETAY" to read user details. It is inserted into
        ''' the SQL text as it stands, not passed as a parameter.
        ''' </summary>
        Dim MasterName As String
        Dim KulKod As String
        Dim KulAdi As String
        Dim Msg As New ElleVel.Obredex.Editors.Messages
        Dim Con As New Convert

        ''' <summary>
        ''' Built on the same shared command in the constructor, so anything it runs also changes
        ''' that command's text and parameters.
        ''' </summary>
        Dim General As ElleVel.Obredex.Data.Eta.Genel
        Dim Mizan As ElleVel.Obredex.Data.Eta.Mizan

        ''' <summary>
        ''' Checks and opens the connection, stores the identity values, builds the helper objects
        ''' on the shared command, and loads the user's department. An empty connection string
        ''' throws before anything is stored.
        ''' </summary>
        Public Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String, _KulAdi As String, _SirketName As String)
            Command = _Command
            ' Fails early with a plain Exception when the command's connection has no connection
            ' string, so Open is never tried on an unconfigured connection.
            If Command.Connection.ConnectionString = "" Then

                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            End If
            ' Opens the connection only when it is not already open, so a caller can pass a
            ' command whose connection is already in use. This class never closes the connection.
            If Command.Connection.State = ConnectionState.Open Then

            Else
                Command.Connection.Open()
            End If
            MasterName = _MasterName
            KulKod = _KulKod
            KulAdi = _KulAdi
            ' Both helpers get the command after the connection has been opened above.
            General = New ElleVel.Obredex.Data.Eta.Genel(Command)
            Mizan = New ElleVel.Obredex.Data.Eta.Mizan(Command)


            ' Stored on Islemler, not in a field. Every query method puts this value in front of
            ' "..TABLE" names, so it picks the company database the activities are read from.
            Islemler.SirketName = _SirketName
            ' Looks up the user's department in the master database. BekleyenAktiviteGetir later
            ' compares it with the department of each assigned user.
            Command.CommandText = "SELECT KULDEPARTMAN FROM " + MasterName + "..TKULDETAY WHERE KULKOD=@KulKod"
            Command.Parameters.Clear()
            ' A Nothing user code becomes an empty string, so the parameter always has a value. An
            ' empty code matches only a user row whose code is empty.
            Command.Parameters.AddWithValue("@KulKod", If(_KulKod, ""))
            ' ExecuteScalar returns the first column of the first row. If the user has no
            ' TKULDETAY row it returns Nothing, and the later If(Islemler.KulDepartman, "") turns
            ' that into an empty department.
            Islemler.KulDepartman = Command.ExecuteScalar
            ' Clears the parameter so the next CommandText set on this shared command does not
            ' carry a stale @KulKod.
            Command.Parameters.Clear()
        End Sub

        ''' <summary>
        ''' Returns open activities (TEKAKTTAMAM=0) assigned to the current user, or to the user's
        ''' department when that setting is on. It can be narrowed to one account code, and an empty
        ''' or Nothing CarKod returns activities for all codes.
        ''' </summary>
        Public Function BekleyenAktiviteGetir(CarKod As String) As DataTable

            Try

                Command.Parameters.Clear()
                ' Nothing becomes "", which the query reads as "no account filter". Each branch's
                ' TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END then compares the
                ' column with itself. For example, "" keeps every row whose TEKAKTKOD is not NULL,
                ' while "C1" keeps only rows with code C1.
                Command.Parameters.AddWithValue("@CarKod", If(CarKod, ""))
                ' With KULYONETICI 1 the pattern is "%", so TEKAKTILGSATKOD LIKE @KulKod matches
                ' every non-NULL assigned user. Otherwise the user's own code is used, which LIKE
                ' treats as an exact match unless the code itself contains % or _ wildcard
                ' characters.
                Command.Parameters.AddWithValue("@KulKod", If(Islemler.KulInfo.KULYONETICI = 1, "%", If(KulKod, "")))
                ' The department is compared with each assigned user's KULDEPARTMAN. That lookup
                ' has WHERE 1=GDepartmanAktiviteGor, so it returns a row only when the setting's
                ' value is 1. Otherwise it yields NULL, the comparison is never true, and only the
                ' user-code match counts.
                Command.Parameters.AddWithValue("@KulDepartman", If(Islemler.KulDepartman, ""))

                Command.CommandText = "SELECT distinct case
when TEKAKTMODUL=" & 101 & " then 'Teklif'
when TEKAKTMODUL=" & 1003 & " then 'Obredex Teklif'
when TEKAKTMODUL=" & 125 & " then 'Servis Teklif'
when TEKAKTMODUL=" & 43 & " THEN 'Müşteri Adayı'
when TEKAKTMODUL=" & 106 & " THEN 'Satınalma Teklifi'
when TEKAKTMODUL=" & 124 & " THEN 'Servis'
when TEKAKTMODUL=" & 2 & " THEN 'Müşteri' else '' end as 'AKTTIP',
CASE WHEN TEKAKTMODUL=" & 2 & " THEN (SELECT CARUNVAN FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD=TEKAKTKOD) 
WHEN TEKAKTMODUL=" & 43 & " AND ISNULL(TEKAKTREFNO,0)<>0 THEN (SELECT TOP 1 SATUNVAN FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD=(SELECT SATTEKFISCARKOD  FROM " & Islemler.SirketName & "..SATTEKFIS WHERE SATTEKFISID=TEKAKTREFNO))
WHEN TEKAKTMODUL=" & 106 & " THEN (SELECT SATTEKFISCARUNVAN FROM " & Islemler.SirketName & "..SATTEKFIS WITH(NOLOCK) WHERE SATTEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 1003 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TMACTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 101 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 125 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 43 & " AND ISNULL(TEKAKTREFNO,0)=0 THEN (SELECT TOP 1 SATUNVAN FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD=TEKAKTKOD)
WHEN TEKAKTMODUL=" & 124 & " THEN (SELECT CARUNVAN FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD=(SELECT SERCARKOD  FROM " & Islemler.SirketName & "..TSERVIS WHERE SERID=TEKAKTREFNO))
        ELSE NULL 
    END AS CARUNVAN,
CASE 
    WHEN TEKAKTMODUL = " & 2 & " 
        THEN (SELECT CARKOD FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD = TEKAKTKOD)

    WHEN TEKAKTMODUL = " & 43 & " 
         AND ISNULL(TEKAKTREFNO,0)<>0 
        THEN (SELECT TOP 1 SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD = 
                 (SELECT SATTEKFISCARKOD FROM " & Islemler.SirketName & "..SATTEKFIS WHERE SATTEKFISID = TEKAKTREFNO))

    WHEN TEKAKTMODUL = " & 1003 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TMACTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 101 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 125 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 43 & " 
         AND ISNULL(TEKAKTREFNO,0)=0 
        THEN (SELECT TOP 1 SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD = TEKAKTKOD)

    WHEN TEKAKTMODUL = " & 124 & " 
        THEN (SELECT SERCARKOD FROM " & Islemler.SirketName & "..TSERVIS WHERE SERID = TEKAKTREFNO)

    ELSE NULL
END AS CARKOD,

(select COUNT(*) from " & Islemler.SirketName & "..TEKAKTACIK F WHERE F.TEKACIKKOD=TEKAKTKOD AND F.TEKACIKREFNO=TEKAKTREFNO AND F.TEKACIKSIRANO=TEKAKTSIRANO) AS YORUM,

    -- Yeni adres bilgileri
    (SELECT ADRIL FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRIL,
    (SELECT ADRULKE FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRULKE,
    (SELECT ADRILCE FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRILCE,
* FROM 

(select * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 

(select TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO from " & Islemler.SirketName & "..TEKAKTILG WHERE  (TEKAKTILGSATKOD like @KulKod OR (SELECT KULDEPARTMAN FROM " & MasterName & "..TKULDETAY WHERE 1=" & Params.ParamList.CRM.GDepartmanAktiviteGor & " AND KULKOD COLLATE Turkish_CI_AS=TEKAKTILGSATKOD)=@KulDepartman) AND 
(SELECT TOP 1 TEKAKTDURUMU FROM " & Islemler.SirketName & "..TEKAKT WHERE TEKAKTREFNO=TEKAKTILGREFNO  AND TEKAKTSIRANO=(SELECT MAX(TEKAKTSIRANO) FROM " & Islemler.SirketName & "..TEKAKT WHERE TEKAKTSIRANO=TEKAKTILGSIRANO AND TEKAKTKOD=TEKAKTILGKOD AND TEKAKTMODUL=TEKAKTILGMODUL AND TEKAKTREFNO=TEKAKTILGREFNO)) NOT IN ('Kazanıldı','Kaybedildi'))SS
ON SS.TEKAKTILGREFNO=TEKAKTREFNO AND SS.TEKAKTILGSIRANO=TEKAKTSIRANO WHERE  TEKAKTMODUL IN (" & 101 & "," & 106 & "," & 125 & "," & 1003 & ")  and TEKAKTTAMAM=0 AND TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END
UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE (TEKAKTILGSATKOD LIKE @KulKod OR (SELECT KULDEPARTMAN FROM " & MasterName & "..TKULDETAY WHERE 1=" & Params.ParamList.CRM.GDepartmanAktiviteGor & " AND KULKOD COLLATE Turkish_CI_AS=TEKAKTILGSATKOD)=@KulDepartman) AND TEKAKTILGKOD<>'')SS
ON TEKAKTKOD=SS.TEKAKTILGKOD AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 43 & " AND TEKAKTTAMAM=0 AND TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END
AND ISNULL((SELECT SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD =TEKAKTKOD),'')<>''  AND (TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' and TEKAKTDURUMU NOT LIKE '%Nitelikli%')
UNION ALL
SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE (TEKAKTILGSATKOD LIKE @KulKod OR (SELECT KULDEPARTMAN FROM " & MasterName & "..TKULDETAY WHERE 1=" & Params.ParamList.CRM.GDepartmanAktiviteGor & " AND KULKOD COLLATE Turkish_CI_AS=TEKAKTILGSATKOD)=@KulDepartman) AND TEKAKTILGREFNO<>0)SS
ON TEKAKTREFNO=SS.TEKAKTILGREFNO AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 124 & " AND TEKAKTTAMAM=0 AND TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END
UNION ALL
SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE (TEKAKTILGSATKOD LIKE @KulKod OR (SELECT KULDEPARTMAN FROM " & MasterName & "..TKULDETAY WHERE 1=" & Params.ParamList.CRM.GDepartmanAktiviteGor & " AND KULKOD COLLATE Turkish_CI_AS=TEKAKTILGSATKOD)=@KulDepartman) AND TEKAKTILGKOD<>'')SS
ON TEKAKTKOD=SS.TEKAKTILGKOD AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 2 & " AND TEKAKTTAMAM=0 AND TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Güncellendi%')A"

                Dim F As DataTable
                ' The command is filled with its text and parameters, and the rows come back as a
                ' DataTable. SQL errors reach the caller through the Catch below.
                F = DataFill.Datatable(Command)
                Return F
            Catch ex As Exception
                Throw ex
            Finally
                ' Runs on success and on failure alike, so the shared command never keeps this
                ' query's parameters for the next call.
                Command.Parameters.Clear()
            End Try
        End Function

        ''' <summary>
        ''' Returns completed activities (TEKAKTTAMAM=1) of the current user, or of all users for a
        ''' KULYONETICI user, whose last update date falls between BasTar and BitTar inclusive.
        ''' There is no department or account-code filter here.
        ''' </summary>
        Public Function TamamlananAktiviteGetir(ByVal BasTar As Date, ByVal BitTar As Date) As DataTable

            Try
                Command.Parameters.Clear()
                ' Only @KulKod is bound. The two dates are written into the SQL text as
                ' eight-digit yyyyMMdd literals, which SQL Server reads the same way under any
                ' language or date-format setting.
                Command.Parameters.AddWithValue("@KulKod", If(Islemler.KulInfo.KULYONETICI = "1", "%", If(KulKod, "")))

                ' Builds the same type, title, code and address columns as BekleyenAktiviteGetir,
                ' minus the YORUM count. Here module 43's title always comes from SATKART through
                ' TEKAKTKOD, while its code still follows the reference-number rule. Each branch
                ' drops statuses containing 'Güncellendi', 'Kazanıldı', 'Oluşturuldu' or
                ' 'Kaybedildi'. Module 43 also drops 'Nitelikli'. The update timestamp is cast to
                ' DATE before BETWEEN, so a row updated late in the day on BitTar is still
                ' included, and BasTar equal to BitTar returns that single day.
                Command.CommandText = "SELECT distinct case
when TEKAKTMODUL=" & 101 & " then 'Teklif'
when TEKAKTMODUL=" & 1003 & " then 'Obredex Teklif'
when TEKAKTMODUL=" & 125 & " then 'Servis Teklif'
when TEKAKTMODUL=" & 43 & " THEN 'Müşteri Adayı' 
when TEKAKTMODUL=" & 2 & " THEN 'Müşteri'
when TEKAKTMODUL=" & 124 & " THEN 'Servis'
when TEKAKTMODUL=" & 106 & " THEN 'Satınalma Teklifi'
else '' end as 'AKTTIP',
CASE WHEN TEKAKTMODUL=" & 2 & " THEN (SELECT CARUNVAN FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD=TEKAKTKOD)
WHEN TEKAKTMODUL=" & 43 & " THEN (SELECT SATUNVAN FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD=TEKAKTKOD)  
WHEN TEKAKTMODUL=" & 106 & " THEN (SELECT SATTEKFISCARUNVAN FROM " & Islemler.SirketName & "..SATTEKFIS WITH(NOLOCK) WHERE SATTEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 1003 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TMACTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 101 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 125 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 124 & " THEN (SELECT CARUNVAN FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD=(SELECT SERCARKOD  FROM " & Islemler.SirketName & "..TSERVIS WHERE SERID=TEKAKTREFNO))
        ELSE NULL -- Diğer durumlar için bir değer belirtmek iyi bir uygulamadır.
    END AS CARUNVAN,
CASE 
    WHEN TEKAKTMODUL = " & 2 & " 
        THEN (SELECT CARKOD FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD = TEKAKTKOD)

    WHEN TEKAKTMODUL = " & 43 & " 
         AND ISNULL(TEKAKTREFNO,0)<>0 
        THEN (SELECT TOP 1 SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD = 
                 (SELECT SATTEKFISCARKOD FROM " & Islemler.SirketName & "..SATTEKFIS WHERE SATTEKFISID = TEKAKTREFNO))

    WHEN TEKAKTMODUL = " & 1003 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TMACTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 101 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 125 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 43 & " 
         AND ISNULL(TEKAKTREFNO,0)=0 
        THEN (SELECT TOP 1 SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD = TEKAKTKOD)

    WHEN TEKAKTMODUL = " & 124 & " 
        THEN (SELECT SERCARKOD FROM " & Islemler.SirketName & "..TSERVIS WHERE SERID = TEKAKTREFNO)

    ELSE NULL
END AS CARKOD,

    -- Yeni adres bilgileri
    (SELECT ADRIL FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRIL,
    (SELECT ADRULKE FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRULKE,
    (SELECT ADRILCE FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRILCE,
* FROM 
(select * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(select TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO from " & Islemler.SirketName & "..TEKAKTILG WHERE  TEKAKTILGSATKOD LIKE @KulKod)SS
ON SS.TEKAKTILGREFNO=TEKAKTREFNO AND SS.TEKAKTILGSIRANO=TEKAKTSIRANO WHERE  TEKAKTMODUL IN (" & 101 & "," & 106 & "," & 125 & "," & 1003 & ")  and TEKAKTTAMAM=1  AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%') AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGKOD<>'')SS
ON TEKAKTKOD=SS.TEKAKTILGKOD AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 43 & " AND TEKAKTTAMAM=1 AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%')   AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  
AND  (TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' and TEKAKTDURUMU NOT LIKE '%Nitelikli%')

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGREFNO<>0)SS
ON  TEKAKTREFNO=SS.TEKAKTILGREFNO AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 124 & " AND TEKAKTTAMAM=1 AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%' )   AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGKOD<>'')SS
ON TEKAKTKOD=SS.TEKAKTILGKOD AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 2 & " AND TEKAKTTAMAM=1 AND  (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%' ) AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  )A"

                Dim F As DataTable
                F = DataFill.Datatable(Command)
                Return F
            Catch ex As Exception
                Throw ex
            Finally
                ' Clears the bound @KulKod whatever the outcome, keeping the shared command empty
                ' between calls.
                Command.Parameters.Clear()
            End Try
        End Function

        ''' <summary>
        ''' Returns activities in any completion state, open or completed, because there is no
        ''' TEKAKTTAMAM condition. It keeps those updated between BasTar and BitTar inclusive,
        ''' optionally narrowed to one account code, with the same status exclusions as
        ''' TamamlananAktiviteGetir.
        ''' </summary>
        Public Function TumAktiviteGetir(ByVal CarKod As String, ByVal BasTar As Date, ByVal BitTar As Date) As DataTable

            Try
                Command.Parameters.Clear()
                ' As in BekleyenAktiviteGetir, an empty or Nothing CarKod makes every branch
                ' compare TEKAKTKOD with itself, so all non-NULL codes pass. Any other value must
                ' equal TEKAKTKOD exactly.
                Command.Parameters.AddWithValue("@CarKod", If(CarKod, ""))
                Command.Parameters.AddWithValue("@KulKod", If(Islemler.KulInfo.KULYONETICI = "1", "%", If(KulKod, "")))

                ' Same column set and branch structure as TamamlananAktiviteGetir. The TEKAKTTAMAM
                ' condition is replaced by the @CarKod filter in each of the four branches.
                Command.CommandText = "SELECT distinct case
when TEKAKTMODUL=" & 101 & " then 'Teklif'
when TEKAKTMODUL=" & 1003 & " then 'Obredex Teklif'
when TEKAKTMODUL=" & 125 & " then 'Servis Teklif'
when TEKAKTMODUL=" & 43 & " THEN 'Müşteri Adayı' 
when TEKAKTMODUL=" & 2 & " THEN 'Müşteri'
when TEKAKTMODUL=" & 124 & " THEN 'Servis'
when TEKAKTMODUL=" & 106 & " THEN 'Satınalma Teklifi'
else '' end as 'AKTTIP',
CASE WHEN TEKAKTMODUL=" & 2 & " THEN (SELECT CARUNVAN FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD=TEKAKTKOD)
WHEN TEKAKTMODUL=" & 43 & " THEN (SELECT SATUNVAN FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD=TEKAKTKOD)  
WHEN TEKAKTMODUL=" & 106 & " THEN (SELECT SATTEKFISCARUNVAN FROM " & Islemler.SirketName & "..SATTEKFIS WITH(NOLOCK) WHERE SATTEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 1003 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TMACTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 101 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 125 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 124 & " THEN (SELECT CARUNVAN FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD=(SELECT SERCARKOD  FROM " & Islemler.SirketName & "..TSERVIS WHERE SERID=TEKAKTREFNO))
        ELSE NULL -- Diğer durumlar için bir değer belirtmek iyi bir uygulamadır.
    END AS CARUNVAN,
CASE 
    WHEN TEKAKTMODUL = " & 2 & " 
        THEN (SELECT CARKOD FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD = TEKAKTKOD)

    WHEN TEKAKTMODUL = " & 43 & " 
         AND ISNULL(TEKAKTREFNO,0)<>0 
        THEN (SELECT TOP 1 SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD = 
                 (SELECT SATTEKFISCARKOD FROM " & Islemler.SirketName & "..SATTEKFIS WHERE SATTEKFISID = TEKAKTREFNO))

    WHEN TEKAKTMODUL = " & 1003 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TMACTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 101 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 125 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 43 & " 
         AND ISNULL(TEKAKTREFNO,0)=0 
        THEN (SELECT TOP 1 SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD = TEKAKTKOD)

    WHEN TEKAKTMODUL = " & 124 & " 
        THEN (SELECT SERCARKOD FROM " & Islemler.SirketName & "..TSERVIS WHERE SERID = TEKAKTREFNO)

    ELSE NULL
END AS CARKOD,

    -- Yeni adres bilgileri
    (SELECT ADRIL FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRIL,
    (SELECT ADRULKE FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRULKE,
    (SELECT ADRILCE FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRILCE,
* FROM 
(select * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(select TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO from " & Islemler.SirketName & "..TEKAKTILG WHERE  TEKAKTILGSATKOD LIKE @KulKod)SS
ON SS.TEKAKTILGREFNO=TEKAKTREFNO AND SS.TEKAKTILGSIRANO=TEKAKTSIRANO WHERE  TEKAKTMODUL IN (" & 101 & "," & 106 & "," & 125 & "," & 1003 & ")  AND TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END  AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%') AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGKOD<>'')SS
ON TEKAKTKOD=SS.TEKAKTILGKOD AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 43 & " AND TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%')   AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  
AND  (TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' and TEKAKTDURUMU NOT LIKE '%Nitelikli%')

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGREFNO<>0)SS
ON  TEKAKTREFNO=SS.TEKAKTILGREFNO AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 124 & " AND TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%' )   AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGKOD<>'')SS
ON TEKAKTKOD=SS.TEKAKTILGKOD AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 2 & " AND TEKAKTKOD=CASE WHEN @CarKod='' THEN TEKAKTKOD ELSE @CarKod END AND  (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%' ) AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  )A"

                Dim F As DataTable
                F = DataFill.Datatable(Command)
                Return F
            Catch ex As Exception
                Throw ex
            Finally
                Command.Parameters.Clear()
            End Try
        End Function

        ''' <summary>
        ''' An overload of TumAktiviteGetir that filters by activity reference number instead of
        ''' account code. Refno is written into the SQL text as a number, not bound as a parameter.
        ''' </summary>
        Public Function TumAktiviteGetir(ByVal Refno As Integer, ByVal BasTar As Date, ByVal BitTar As Date) As DataTable
            Try
                Command.Parameters.Clear()
                ' @KulKod is the only bound parameter, chosen the same way as in the other
                ' methods. Refno and the dates are built into the text.
                Command.Parameters.AddWithValue("@KulKod", If(Islemler.KulInfo.KULYONETICI = "1", "%", If(KulKod, "")))

                ' In the module 43, 124 and 2 branches, Refno 0 makes TEKAKTREFNO compare with
                ' itself, so every non-NULL reference passes. Any other value keeps only that
                ' reference. For example, Refno 57 produces "CASE WHEN 57=0 THEN TEKAKTREFNO ELSE
                ' 57 END" and keeps rows with TEKAKTREFNO 57. Modules 43 and 2 still join their
                ' assignment lines on code and sequence number, not on reference.
                Command.CommandText = "SELECT distinct case
when TEKAKTMODUL=" & 101 & " then 'Teklif'
when TEKAKTMODUL=" & 1003 & " then 'Obredex Teklif'
when TEKAKTMODUL=" & 125 & " then 'Servis Teklif'
when TEKAKTMODUL=" & 43 & " THEN 'Müşteri Adayı' 
when TEKAKTMODUL=" & 2 & " THEN 'Müşteri'
when TEKAKTMODUL=" & 124 & " THEN 'Servis'
when TEKAKTMODUL=" & 106 & " THEN 'Satınalma Teklifi'
else '' end as 'AKTTIP',
CASE WHEN TEKAKTMODUL=" & 2 & " THEN (SELECT CARUNVAN FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD=TEKAKTKOD)
WHEN TEKAKTMODUL=" & 43 & " THEN (SELECT SATUNVAN FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD=TEKAKTKOD)  
WHEN TEKAKTMODUL=" & 106 & " THEN (SELECT SATTEKFISCARUNVAN FROM " & Islemler.SirketName & "..SATTEKFIS WITH(NOLOCK) WHERE SATTEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 1003 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TMACTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 101 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 125 & " THEN (SELECT TEKFISCARUNVAN FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID=TEKAKTREFNO)
WHEN TEKAKTMODUL=" & 124 & " THEN (SELECT CARUNVAN FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD=(SELECT SERCARKOD  FROM " & Islemler.SirketName & "..TSERVIS WHERE SERID=TEKAKTREFNO))
        ELSE NULL -- Diğer durumlar için bir değer belirtmek iyi bir uygulamadır.
    END AS CARUNVAN,
CASE 
    WHEN TEKAKTMODUL = " & 2 & " 
        THEN (SELECT CARKOD FROM " & Islemler.SirketName & "..CARKART WHERE CARKOD = TEKAKTKOD)

    WHEN TEKAKTMODUL = " & 43 & " 
         AND ISNULL(TEKAKTREFNO,0)<>0 
        THEN (SELECT TOP 1 SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD = 
                 (SELECT SATTEKFISCARKOD FROM " & Islemler.SirketName & "..SATTEKFIS WHERE SATTEKFISID = TEKAKTREFNO))

    WHEN TEKAKTMODUL = " & 1003 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TMACTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 101 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 125 & " 
        THEN (SELECT TEKFISCARKOD FROM " & Islemler.SirketName & "..TTEKFIS WITH(NOLOCK) WHERE TEKFISID = TEKAKTREFNO)

    WHEN TEKAKTMODUL = " & 43 & " 
         AND ISNULL(TEKAKTREFNO,0)=0 
        THEN (SELECT TOP 1 SATKOD FROM " & Islemler.SirketName & "..SATKART WHERE SATKOD = TEKAKTKOD)

    WHEN TEKAKTMODUL = " & 124 & " 
        THEN (SELECT SERCARKOD FROM " & Islemler.SirketName & "..TSERVIS WHERE SERID = TEKAKTREFNO)

    ELSE NULL
END AS CARKOD,

    -- Yeni adres bilgileri
    (SELECT ADRIL FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRIL,
    (SELECT ADRULKE FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRULKE,
    (SELECT ADRILCE FROM " & Islemler.SirketName & "..ADRESLER 
     WHERE ADRMODUL=TEKAKTMODUL AND ADRKOD1=TEKAKTKOD AND ADRITEMNO=1) AS ADRILCE,
* FROM 
(select * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(select TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO from " & Islemler.SirketName & "..TEKAKTILG WHERE  TEKAKTILGSATKOD LIKE @KulKod)SS
ON SS.TEKAKTILGREFNO=TEKAKTREFNO AND SS.TEKAKTILGSIRANO=TEKAKTSIRANO WHERE  TEKAKTMODUL IN (" & 101 & "," & 106 & "," & 125 & "," & 1003 & ")  AND TEKAKTREFNO=CASE WHEN " & Refno & "='' THEN TEKAKTREFNO ELSE " & Refno & " END  AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%') AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGKOD<>'')SS
ON TEKAKTKOD=SS.TEKAKTILGKOD AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 43 & " AND TEKAKTREFNO=CASE WHEN " & Refno & "=0 THEN TEKAKTREFNO ELSE " & Refno & " END AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%')   AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  
AND  (TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' and TEKAKTDURUMU NOT LIKE '%Nitelikli%')

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGREFNO<>0)SS
ON  TEKAKTREFNO=SS.TEKAKTILGREFNO AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 124 & " AND TEKAKTREFNO=CASE WHEN " & Refno & "=0 THEN TEKAKTREFNO ELSE " & Refno & " END AND (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%' )   AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  

UNION ALL

SELECT * FROM " & Islemler.SirketName & "..TEKAKT INNER JOIN 
(SELECT TEKAKTILGREFNO,TEKAKTILGKOD,TEKAKTILGSIRANO FROM " & Islemler.SirketName & "..TEKAKTILG WHERE TEKAKTILGSATKOD LIKE @KulKod AND TEKAKTILGKOD<>'')SS
ON TEKAKTKOD=SS.TEKAKTILGKOD AND TEKAKTSIRANO=SS.TEKAKTILGSIRANO WHERE TEKAKTMODUL=" & 2 & " AND TEKAKTREFNO=CASE WHEN " & Refno & "=0 THEN TEKAKTREFNO ELSE " & Refno & " END AND  (TEKAKTDURUMU NOT LIKE '%Güncellendi%' and TEKAKTDURUMU NOT LIKE '%Kazanıldı%' AND TEKAKTDURUMU NOT LIKE '%Oluşturuldu%' AND TEKAKTDURUMU NOT LIKE '%Kaybedildi%' ) AND cast(TEKAKTGUNCELLEMETAR as DATE) BETWEEN '" & BasTar.ToString("yyyyMMdd") & "' and '" & BitTar.ToString("yyyyMMdd") & "'  )A"

                ' The merged activities come back as a DataTable. The Finally block below clears
                ' @KulKod even when the query throws.
                Dim F As DataTable
                F = DataFill.Datatable(Command)
                Return F
            Catch ex As Exception
                Throw ex
            Finally
                Command.Parameters.Clear()
            End Try

        End Function


    End Class
End Namespace
