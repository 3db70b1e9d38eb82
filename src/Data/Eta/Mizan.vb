Imports System.Data.SqlClient

Namespace Data.Eta
    ''' <summary>
    ''' Rebuilds monthly totals and card balances from movement tables. All methods share one
    ''' SqlCommand and overwrite its CommandText, so calls on one instance must not overlap.
    ''' </summary>
    Public Class Mizan
        Dim Command As SqlCommand

        ''' <summary>
        ''' The given command is kept for every later call and passed to Connections.Open before any
        ''' SQL runs.
        ''' </summary>
        Sub New(_Command As SqlCommand)
            ' The command is stored as given and never disposed by this class, so its lifetime
            ' stays with the caller.
            Me.Command = _Command
            ' The Connections object is a local used for this one call and is not kept in a field.
            Dim Con As New ElleVel.Obredex.Data.Eta.Connections
            ' If Open throws, the exception leaves New and no Mizan instance is created for that
            ' command.
            Con.Open(Me.Command)
        End Sub

        Private Sub ExecuteWithValue(ByVal Name As String, ByVal Value As String)
            ' A Nothing value is sent as an empty string, not as DBNull.
            Dim Prm As SqlParameter = Me.Command.Parameters.AddWithValue(Name, If(Value, ""))
            ' The whole multi-statement text goes to the server in one ExecuteNonQuery call. A
            ' failing statement raises a SqlException here, and that exception passes through the
            ' Finally below.
            Try
                ' The affected-row count returned here is discarded, so callers learn nothing
                ' about how many rows a batch changed.
                Me.Command.ExecuteNonQuery()
            Finally
                ' Removing the parameter in Finally leaves the collection as it was before the
                ' call, even when the batch fails. The next ExecuteWithValue, such as the second
                ' call in Siparis, can then add @PRMKOD again without an older parameter of that
                ' name still on the command.
                Me.Command.Parameters.Remove(Prm)
            End Try
        End Sub

        ''' <summary>
        ''' Overloads without a database name use Islemler.SirketName, which is placed in front of
        ''' every table name as Sirket..TABLE.
        ''' </summary>
        Public Sub Stok(ByVal Kod As String)
            ' Islemler.SirketName is read at call time, so a later change to it affects the next
            ' call without needing a new Mizan instance.
            Try
                Stok(Kod, Islemler.SirketName)
            Catch ex As System.Exception
                ' Rethrows whatever the two-argument overload lets escape.
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Bulk mode is chosen from Kod alone. "" or "   " give TopluMizan True, so a blank code
        ''' never reaches the empty-code check of the three-argument overload. "A1" gives False and
        ''' rebuilds only that item.
        ''' </summary>
        Public Sub Stok(ByVal Kod As String, ByVal Sirket As String)
            Try
                ' An empty or all-space Kod switches to bulk mode, which rebuilds every item.
                Stok(Kod, Sirket, Kod.Trim = "")
            Catch ex As System.Exception

            End Try


        End Sub
        'TopluMizanda ürün kodu sorgulanmıyor. Tüm ürünler ele alınıyor.
        Public Sub Stok(ByVal Kod As String, ByVal Sirket As String, ByVal TopluMizan As Boolean)
            ' Everything below is one batch sent by one ExecuteWithValue call, and its order
            ' matters. The old STKMIZDEGER and DEPSTKKART rows in scope are deleted, then
            ' STKMIZDEGER is refilled from STKHAR, and only then are STKKART and DEPSTKKART
            ' rebuilt from those new rows. The STKMIZDEGER insert has no column list, so its
            ' SELECT columns are matched to the table's columns by position. Kod must not be
            ' Nothing, because Kod.ToString runs before the check.
            Try


                ' Only bulk mode may run without a code. With TopluMizan True, Kod is still passed
                ' but no SQL condition uses it.
                If Kod.ToString.Trim = "" And TopluMizan = False Then
                    ' Thrown inside the Try, so it reaches the caller through the Catch below. No
                    ' SQL has run at this point, and CommandText still holds the previous batch.
                    Throw New System.Exception("Ürün Kodu Boş Olamaz ...")
                End If


                ' Each UNION ALL block fills one STKRAKTIP: 1 to 5 sum STKHARMIKTAR to
                ' STKHARMIKTAR5, 6 sums STKHARTUTAR, 7 sums STKHARTOPLAMIND, 8 counts movements,
                ' and 9 sums STKHARDOVTUTAR per STKHARDOVKOD. The inner query groups by
                ' STKHARGCFLAG, so flag 1 lands in BORC and flag 2 in ALACAK. Rows with any other
                ' flag give 0 and 0 and are dropped by the ALACAK-BORC<>0 filter. The outer query
                ' merges the flag rows. Example: flag 1 amounts 10 and 5 plus flag 2 amount 4 for
                ' one item, month and warehouse give one row with BORC 15 and ALACAK 4.
                Me.Command.CommandText = "DECLARE @KOD AS VARCHAR(40)" & vbCrLf &
                                  "SET @KOD=@PRMKOD" & vbCrLf &
                                  "DELETE FROM " & Sirket & "..STKMIZDEGER WHERE 1=1 " & If(TopluMizan, "", "AND STKKOD=@KOD") & vbCrLf &
                                  "DELETE FROM " & Sirket & "..DEPSTKKART WHERE 1=1 " & If(TopluMizan, "", "AND DEPSTKSTKKOD=@KOD") & vbCrLf &
                                  "INSERT INTO " & Sirket & "..STKMIZDEGER" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,1 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARMIKTAR) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARMIKTAR) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 GROUP BY STKHARSTKKOD,YEAR(STKHARTAR)," & vbCrLf &
                                  " MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0  " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  " UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,2 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARMIKTAR2) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARMIKTAR2) ELSE 0 END ALACAK," & vbCrLf &
                                  " STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  "UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,3 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARMIKTAR3) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARMIKTAR3) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  " UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,4 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARMIKTAR4) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARMIKTAR4) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  "UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,5 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARMIKTAR5) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARMIKTAR5) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  "UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,6 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARTUTAR) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARTUTAR) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  "UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,7 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARTOPLAMIND) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARTOPLAMIND) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0  " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  "UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,8 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN COUNT(*) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN COUNT(*) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  "UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,9 AS RAKTIP,STKHARDOVKOD AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARDOVTUTAR) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARDOVTUTAR) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO,STKHARDOVKOD)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  "UNION ALL" & vbCrLf &
                                  "SELECT SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SUM(BORC) BORC,SUM(ALACAK)ALACAK,STKHARANADEPO  FROM (" & vbCrLf &
                                  "SELECT STKHARSTKKOD,YEAR(STKHARTAR) AS YIL," & vbCrLf &
                                  "MONTH(STKHARTAR) AS AY,7 AS RAKTIP,'' AS DOVKOD,CASE WHEN STKHARGCFLAG=1 THEN SUM(STKHARTOPLAMMAS) ELSE 0 END BORC," & vbCrLf &
                                  "CASE WHEN STKHARGCFLAG=2 THEN SUM(STKHARTOPLAMMAS) ELSE 0 END ALACAK" & vbCrLf &
                                  ",STKHARGCFLAG,STKHARANADEPO" & vbCrLf &
                                  " FROM " & Sirket & "..STKHAR WITH(NOLOCK) WHERE STKHAROZELFIS=0 " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & " GROUP BY STKHARSTKKOD,YEAR(STKHARTAR),MONTH(STKHARTAR),STKHARGCFLAG,STKHARANADEPO)SS" & vbCrLf &
                                  " WHERE (SS.ALACAK-SS.BORC)<>0  " & If(TopluMizan, "", "AND STKHARSTKKOD=@KOD") & vbCrLf &
                                  "GROUP BY SS.STKHARSTKKOD,SS.YIL,SS.AY,SS.RAKTIP,SS.DOVKOD,SS.STKHARANADEPO " & vbCrLf &
                                  "UPDATE " & Sirket & "..STKKART SET STKBAKIYE=0,STKBAKIYE2=0,STKBAKIYE3=0,STKBAKIYE4=0,STKBAKIYE5=0 WHERE 1=1 " & If(TopluMizan, "", "AND STKKOD=@KOD") & vbCrLf &
                                  "UPDATE " & Sirket & "..STKKART SET STKBAKIYE=MIZAN.MIK1,STKBAKIYE2=MIZAN.MIK2,STKBAKIYE3=MIZAN.MIK3,STKBAKIYE4=MIZAN.MIK4," & vbCrLf &
                                  "STKBAKIYE5=MIZAN.MIK5 FROM " & Sirket & "..STKKART KART" & vbCrLf &
                                  "INNER JOIN (SELECT SUM(CASE WHEN STKRAKTIP=1 THEN STKBORC-STKALACAK ELSE 0 END) MIK1," & vbCrLf &
                                  "SUM(CASE WHEN STKRAKTIP=2 THEN STKBORC-STKALACAK ELSE 0 END) MIK2," & vbCrLf &
                                  "SUM(CASE WHEN STKRAKTIP=3 THEN STKBORC-STKALACAK ELSE 0 END) MIK3," & vbCrLf &
                                  "SUM(CASE WHEN STKRAKTIP=4 THEN STKBORC-STKALACAK ELSE 0 END) MIK4," & vbCrLf &
                                  "SUM(CASE WHEN STKRAKTIP=5 THEN STKBORC-STKALACAK ELSE 0 END) MIK5,STKKOD" & vbCrLf &
                                  " FROM " & Sirket & "..STKMIZDEGER WITH(NOLOCK) WHERE STKRAKTIP IN(1,2,3,4,5) " & If(TopluMizan, "", "AND STKKOD=@KOD") & " GROUP BY STKKOD) MIZAN" & vbCrLf &
                                  " ON MIZAN.STKKOD=KART.STKKOD" & vbCrLf &
                                  "INSERT INTO " & Sirket & "..DEPSTKKART(" & vbCrLf &
                                  "DEPSTKSTKKOD, DEPSTKDEPOKOD, DEPSTKOZKOD1,DEPSTKOZKOD2,DEPSTKOZKOD3,DEPSTKOZKOD4,DEPSTKOZKOD5," & vbCrLf &
                                  "DEPSTKACIK1,DEPSTKACIK2,DEPSTKACIK3,DEPSTKACIK4,DEPSTKACIK5, " & vbCrLf &
                                  "DEPSTKBAKIYE,DEPSTKBAKIYE2,DEPSTKBAKIYE3,DEPSTKBAKIYE4,DEPSTKBAKIYE5," & vbCrLf &
                                  "DEPSTKYAOFIYAT,DEPSTKKRITIKSEVIYE,DEPSTKOPTIMALSEVIYE,DEPSTKBOLKODU,DEPSTKREYKODU,DEPSTKRAFKODU,DEPSTKCALFLAG)" & vbCrLf &
                                  "SELECT SS.STKKOD,STKDEPO,STKOZKOD1,STKOZKOD2,STKOZKOD3,STKOZKOD4,STKOZKOD5,STKACIK1,STKACIK2,STKACIK3,STKACIK4,STKACIK5," & vbCrLf &
                                  "SUM(SS.BAKIYE),SUM(SS.BAKIYE2),SUM(SS.BAKIYE3),SUM(SS.BAKIYE4),SUM(SS.BAKIYE5),0 AS YAOFIYAT," & vbCrLf &
                                  "STKKRITIKSEVIYE,STKOPTIMALSEVIYE,STKBOLKODU,STKREYKODU,STKRAFKODU,STKCALFLAG FROM (" & vbCrLf &
                                  "SELECT MIZAN.STKKOD,STKDEPO," & vbCrLf &
                                  "CASE WHEN STKRAKTIP=1 THEN SUM(STKBORC) ELSE 0 END-CASE WHEN STKRAKTIP=1 THEN SUM(STKALACAK) ELSE 0 END AS BAKIYE" & vbCrLf &
                                  ",CASE WHEN STKRAKTIP=2 THEN SUM(STKBORC) ELSE 0 END-CASE WHEN STKRAKTIP=2 THEN SUM(STKALACAK) ELSE 0 END AS BAKIYE2" & vbCrLf &
                                  ",CASE WHEN STKRAKTIP=3 THEN SUM(STKBORC) ELSE 0 END-CASE WHEN STKRAKTIP=3 THEN SUM(STKALACAK) ELSE 0 END AS BAKIYE3" & vbCrLf &
                                  ",CASE WHEN STKRAKTIP=4 THEN SUM(STKBORC) ELSE 0 END-CASE WHEN STKRAKTIP=4 THEN SUM(STKALACAK) ELSE 0 END AS BAKIYE4" & vbCrLf &
                                  ",CASE WHEN STKRAKTIP=5 THEN SUM(STKBORC) ELSE 0 END-CASE WHEN STKRAKTIP=5 THEN SUM(STKALACAK) ELSE 0 END AS BAKIYE5" & vbCrLf &
                                  "FROM " & Sirket & "..STKMIZDEGER MIZAN WITH(NOLOCK) WHERE STKDEPO<>'' AND STKRAKTIP IN(1,2,3,4,5) " & If(TopluMizan, "", "AND STKKOD=@KOD") & "  " & vbCrLf &
                                  "GROUP BY MIZAN.STKKOD,STKDEPO,STKRAKTIP)SS " & vbCrLf &
                                  "INNER JOIN " & Sirket & "..STKKART KRT ON KRT.STKKOD=SS.STKKOD" & vbCrLf &
                                  "GROUP by SS.STKKOD,STKDEPO, STKOZKOD1,STKOZKOD2,STKOZKOD3,STKOZKOD4,STKOZKOD5," & vbCrLf &
                                  "STKACIK1,STKACIK2,STKACIK3,STKACIK4,STKACIK5,STKKRITIKSEVIYE,STKOPTIMALSEVIYE,STKBOLKODU,STKREYKODU,STKRAFKODU,STKCALFLAG"
                ' Kod is copied into the VARCHAR(40) @KOD, so longer codes are cut to 40
                ' characters. STKKART balances are zeroed before the joined update because its
                ' INNER JOIN reaches only items that have type 1 to 5 rows. Each STKBAKIYE column
                ' is BORC minus ALACAK over all months, so 15 and 4 from the example give 11.
                ' DEPSTKKART gets one row per item and non-empty warehouse, with its grouping
                ' codes copied from STKKART and DEPSTKYAOFIYAT set to 0. An item without an
                ' STKKART row gets no DEPSTKKART row.
                ExecuteWithValue("@PRMKOD", Kod)
            Catch ex As System.Exception
                ' Rethrows the same exception object, including the empty-code exception raised
                ' above.
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Same forwarding as the one-argument Stok: Islemler.SirketName is read on each call, and
        ''' the two-argument overload picks bulk or single mode.
        ''' </summary>
        Public Sub Cari(ByVal Kod As String)
            Try
                Cari(Kod, Islemler.SirketName)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' As in Stok, only Kod decides the mode. "" or spaces rebuild every account, and any other
        ''' value rebuilds one account.
        ''' </summary>
        Public Sub Cari(ByVal Kod As String, ByVal Sirket As String)
            Try
                ' An empty or all-space Kod switches to bulk mode, which rebuilds every account.
                Cari(Kod, Sirket, Kod.Trim = "")
            Catch ex As System.Exception

            End Try
        End Sub

        Public Sub Cari(ByVal Kod As String, ByVal sirket As String, ByVal TopluMizan As Boolean)
            ' The IRSFIS and SIPFIS totals are split by their GCFLAG. CARGIRIRSTOP and
            ' CARGIRSIPTOPTUT take flag 1, while CARCIKIRSTOP and CARCIKSIPTOPTUT take flag 2. A
            ' delivery note with flag 1 and total 250 therefore adds 250 to CARGIRIRSTOP only.
            ' Each subquery is wrapped in ISNULL, so an account with no matching notes or orders
            ' gets 0.0 rather than NULL.
            Try

                ' As in Stok, a code is required unless TopluMizan is True.
                If Kod.ToString.Trim = "" And TopluMizan = False Then
                    ' Raised before CommandText is changed, so no SQL runs for a blank code in
                    ' single mode.
                    Throw New System.Exception("Cari Kod Boş Olamaz ...")
                End If

                ' CARMIZDEGER rows are kept per account, month, year, RAKTIP and CARHARISTIPNO.
                ' Type 1 holds local amounts, type 2 currency amounts per CARHARDOVKOD, and type 3
                ' movement counts. CARHARGCFLAG 1 counts as BORC and every other flag as ALACAK.
                ' For a single account, type 2 rows also need a currency sum above zero. Delivery
                ' totals count IRSFIS rows with IRSFISFATFLAG=0 and IRSFISIPTALFLAG=0. Order
                ' totals take SIPFISAKFLAG=1 minus SIPFISAKFLAG=2 among SIPFISREZERVFLAG=1 rows,
                ' so 1000 minus 400 gives 600. The balance step uses only CARHAROZELFIS=0 rows.
                ' Its LEFT JOIN with ISNULL sets an account without such rows to 0 instead of
                ' skipping it. BAKIYE subtracts every flag other than 1, while ALACAKTOP counts
                ' only flag 2, so CARBORCTOP-CARALACAKTOP can differ from CARBAKIYE when rows
                ' carry another flag. Example: 500 with flag 1 and 200 with flag 2 give a balance
                ' of 300, with 500 and 200 as totals.
                Me.Command.CommandText = "DECLARE @CARKOD VARCHAR(50) SET @CARKOD=@PRMKOD " & vbCrLf &
                "                DELETE FROM " & sirket & "..CARMIZDEGER WHERE 1=1  " & If(TopluMizan, "", "AND CARKOD=@CARKOD") & " " & vbCrLf &
                "                INSERT INTO " & sirket & "..CARMIZDEGER(CARKOD,CARAY,CARYIL,CARRAKTIP,CARDOVKOD,CARBORC,CARALACAK,CARISLTIP) SELECT CARHAR.CARHARCARKOD AS CARKOD, Month([CARHARTAR]) AS CARAY, Year([CARHARTAR]) AS CARYIL, 2 AS CARRAKTIP, CARHAR.CARHARDOVKOD, ISNULL(Sum(CASE WHEN CARHARGCFLAG=1 THEN CARHARDOVTUTAR ELSE 0 END),0) AS CARBORC, ISNULL(Sum(CASE WHEN [CARHARGCFLAG]=1 THEN 0 ELSE [CARHARDOVTUTAR] END),0) AS CARALACAK, CARHAR.CARHARISTIPNO AS CARISLTIP" & vbCrLf &
                "                FROM " & sirket & "..CARHAR WITH(NOLOCK) GROUP BY CARHAR.CARHARCARKOD, Month([CARHARTAR]), Year([CARHARTAR]), CARHAR.CARHARDOVKOD, CARHAR.CARHARISTIPNO " & If(TopluMizan, "", "HAVING (((CARHAR.CARHARCARKOD)=@CARKOD) AND ((Sum([CARHARDOVTUTAR]))>0))") & "" & vbCrLf &
                "                UNION ALL SELECT CARHAR.CARHARCARKOD,Month([CARHARTAR]) AS CARAY, Year([CARHARTAR]) AS CARYIL,1 AS CARRAKTIP,'',ISNULL(Sum(CASE WHEN [CARHARGCFLAG]=1 THEN [CARHARTUTAR] ELSE 0 END ),0) AS CARBORC,ISNULL(Sum(CASE WHEN [CARHARGCFLAG]=1 THEN 0 ELSE [CARHARTUTAR] END),0) AS CARALACAK, CARHAR.CARHARISTIPNO AS CARISLTIP" & vbCrLf &
                "                FROM " & sirket & "..CARHAR WITH(NOLOCK) GROUP BY Month([CARHARTAR]), Year([CARHARTAR]), CARHAR.CARHARCARKOD, CARHAR.CARHARISTIPNO, CARHAR.CARHARISTIPNO " & If(TopluMizan, "", "HAVING (((CARHAR.CARHARCARKOD)=@CARKOD))") & "" & vbCrLf &
                "                UNION ALL SELECT CARHAR.CARHARCARKOD,Month([CARHARTAR]) AS CARAY, Year([CARHARTAR]) AS CARYIL,3 AS CARRAKTIP,'',ISNULL(Sum(CASE WHEN [CARHARGCFLAG]=1 THEN 1 ELSE 0 END),0) AS CARBORC,ISNULL(Sum(CASE WHEN [CARHARGCFLAG]=1 THEN 0 ELSE 1 END ),0) AS CARALACAK, CARHAR.CARHARISTIPNO AS CARISLTIP" & vbCrLf &
                "                FROM " & sirket & "..CARHAR WITH(NOLOCK) GROUP BY Month([CARHARTAR]), Year([CARHARTAR]), CARHAR.CARHARCARKOD, CARHAR.CARHARISTIPNO, CARHAR.CARHARISTIPNO " & If(TopluMizan, "", "HAVING (((CARHAR.CARHARCARKOD)=@CARKOD))") & "" & vbCrLf &
                "                ORDER BY Month([CARHARTAR]), CARHAR.CARHARISTIPNO " & vbCrLf &
                "                update " & sirket & "..CARKART set  CARGIRIRSTOP=(SELECT ISNULL((SELECT SUM(IRSFISGENTOPLAM) FROM " & sirket & "..IRSFIS WHERE 1=1 " & "AND IRSFISCARKOD=" & If(TopluMizan, "CARKOD", "@CARKOD") & "  AND IRSFISGCFLAG=1 AND IRSFISFATFLAG=0 AND IRSFISIPTALFLAG=0),0.0) ) " & vbCrLf &
                "                ,CARCIKIRSTOP=(SELECT ISNULL((SELECT SUM(IRSFISGENTOPLAM) FROM " & sirket & "..IRSFIS WITH(NOLOCK) WHERE 1=1 " & "AND IRSFISCARKOD=" & If(TopluMizan, "CARKOD", "@CARKOD") & " AND IRSFISGCFLAG=2 AND IRSFISFATFLAG=0 AND IRSFISIPTALFLAG=0),0.0) ) ,CARGIRSIPTOPTUT=(SELECT ISNULL((SELECT SUM(SIPFISGENTOPLAM) FROM " & sirket & "..SIPFIS " & vbCrLf &
                "                WHERE 1=1 " & "AND SIPFISCARKOD=" & If(TopluMizan, "CARKOD", "@CARKOD") & " AND SIPFISGCFLAG=1 AND SIPFISAKFLAG=1 AND SIPFISREZERVFLAG=1),0.0) - ISNULL((SELECT SUM(SIPFISGENTOPLAM) FROM " & sirket & "..SIPFIS WHERE 1=1 " & "AND SIPFISCARKOD=" & If(TopluMizan, "CARKOD", "@CARKOD") & " AND SIPFISGCFLAG=1 AND SIPFISAKFLAG=2 AND SIPFISREZERVFLAG=1),0.0)) " & vbCrLf &
                "                ,CARCIKSIPTOPTUT=(SELECT ISNULL((SELECT SUM(SIPFISGENTOPLAM) FROM " & sirket & "..SIPFIS WITH(NOLOCK) WHERE 1=1 " & "AND SIPFISCARKOD=" & If(TopluMizan, "CARKOD", "@CARKOD") & " AND SIPFISGCFLAG=2 AND SIPFISAKFLAG=1 AND SIPFISREZERVFLAG=1),0.0) - ISNULL((SELECT SUM(SIPFISGENTOPLAM) FROM " & sirket & "..SIPFIS WHERE 1=1 " & "AND SIPFISCARKOD=" & If(TopluMizan, "CARKOD", "@CARKOD") & " " & vbCrLf &
                "                AND SIPFISGCFLAG=2 AND SIPFISAKFLAG=2 AND SIPFISREZERVFLAG=1),0.0)) WHERE 1=1  " & If(TopluMizan, "", "AND CARKOD=@CARKOD") & " " & vbCrLf &
                "                UPDATE " & sirket & "..CARKART SET CARBAKIYE=ISNULL(HAREKET.BAKIYE,0),CARBORCTOP=ISNULL(HAREKET.BORC,0),CARALACAKTOP=ISNULL(HAREKET.ALACAK,0) FROM " & sirket & "..CARKART WITH(NOLOCK) " & vbCrLf &
                "                LEFT JOIN (SELECT CARHARCARKOD,ISNULL(SUM(CASE WHEN CARHARGCFLAG=1 THEN CARHARTUTAR ELSE -CARHARTUTAR END),0) BAKIYE,ISNULL(SUM(CASE WHEN CARHARGCFLAG=1 THEN CARHARTUTAR ELSE 0 END),0) BORC," & vbCrLf &
                "                ISNULL(SUM(CASE WHEN CARHARGCFLAG=2 THEN CARHARTUTAR ELSE 0 END),0) ALACAK FROM " & sirket & "..CARHAR WITH(NOLOCK)" & vbCrLf &
                "                WHERE CARHAROZELFIS=0 " & If(TopluMizan, "", "AND CARHARCARKOD=@CARKOD") & " GROUP BY CARHARCARKOD) HAREKET ON CARKOD=HAREKET.CARHARCARKOD WHERE 1=1  " & If(TopluMizan, "", "AND CARKOD=@CARKOD")
                ' Kod reaches the batch through @PRMKOD and is copied into the VARCHAR(50)
                ' @CARKOD, so codes longer than 50 characters are cut. The removal inside
                ' ExecuteWithValue leaves the command ready for the next method.
                ExecuteWithValue("@PRMKOD", Kod)
            Catch ex As System.Exception
                ' A bare Throw passes on the original exception with its stack trace unchanged.
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Islemler.SirketName is read on each call. There is no bulk mode, so the code is always
        ''' recalculated level by level.
        ''' </summary>
        Public Sub Muhasebe(ByVal Kod As String)
            Try
                Muhasebe(Kod, Islemler.SirketName)
            Catch ex As System.Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Edge cases follow from Split. An empty Kod gives one empty part, so the only pass uses
        ''' the prefix "". The pattern '' + '%' matches every MUHHAR row, and all of them are stored
        ''' under MUHKOD ''. Two spaces in a row, as in "100  01", give an empty part. Then "100" is
        ''' recalculated twice, and the last prefix keeps both inner spaces.
        ''' </summary>
        Public Sub Muhasebe(ByVal Kod As String, ByVal sirket As String)
            ' Kod must not be Nothing, because Split is called on it before any SQL runs.
            Try
                ' A code such as "100 01 001" is split at spaces and rebuilt one level at a time,
                ' so the loop recalculates "100", "100 01" and "100 01 001" in turn. Each level
                ' sums every MUHHAR row whose account starts with it, which gives parent accounts
                ' the totals of their children.
                Dim Kodlar() As String = Kod.Split(" "c)
                ' Grows by one part and a space on each pass. Its trimmed value is the prefix for
                ' that pass.
                Dim MuhKod As String = ""
                ' One batch per level, so a three-part code means three separate ExecuteWithValue
                ' calls. An exception in one level stops the loop, and the later levels are not
                ' recalculated.
                For i As Integer = 0 To Kodlar.Length - 1
                    MuhKod = MuhKod & Kodlar(i) & " "
                    ' Each pass deletes and rewrites MUHMIZDEGER rows only for the current prefix.
                    ' Type 1 takes rows with nonzero MUHHARTUTAR under currency code ''. Type 2
                    ' takes rows with nonzero MUHHARDOVTUTAR, grouped by MUHHARDOVKOD.
                    ' MUHHARBATIPI 1 goes to MUHBORC and 2 to MUHALACAK.
                    Me.Command.CommandText = "DECLARE @MUHKOD VARCHAR(50) " & vbCrLf &
                                          "SET @MUHKOD=@PRMKOD " & vbCrLf &
                                          "DELETE FROM " & sirket & "..MUHMIZDEGER WHERE MUHKOD=@MUHKOD" & vbCrLf &
                                          "INSERT INTO " & sirket & "..MUHMIZDEGER " & vbCrLf &
                                          "SELECT @MUHKOD,YIL,AY,MUHRAKTIP,MUHDOVKOD,SUM(MUHBORC),SUM(MUHALACAK) FROM (" & vbCrLf &
                                          "select MUHHARMUHKOD,YEAR(MUHHARTAR)YIL,MONTH (MUHHARTAR) AY,1 AS MUHRAKTIP,'' AS MUHDOVKOD," & vbCrLf &
                                          "CASE WHEN [MUHHARBATIPI]=1 THEN [MUHHARTUTAR] ELSE 0 END AS MUHBORC, " &
                                          "CASE WHEN [MUHHARBATIPI]=2 THEN [MUHHARTUTAR] ELSE 0 END AS MUHALACAK from " & sirket & "..MUHHAR WHERE MUHHARTUTAR<>0 AND MUHHARMUHKOD LIKE @MUHKOD +'%'" & vbCrLf &
                                          "UNION ALL" & vbCrLf &
                                          "select MUHHARMUHKOD,YEAR(MUHHARTAR)YIL,MONTH (MUHHARTAR) AY,2 AS MUHRAKTIP,MUHHARDOVKOD AS MUHDOVKOD," & vbCrLf &
                                          "CASE WHEN [MUHHARBATIPI]=1 THEN [MUHHARDOVTUTAR] ELSE 0 END AS MUHBORC, " &
                                          "CASE WHEN [MUHHARBATIPI]=2 THEN [MUHHARDOVTUTAR] ELSE 0 END AS MUHALACAK from " & sirket & "..MUHHAR WHERE MUHHARDOVTUTAR<>0 AND MUHHARMUHKOD LIKE @MUHKOD +'%')SS" & vbCrLf &
                                          "GROUP BY YIL,AY,MUHRAKTIP,MUHDOVKOD"
                    ' The trailing space added by the loop is trimmed here, so the stored and
                    ' matched prefix is "100 01", not "100 01 ".
                    ExecuteWithValue("@PRMKOD", MuhKod.ToString.Trim)

                Next


            Catch ex As System.Exception
                ' Rethrows with the original stack trace. Levels processed before the failure are
                ' not undone by this method.
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' SipTakipno bilgisi ile yapılacak sipariş.Siphar update edilir.
        ''' </summary>
        ''' <param name="TakipNo">String</param>
        Public Sub Siparis(ByVal TakipNo As String)
            Try
                ' Reads Islemler.SirketName on each call and hands the tracking number to the
                ' two-argument overload, which also recalculates the SIPFIS header flag.
                Siparis(TakipNo, Islemler.SirketName)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Sub


        ''' <summary>
        ''' SipTakipno bilgisi ile yapılacak sipariş.Siphar update edilir.
        ''' </summary>
        Public Sub Siparis(ByVal TakipNo As String, ByVal sirket As String)
            ' Two batches run in sequence through ExecuteWithValue, each adding and removing
            ' @PRMKOD on its own. Ordered quantities are read through ISNULL, so a NULL
            ' SIPHARMIKTAR counts as 0. With nothing ordered or delivered in the first quantity,
            ' 0-0 is not above 0, so TESFLAG becomes 1. SIPHARTESSONTAR is cast to date, which
            ' drops any time part of the latest delivery.
            Try

                ' Every SIPHARAKFLAG=1 line of the tracking number gets delivered totals TES1 to
                ' TES5, summed from the SIPHARAKFLAG=2 lines that share the number. Several
                ' ordered lines with one tracking number therefore all receive the same figures.
                ' When SIPHARMIKTAR2 is above zero, the second quantity decides completion: once
                ' TES2 reaches it, KAL1 and KAL2 are forced to 0 and TESFLAG becomes 1. Example:
                ' ordered 10 and 2, delivered 9 and 2 gives KAL1=0, KAL2=0, TESFLAG=1. Otherwise
                ' the first quantity decides: ordered 10, delivered 12 gives KAL1=-2 and
                ' TESFLAG=1. KAL3 to KAL5 are never clamped and can go negative. With no delivery
                ' lines, TESTAR falls back to 0, which SQL Server reads as 1900-01-01.
                Me.Command.CommandText = "DECLARE @TAKIPNO VARCHAR(40) SET  @TAKIPNO=@PRMKOD" & vbCrLf &
    "UPDATE " & sirket & "..SIPHAR SET" & vbCrLf &
    "SIPHARKALMIKTAR=MM.KAL1," & vbCrLf &
    "SIPHARKALMIKTAR2=MM.KAL2," & vbCrLf &
    "SIPHARKALMIKTAR3=MM.KAL3," & vbCrLf &
    "SIPHARKALMIKTAR4=MM.KAL4," & vbCrLf &
    "SIPHARKALMIKTAR5=MM.KAL5," & vbCrLf &
    "SIPHARTESSONTAR=CAST(MM.TESTAR as date)," & vbCrLf &
    "SIPHARTESMIKTAR=MM.TES1," & vbCrLf &
    "SIPHARTESMIKTAR2=MM.TES2," & vbCrLf &
    "SIPHARTESMIKTAR3=MM.TES3," & vbCrLf &
    "SIPHARTESMIKTAR4=MM.TES4," & vbCrLf &
    "SIPHARTESMIKTAR5=MM.TES5," & vbCrLf &
    "SIPHARTESFLAG=MM.TESFLAG FROM " & sirket & "..SIPHAR TBL WITH(NOLOCK) INNER JOIN (" & vbCrLf &
    "SELECT *," & vbCrLf &
    "CASE " & vbCrLf &
    "    WHEN ISNULL(SIPHARMIKTAR2,0) > 0 AND (ISNULL(SIPHARMIKTAR2,0)-TES2) <= 0 THEN 0" & vbCrLf &
    "    ELSE ISNULL(SIPHARMIKTAR,0)-TES1" & vbCrLf &
    "END KAL1," & vbCrLf &
    "CASE " & vbCrLf &
    "    WHEN ISNULL(SIPHARMIKTAR2,0) > 0 AND (ISNULL(SIPHARMIKTAR2,0)-TES2) <= 0 THEN 0" & vbCrLf &
    "    ELSE ISNULL(SIPHARMIKTAR2,0)-TES2" & vbCrLf &
    "END KAL2," & vbCrLf &
    "ISNULL(SIPHARMIKTAR3,0)-TES3 KAL3," & vbCrLf &
    "ISNULL(SIPHARMIKTAR4,0)-TES4 KAL4," & vbCrLf &
    "ISNULL(SIPHARMIKTAR5,0)-TES5 KAL5," & vbCrLf &
    "CASE " & vbCrLf &
    "    WHEN ISNULL(SIPHARMIKTAR2,0) > 0 THEN " & vbCrLf &
    "        CASE WHEN (ISNULL(SIPHARMIKTAR2,0)-TES2) <= 0 THEN 1 ELSE 0 END" & vbCrLf &
    "    ELSE " & vbCrLf &
    "        CASE WHEN (ISNULL(SIPHARMIKTAR,0)-TES1) <= 0 THEN 1 ELSE 0 END" & vbCrLf &
    "END TESFLAG" & vbCrLf &
    "FROM " & sirket & "..SIPHAR WITH(NOLOCK)," & vbCrLf &
    "(SELECT TAKIPNO," & vbCrLf &
    "ISNULL((SELECT SUM(SIPHARMIKTAR) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES1," & vbCrLf &
    "ISNULL((SELECT SUM(SIPHARMIKTAR2) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES2," & vbCrLf &
    "ISNULL((SELECT SUM(SIPHARMIKTAR3) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES3," & vbCrLf &
    "ISNULL((SELECT SUM(SIPHARMIKTAR4) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES4," & vbCrLf &
    "ISNULL((SELECT SUM(SIPHARMIKTAR5) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES5," & vbCrLf &
    "ISNULL((SELECT MAX(SIPHARTAR) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TESTAR" & vbCrLf &
    "FROM (SELECT @TAKIPNO TAKIPNO)TBLTAKIP)SS WHERE SS.TAKIPNO=SIPHAR.SIPHARTAKIPNO" & vbCrLf &
    " AND SIPHARAKFLAG=1)MM ON MM.TAKIPNO=TBL.SIPHARTAKIPNO AND TBL.SIPHARAKFLAG=1"
                ' The tracking number goes in as @PRMKOD and is cut to 40 characters by the
                ' VARCHAR(40) declaration.
                ExecuteWithValue("@PRMKOD", TakipNo)

                ' This batch reads the SIPHARTESFLAG values written by the previous batch, so it
                ' must run after it. @SAY counts every line under the references used by the
                ' tracking number's AKFLAG=1 lines. @SAY2 counts the lines with SIPHARTESFLAG=1
                ' under the highest of those references. That header gets SIPFISTESLIMFLAG 1 only
                ' when the two counts match. When no line carries the tracking number, @REFNO
                ' stays NULL and neither UPDATE touches a row.
                Me.Command.CommandText = "DECLARE @REFNO INT,@SAY INT,@SAY2 INT" & vbCrLf &
    "SELECT @SAY=COUNT(*),@REFNO= MAX(SIPHARREFNO)," & vbCrLf &
    "@SAY2=(SELECT COUNT(*) FROM " & sirket & "..SIPHAR S WITH(NOLOCK) WHERE S.SIPHARREFNO=MAX(F.SIPHARREFNO) AND SIPHARTESFLAG=1)" & vbCrLf &
    "FROM " & sirket & "..SIPHAR F WITH(NOLOCK) WHERE SIPHARREFNO IN (  " & vbCrLf &
    "select SIPHARREFNO FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARTAKIPNO=@PRMKOD AND SIPHARAKFLAG=1)" & vbCrLf &
    "" & vbCrLf &
    "IF @SAY = @SAY2" & vbCrLf &
    "BEGIN" & vbCrLf &
    "    UPDATE " & sirket & "..SIPFIS SET SIPFISTESLIMFLAG = 1 WHERE SIPFISREFNO = @REFNO" & vbCrLf &
    "END" & vbCrLf &
    "ELSE" & vbCrLf &
    "BEGIN" & vbCrLf &
    "    UPDATE " & sirket & "..SIPFIS SET SIPFISTESLIMFLAG = 0 WHERE SIPFISREFNO = @REFNO" & vbCrLf &
    "END"
                ' The same TakipNo is bound again because the previous call removed @PRMKOD. This
                ' batch reads @PRMKOD directly instead of copying it into a local variable.
                ExecuteWithValue("@PRMKOD", TakipNo)

            Catch ex As System.Exception
                ' Rethrows the exception from either batch. If the second batch fails, the SIPHAR
                ' figures written by the first batch stay as they are in this method.
                Throw ex
            End Try


        End Sub
        Public Sub Siparis(ByVal RefNo As Integer)
            Try
                ' Integer reference numbers are forwarded with Islemler.SirketName in the same
                ' way.
                Siparis(RefNo, Islemler.SirketName)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Sub


        ''' <summary>
        ''' SipTakipno bilgisi ile yapılacak sipariş.Siphar update edilir.
        ''' </summary>
        Public Sub Siparis(ByVal RefNo As Integer, ByVal sirket As String)
            ' RefNo 42 produces SET @SIPREFNO='42', which SQL Server converts to INT. The TBLTAKIP
            ' subquery yields one TAKIPNO row for each line that carries this reference. A
            ' tracking number used by several such lines is therefore matched several times, and
            ' every match computes the same figures for a line. SIPHARTESSONTAR gets MM.TESTAR
            ' without the CAST to date used by the TakipNo overload, so the time part of the
            ' latest delivery is kept.
            Try
                ' RefNo is an Integer, so this literal holds only digits and a sign. Lines are
                ' found through the tracking numbers of every line with this reference. The
                ' completion rules match the TakipNo overload, but the SIPFIS header flag is not
                ' recalculated here.
                Me.Command.CommandText = "DECLARE @SIPREFNO INT SET  @SIPREFNO='" & RefNo & "'" & vbCrLf &
"UPDATE " & sirket & "..SIPHAR SET " & vbCrLf &
"SIPHARKALMIKTAR=MM.KAL1," & vbCrLf &
"SIPHARKALMIKTAR2=MM.KAL2," & vbCrLf &
"SIPHARKALMIKTAR3=MM.KAL3," & vbCrLf &
"SIPHARKALMIKTAR4=MM.KAL4," & vbCrLf &
"SIPHARKALMIKTAR5=MM.KAL5," & vbCrLf &
"SIPHARTESSONTAR=MM.TESTAR," & vbCrLf &
"SIPHARTESMIKTAR=MM.TES1," & vbCrLf &
"SIPHARTESMIKTAR2=MM.TES2," & vbCrLf &
"SIPHARTESMIKTAR3=MM.TES3," & vbCrLf &
"SIPHARTESMIKTAR4=MM.TES4," & vbCrLf &
"SIPHARTESMIKTAR5=MM.TES5," & vbCrLf &
"SIPHARTESFLAG=MM.TESFLAG FROM " & sirket & "..SIPHAR TBL WITH(NOLOCK) INNER JOIN (" & vbCrLf &
"SELECT *," & vbCrLf &
"CASE " & vbCrLf &
"    WHEN ISNULL(SIPHARMIKTAR2,0) > 0 AND (ISNULL(SIPHARMIKTAR2,0)-TES2) <= 0 THEN 0" & vbCrLf &
"    ELSE ISNULL(SIPHARMIKTAR,0)-TES1" & vbCrLf &
"END KAL1," & vbCrLf &
"CASE " & vbCrLf &
"    WHEN ISNULL(SIPHARMIKTAR2,0) > 0 AND (ISNULL(SIPHARMIKTAR2,0)-TES2) <= 0 THEN 0" & vbCrLf &
"    ELSE ISNULL(SIPHARMIKTAR2,0)-TES2" & vbCrLf &
"END KAL2," & vbCrLf &
"ISNULL(SIPHARMIKTAR3,0)-TES3 KAL3," & vbCrLf &
"ISNULL(SIPHARMIKTAR4,0)-TES4 KAL4," & vbCrLf &
"ISNULL(SIPHARMIKTAR5,0)-TES5 KAL5," & vbCrLf &
"CASE " & vbCrLf &
"    WHEN ISNULL(SIPHARMIKTAR2,0) > 0 THEN " & vbCrLf &
"        CASE WHEN (ISNULL(SIPHARMIKTAR2,0)-TES2) <= 0 THEN 1 ELSE 0 END" & vbCrLf &
"    ELSE " & vbCrLf &
"        CASE WHEN (ISNULL(SIPHARMIKTAR,0)-TES1) <= 0 THEN 1 ELSE 0 END" & vbCrLf &
"END TESFLAG" & vbCrLf &
"FROM " & sirket & "..SIPHAR WITH(NOLOCK)," & vbCrLf &
"(SELECT TAKIPNO," & vbCrLf &
"ISNULL((SELECT SUM(SIPHARMIKTAR) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES1," & vbCrLf &
"ISNULL((SELECT SUM(SIPHARMIKTAR2) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES2," & vbCrLf &
"ISNULL((SELECT SUM(SIPHARMIKTAR3) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES3," & vbCrLf &
"ISNULL((SELECT SUM(SIPHARMIKTAR4) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES4," & vbCrLf &
"ISNULL((SELECT SUM(SIPHARMIKTAR5) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TES5," & vbCrLf &
"ISNULL((SELECT MAX(SIPHARTAR) FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARAKFLAG=2 AND SIPHARTAKIPNO=TAKIPNO),0) TESTAR" & vbCrLf &
"FROM (SELECT SIPHARTAKIPNO TAKIPNO FROM " & sirket & "..SIPHAR WITH(NOLOCK) WHERE SIPHARREFNO=@SIPREFNO)TBLTAKIP)SS WHERE SS.TAKIPNO=SIPHAR.SIPHARTAKIPNO" & vbCrLf &
" AND SIPHARAKFLAG=1)MM ON MM.TAKIPNO=TBL.SIPHARTAKIPNO AND TBL.SIPHARAKFLAG=1"

                ' No parameter is added because RefNo is already in the text. The command runs
                ' with only the parameters the caller left on it.
                Me.Command.ExecuteNonQuery()
            Catch ex As System.Exception
                ' Failures are rethrown as a plain Exception whose message holds the original
                ' message and stack trace, so callers cannot catch SqlException from this
                ' overload.
                Throw New System.Exception(ex.Message & vbCrLf & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Kod is not checked. ExecuteWithValue turns Nothing into "", so a blank or Nothing code
        ''' rebuilds only movements whose KASHARKASKOD is empty. The KASMIZDEGER insert has no
        ''' column list, so its SELECT columns are matched to the table by position. Types 1 and 3
        ''' use the same grouping and the same HAVING on KASHARTUTAR, so every type 3 count row has
        ''' a type 1 row with the same year, month and KASHARISTIPNO.
        ''' </summary>
        Public Sub Kasa(ByVal Kod As String, ByVal sirket As String)
            ' The HAVING tests the raw sum of amounts, not the sum by flag. A group with 100 in
            ' under flag 1 and 100 out under flag 2 sums to 200 and is kept. Only groups whose
            ' amounts add up to zero or less are left out, whatever their flags.
            Try

                ' Unlike Stok and Cari, there is no bulk mode; every step is limited to @KASKOD.
                ' Monthly rows are kept per KASHARISTIPNO. Groups whose summed KASHARTUTAR (types
                ' 1 and 3) or KASHARDOVTUTAR (type 2) is not above zero are left out. Card totals
                ' use type 1 rows only and are zeroed first, because the INNER JOIN does not reach
                ' a box without type 1 rows. Example: 800 with flag 1 and 300 with flag 2 give
                ' totals of 800 and 300 and a balance of 500.
                Me.Command.CommandText = "DECLARE @KASKOD VARCHAR(50) SET @KASKOD=@PRMKOD " &
                "DELETE FROM " & sirket & "..KASMIZDEGER WHERE KASKOD=@KASKOD INSERT INTO " & sirket & "..KASMIZDEGER " &
                "SELECT KASAHAR.KASHARKASKOD AS KASKOD, Year([KASHARTAR]) AS KASYIL, Month([KASHARTAR]) AS KASAY,1 AS KASRAKTIP,'' AS KASDOVKOD, " &
                "Sum(CASE WHEN [KASAHAR].[KASHARGCFLAG]=1 THEN [KASAHAR].[KASHARTUTAR] ELSE 0 END) AS KASBORC, " &
                "Sum(CASE WHEN [KASAHAR].[KASHARGCFLAG]=2 THEN [KASAHAR].[KASHARTUTAR] ELSE 0 END )  AS KASALACAK, KASAHAR.KASHARISTIPNO AS KASILTIP" & vbCrLf &
                "FROM " & sirket & "..KASAHAR WITH(NOLOCK) GROUP BY KASAHAR.KASHARKASKOD, Year([KASHARTAR]), Month([KASHARTAR]), KASAHAR.KASHARISTIPNO " &
                "HAVING (((KASAHAR.KASHARKASKOD)=@KASKOD) AND ((Sum([KASHARTUTAR]))>0)) " &
                "UNION ALL " &
                "SELECT KASAHAR.KASHARKASKOD, Year([KASHARTAR]) AS KASYIL, Month([KASHARTAR]) AS KASAY,2 AS KASRAKTIP,KASHARDOVKOD AS KASDOVKOD, Sum(CASE WHEN [KASAHAR].[KASHARGCFLAG]=1 then [KASAHAR].KASHARDOVTUTAR else 0 end) AS KASBORC, " &
                "Sum(CASE WHEN [KASAHAR].[KASHARGCFLAG]=2 THEN [KASAHAR].KASHARDOVTUTAR ELSE 0 END)  AS KASALACAK, KASAHAR.KASHARISTIPNO AS KASILTIP" & vbCrLf &
                "FROM " & sirket & "..KASAHAR WITH(NOLOCK) GROUP BY KASAHAR.KASHARKASKOD, Year([KASHARTAR]), Month([KASHARTAR]), KASAHAR.KASHARISTIPNO,KASAHAR.KASHARDOVKOD " &
                "HAVING (((KASAHAR.KASHARKASKOD)=@KASKOD) AND ((Sum(KASHARDOVTUTAR))>0)) " &
                "UNION ALL " &
                "SELECT KASAHAR.KASHARKASKOD, Year([KASHARTAR]) AS KASYIL, Month([KASHARTAR]) AS KASAY,3 AS KASRAKTIP,'' AS KASDOVKOD, " &
                "Sum(CASE WHEN [KASAHAR].[KASHARGCFLAG]=1 THEN 1 ELSE 0 END) AS KASBORC, " &
                "Sum(CASE WHEN [KASAHAR].[KASHARGCFLAG]=2 THEN 1 ELSE 0 END)  AS KASALACAK, KASAHAR.KASHARISTIPNO AS KASILTIP" & vbCrLf &
                "FROM " & sirket & "..KASAHAR WITH(NOLOCK) GROUP BY KASAHAR.KASHARKASKOD, Year([KASHARTAR]), Month([KASHARTAR]), KASAHAR.KASHARISTIPNO " &
                "HAVING (((KASAHAR.KASHARKASKOD)=@KASKOD) AND ((Sum([KASHARTUTAR]))>0)) " &
                "ORDER BY Month([KASHARTAR]),KASRAKTIP " &
                "UPDATE " & sirket & "..KASAKART SET KASBORCTOP=0,KASALACAKTOP=0,KASBAKIYE=0 WHERE KASKOD=@KASKOD " & vbCrLf &
                "update " & sirket & "..KASAKART  set KASBORCTOP=ISNULL(HAREKET.BORC,0),KASALACAKTOP=ISNULL(HAREKET.ALACAK,0),KASBAKIYE=ISNULL(HAREKET.BAKIYE,0) FROM " & sirket & "..KASAKART INNER JOIN" & vbCrLf &
                " (SELECT KASKOD,SUM(KASBORC)AS BORC,SUM(KASALACAK) AS ALACAK,SUM(KASBORC)-SUM(KASALACAK) AS BAKIYE" & vbCrLf &
                "FROM " & sirket & "..KASMIZDEGER WITH(NOLOCK) where 1 = 1 " & vbCrLf &
                "AND KASKOD =@KASKOD AND KASRAKTIP ='1' GROUP BY KASKOD) HAREKET ON KASAKART.KASKOD=HAREKET.KASKOD WHERE KASAKART.KASKOD=@KASKOD"
                ' Kod is copied into the VARCHAR(50) @KASKOD, so a 60-character code is cut to its
                ' first 50 characters before the DELETE, INSERT and both UPDATEs use it.
                ExecuteWithValue("@PRMKOD", Kod)
            Catch ex As System.Exception
                ' Rethrows the exception from the batch to the caller.
                Throw ex
            End Try
        End Sub
        Public Sub Kasa(ByVal Kod As String)
            Try
                ' Forwards with Islemler.SirketName, read at call time.
                Kasa(Kod, Islemler.SirketName)
            Catch ex As System.Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Banka takes no database argument, and every table name is built from
        ''' Islemler.SirketName. Kod is not checked, so a blank or Nothing code targets movements
        ''' whose BANHARHESKOD is ''. As in Kasa, types 1 and 3 share their grouping and the HAVING
        ''' on BANHARTUTAR, so each type 3 row has a matching type 1 row. The BANKHESMIZDEGER insert
        ''' relies on column position.
        ''' </summary>
        Public Sub Banka(ByVal Kod As String)
            ' The type 2 filter uses BANHARDOVTUTAR. A group whose currency amounts are all 0
            ' therefore gives no type 2 row, while its type 1 row is still written when
            ' BANHARTUTAR sums above zero.
            Try

                ' Same steps as Kasa, for bank accounts. Monthly rows are kept per BANHARISTIPNO,
                ' and groups with a summed amount not above zero are left out. Card totals come
                ' from type 1 rows only and are zeroed first, so an account without type 1 rows
                ' ends at zero.
                Me.Command.CommandText = "DECLARE @BANHESKOD VARCHAR(50) SET @BANHESKOD=@PRMKOD " & vbCrLf &
"DELETE FROM " & Islemler.SirketName & "..BANKHESMIZDEGER WHERE BANHESKOD=@BANHESKOD INSERT INTO " & Islemler.SirketName & "..BANKHESMIZDEGER " & vbCrLf &
"SELECT BANKAHAR.BANHARHESKOD, Year([BANHARTAR]) AS BANHESYIL, Month([BANHARTAR]) AS BANHESAY,1 AS BANHESRAKTIP,'' AS BANHESDOVKOD, " &
"Sum(CASE WHEN [BANKAHAR].[BANHARGCFLAG]=1 THEN [BANKAHAR].[BANHARTUTAR] ELSE 0 END) AS BANHESBORC, " &
"Sum(CASE WHEN [BANKAHAR].[BANHARGCFLAG]=2 THEN [BANKAHAR].[BANHARTUTAR] ELSE 0 end)  AS BANHESALACAK, BANKAHAR.BANHARISTIPNO AS BANHESILTIP" & vbCrLf &
"FROM " & Islemler.SirketName & "..BANKAHAR WITH(NOLOCK) GROUP BY BANKAHAR.BANHARHESKOD, Year([BANHARTAR]), Month([BANHARTAR]), BANKAHAR.BANHARISTIPNO " &
"HAVING (((BANKAHAR.BANHARHESKOD)=@BANHESKOD) AND ((Sum([BANHARTUTAR]))>0)) " &
"UNION ALL " & vbCrLf &
"SELECT BANKAHAR.BANHARHESKOD, Year([BANHARTAR]) AS BANHESYIL, Month([BANHARTAR]) AS BANHESAY,2 AS BANHESRAKTIP,BANHARDOVKOD AS BANHESDOVKOD, " &
"Sum(CASE WHEN [BANKAHAR].[BANHARGCFLAG]=1 THEN [BANKAHAR].BANHARDOVTUTAR ELSE 0 END) AS BANHESBORC, " &
"Sum(CASE WHEN [BANKAHAR].[BANHARGCFLAG]=2 THEN [BANKAHAR].BANHARDOVTUTAR ELSE 0 END )  AS BANHESALACAK, BANKAHAR.BANHARISTIPNO AS BANHESILTIP" & vbCrLf &
"FROM " & Islemler.SirketName & "..BANKAHAR WITH(NOLOCK) GROUP BY BANKAHAR.BANHARHESKOD, Year([BANHARTAR]), Month([BANHARTAR]), BANKAHAR.BANHARISTIPNO,BANKAHAR.BANHARDOVKOD " &
"HAVING (((BANKAHAR.BANHARHESKOD)=@BANHESKOD) AND ((Sum(BANHARDOVTUTAR))>0)) " &
"UNION ALL" & vbCrLf &
"SELECT BANKAHAR.BANHARHESKOD, Year([BANHARTAR]) AS BANHESYIL, Month([BANHARTAR]) AS BANHESAY,3 AS BANHESRAKTIP,'' AS BANHESDOVKOD, " &
"Sum(CASE WHEN [BANKAHAR].[BANHARGCFLAG]=1 THEN 1 ELSE 0 END) AS BANHESBORC, " &
"Sum(CASE WHEN [BANKAHAR].[BANHARGCFLAG]=2 THEN 1 ELSE 0 END)  AS BANHESALACAK, BANKAHAR.BANHARISTIPNO AS BANHESILTIP" & vbCrLf &
"FROM " & Islemler.SirketName & "..BANKAHAR WITH(NOLOCK) GROUP BY BANKAHAR.BANHARHESKOD, Year([BANHARTAR]), Month([BANHARTAR]), BANKAHAR.BANHARISTIPNO " &
"HAVING (((BANKAHAR.BANHARHESKOD)=@BANHESKOD) AND ((Sum([BANHARTUTAR]))>0)) " &
"ORDER BY Month([BANHARTAR]),BANHESRAKTIP " &
"UPDATE " & Islemler.SirketName & "..BANKHESAP SET BANHESBORCTOP=0,BANHESALACAKTOP=0,BANHESBAKIYE=0 WHERE BANHESKOD=@BANHESKOD" & vbCrLf &
"update " & Islemler.SirketName & "..BANKHESAP  set BANHESBORCTOP=ISNULL(HAREKET.BORC,0),BANHESALACAKTOP=ISNULL(HAREKET.ALACAK,0),BANHESBAKIYE=ISNULL(HAREKET.BAKIYE,0) FROM " & Islemler.SirketName & "..BANKHESAP INNER JOIN (SELECT BANHESKOD,SUM(BANHESBORC)AS BORC,SUM(BANHESALACAK) AS ALACAK,SUM(BANHESBORC)-SUM(BANHESALACAK) AS BAKIYE FROM " & Islemler.SirketName & "..BANKHESMIZDEGER where 1 = 1" & vbCrLf &
" AND BANHESKOD =@BANHESKOD AND BANHESRAKTIP ='1' GROUP BY BANHESKOD) HAREKET ON BANKHESAP.BANHESKOD=HAREKET.BANHESKOD WHERE BANKHESAP.BANHESKOD=@BANHESKOD"
                ' Kod is copied into the VARCHAR(50) @BANHESKOD. The DELETE, the INSERT and both
                ' UPDATEs use that variable, so one value scopes the whole batch.
                ExecuteWithValue("@PRMKOD", Kod)
            Catch ex As System.Exception

                ' A bare Throw passes the exception on with its original stack trace.
                Throw
            End Try
        End Sub

    End Class
End Namespace
