' Reads batch (PARTI) records and their stock-movement balances from a company database through
' one SqlCommand supplied by the caller. The constructor checks the command's connection string,
' opens the connection if needed, builds Genel and Mizan helpers on the same command and stores
' the company database name in Islemler.SirketName. Each query method then overwrites the shared
' command's text with SQL prefixed by that name, fills a DataTable and maps the rows to PARTI
' objects through HelperList.DataTableToList.
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Data.Eta.Models
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Interfaces

Namespace Data.Eta.Manage
Public Class ManageParti
    Inherits ModelPartiGrup
    Private Command As SqlCommand
    Private MasterName As String
    Private KulKod As String
    Dim Msg As New Editors.Messages
    Dim Con As New Obredex.Convert
    Private General As Genel
    Private Mizan As Mizan

    Sub New(_Command As SqlCommand, _MasterName As String, _KulKod As String, _SirketName As String)
        Command = _Command
        If Command.Connection.ConnectionString = "" Then Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")

        ' Open is called only when the state is not Open, so a connection the caller already
        ' opened is reused as it is.
        If Command.Connection.State = ConnectionState.Open Then


        Else
            Command.Connection.Open()
        End If

        MasterName = _MasterName
        KulKod = _KulKod
        General = New Genel(Command)
        Mizan = New Mizan(Command)
        ' Both queries interpolate this value as the database prefix of every table, so it has to
        ' be set before either query runs.
        Islemler.SirketName = _SirketName
    End Sub
    Function GetPartiList() As List(Of PARTI)
        Try
            ' PARTIBAK splits each movement that has a batch number into an in amount (flag 1) or
            ' an out amount (flag 2). The LEFT JOIN sums in minus out per batch, and ISNULL gives
            ' 0 to batches with no movements: +10 in and 4 out give PARTIBAKIYE 6. The
            ' interpolated {1} and {2} become '1' and '2', which pick a stock-name or
            ' account-title lookup. Any other PARTIKAYPROG yields an empty PARTIKAYCINS.
            Command.CommandText = $"DECLARE @KOD AS VARCHAR(40)
SET @KOD = '';

WITH PARTIBAK AS (
    SELECT STKHARSTKKOD, STKHARPARTINO,
    CASE WHEN STKHARGCFLAG=1 THEN STKHARMIKTAR ELSE 0 END GIRIS1,
    CASE WHEN STKHARGCFLAG=2 THEN STKHARMIKTAR ELSE 0 END CIKIS1
    FROM {Islemler.SirketName}..STKHAR 
    WHERE STKHARPARTINO<>''
)

SELECT SS.*, ISNULL(PB.BAKIYE, 0) as PARTIBAKIYE
FROM (
    SELECT 
        PARTIKOD,
        PARTIACIKLAMA,
        PARTIKAYKOD,
        PARTIKAYPROG,PARTIACIKLAMA1,PARTIACIKLAMA2,PARTIACIKLAMA3,PARTIACIKLAMA4,PARTIACIKLAMA5,PARTIOZKOD1,PARTIOZKOD2,PARTIOZKOD3,PARTIOZKOD4,PARTIOZKOD5,
ISNULL(
            CASE PARTIKAYPROG 
                WHEN '{1}' THEN (SELECT TOP 1 STKCINSI FROM {Islemler.SirketName}..STKKART WHERE STKKOD = PARTIKAYKOD)
                WHEN '{2}' THEN (SELECT TOP 1 CARUNVAN FROM {Islemler.SirketName}..CARKART WHERE CARKOD = PARTIKAYKOD)
            END, '') AS PARTIKAYCINS, 
        PARTIEBTEN,
        PARTIEBTBOY,
        PARTIEBTYUK,
        PARTIEBTHCM,
        PARTIEBTAGR,
        PARTIDEPKOD
    FROM {Islemler.SirketName}..PARTI WITH(NOLOCK) 
    WHERE 
        PARTIKAYKOD = CASE WHEN @KOD = '' THEN PARTIKAYKOD ELSE @KOD END
) SS
LEFT JOIN (
    SELECT STKHARPARTINO, SUM(GIRIS1 - CIKIS1) as BAKIYE 
    FROM PARTIBAK 
    GROUP BY STKHARPARTINO
) PB ON PB.STKHARPARTINO = SS.PARTIKOD
ORDER BY PARTIKOD"

            ' Fill runs whatever text the shared command holds at this point, so setting the text
            ' first is required.
            Dim Adp As New SqlDataAdapter(Command)
            Dim Dt As New DataTable
            Adp.Fill(Dt)

            Dim List As New List(Of PARTI)

            List = HelperList.DataTableToList(Of PARTI)(Dt)
            Return List
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The inner join keeps only batches that have movements. Grouping by stock code and main depot
    ''' can split one batch into several rows, each with its own totals: 10 in at depot 1 and 3 out
    ''' at depot 2 give 10/0/10 and 0/3/-3.
    ''' </summary>
    Function GetPartiBakiyeList() As List(Of PARTI)

        Try
            ' Unlike GetPartiList, the '1' case looks up the stock name by the movement's stock
            ' code, not by PARTIKAYKOD. Other values give NULL, and the unit is the largest
            ' STKHARSTKBRM in the group.
            Command.CommandText = $"WITH PARTIBAK AS 
(
    SELECT PARTIACIKLAMA, STKHARSTKKOD, STKHARSTKCINS, STKHARSTKBRM, STKHARANADEPO,
           CASE WHEN STKHARGCFLAG=1 THEN STKHARMIKTAR ELSE 0 END GIRIS1,
           CASE WHEN STKHARGCFLAG=2 THEN STKHARMIKTAR ELSE 0 END CIKIS1,  
           STKHARPARTINO, STKHARGCFLAG, T2.PARTIKAYPROG, T2.PARTIKAYKOD,
           T2.PARTIACIKLAMA1, T2.PARTIACIKLAMA2, T2.PARTIACIKLAMA3, T2.PARTIACIKLAMA4, T2.PARTIACIKLAMA5,
           T2.PARTIOZKOD1, T2.PARTIOZKOD2, T2.PARTIOZKOD3, T2.PARTIOZKOD4, T2.PARTIOZKOD5
    FROM  {Islemler.SirketName}..STKHAR T1
    INNER JOIN {Islemler.SirketName}..PARTI T2 ON (T1.STKHARPARTINO=T2.PARTIKOD)
    WHERE STKHARPARTINO<>''
) 

SELECT STKHARPARTINO as PARTIKOD, 
       PARTIACIKLAMA,
       PARTIKAYKOD,
       STKHARANADEPO as PARTIDEPKOD,
       PARTIACIKLAMA1,
       PARTIACIKLAMA2,
       PARTIACIKLAMA3,
       PARTIACIKLAMA4,
       PARTIACIKLAMA5,
       PARTIOZKOD1,
       PARTIOZKOD2,
       PARTIOZKOD3,
       PARTIOZKOD4,
       PARTIOZKOD5,

       CASE 
           WHEN PARTIKAYPROG = '{1}' THEN (SELECT STKCINSI FROM  {Islemler.SirketName}..STKKART WHERE STKKOD=STKHARSTKKOD)
           WHEN PARTIKAYPROG = '{2}' THEN (SELECT CARUNVAN FROM  {Islemler.SirketName}..CARKART WHERE CARKOD=PARTIKAYKOD)
           ELSE NULL
       END AS PARTIKAYCINS,
       MAX(STKHARSTKBRM) PARTIBIRIM, 
       SUM(GIRIS1) AS GIRISMIK, 
       SUM(CIKIS1) AS CIKIS,
       SUM(GIRIS1)-SUM(CIKIS1) PARTIBAKIYE 
FROM PARTIBAK 
GROUP BY STKHARPARTINO, STKHARSTKKOD, PARTIACIKLAMA, PARTIKAYPROG, PARTIKAYKOD, STKHARANADEPO,
         PARTIACIKLAMA1, PARTIACIKLAMA2, PARTIACIKLAMA3, PARTIACIKLAMA4, PARTIACIKLAMA5,
         PARTIOZKOD1, PARTIOZKOD2, PARTIOZKOD3, PARTIOZKOD4, PARTIOZKOD5"

            Dim Adp As New SqlDataAdapter(Command)
            Dim Dt As New DataTable
            Adp.Fill(Dt)

            Dim List As New List(Of PARTI)
            List = HelperList.DataTableToList(Of PARTI)(Dt)
            Return List
        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
End Namespace
