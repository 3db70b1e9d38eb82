Imports System.Data.SqlClient

''' <summary>
''' A fresh company, master and human-resources database on the SQL Server stand-in, with the
''' schema scripts loaded, and Islemler set as a calling program sets it. The stand-in's address
''' comes from OBREDEX_SQL (the test command starts the stand-in and sets it).
''' </summary>
Public Class Veritabani
    Implements IDisposable

    Public Shared ReadOnly Property Sunucu As String = If(Environment.GetEnvironmentVariable("OBREDEX_SQL"), "Data Source=127.0.0.1,14330;User ID=sa;Password=sa")

    Public ReadOnly Sirket As String
    Public ReadOnly Master As String
    Public ReadOnly IK As String
    Public ReadOnly Command As SqlCommand

    Public Sub New()
        TurkceKultur()
        Dim ek = Guid.NewGuid().ToString("N").Substring(0, 10)
        Sirket = "SIRKET" & ek
        Master = "MASTER" & ek
        IK = "IK" & ek
        For Each db In {Sirket, Master, IK}
            Calistir("master", "CREATE DATABASE " & db)
        Next
        Betik(Sirket, "stubs/SqlServer/eta/sirket.sql")
        Betik(Sirket, "src/Sql/sirket.sql")
        Betik(Sirket, "src/Sql/STOKMALIYETGETIR.sql")
        Betik(Sirket, "src/Sql/TRECETEIZLE.sql")
        Betik(Master, "stubs/SqlServer/eta/master.sql")
        Betik(Master, "src/Sql/master.sql")
        Betik(IK, "src/Sql/ik.sql")
        Command = New SqlCommand With {.Connection = New SqlConnection(Sunucu & ";Initial Catalog=" & Sirket)}
        Command.Connection.Open()
        Islemler.Command = Command
        Islemler.SirketName = Sirket
        Islemler.MasterName = Master
        Islemler.IKName = IK
        Islemler.KulKod = "TEST"
        Islemler.KulAdi = "Test Kullanıcı"
        Islemler.ApplicationName = "Obredex Test"
        Islemler.KulInfo.KULADMIN = 0
        Islemler.KulInfo.KULYONETICI = 0
    End Sub

    ''' <summary>Runs a schema script's batches (split on GO lines) in the database.</summary>
    Public Shared Sub Betik(db As String, dosya As String)
        Dim yol = System.IO.Path.Combine(KokKlasor(), dosya)
        If Not System.IO.File.Exists(yol) Then Return
        For Each parca In Text.RegularExpressions.Regex.Split(System.IO.File.ReadAllText(yol), "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
            If parca.Trim() <> "" Then Calistir(db, parca)
        Next
    End Sub

    Public Shared Sub Calistir(db As String, sql As String)
        Using baglanti As New SqlConnection(Sunucu & ";Initial Catalog=" & db)
            baglanti.Open()
            Using k As New SqlCommand(sql, baglanti)
                k.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Runs SQL in the company database; "@0", "@1" ... take the values given.</summary>
    Public Sub Yaz(sql As String, ParamArray degerler As Object())
        Using k As New SqlCommand(sql, Command.Connection)
            For i = 0 To degerler.Length - 1
                k.Parameters.AddWithValue("@" & i, If(degerler(i), DBNull.Value))
            Next
            k.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Inserts rows into a table of the company database: the values fill the columns row after row.</summary>
    Public Sub Ekle(tablo As String, kolonlar As String, ParamArray degerler As Object())
        Dim n = kolonlar.Split(","c).Length
        For i = 0 To degerler.Length - 1 Step n
            Yaz($"INSERT INTO {tablo}({kolonlar}) VALUES ({String.Join(",", Enumerable.Range(0, n).Select(Function(k) "@" & k))})", degerler.Skip(i).Take(n).ToArray())
        Next
    End Sub

    Public Function Oku(sql As String, ParamArray degerler As Object()) As DataTable
        Using k As New SqlCommand(sql, Command.Connection)
            For i = 0 To degerler.Length - 1
                k.Parameters.AddWithValue("@" & i, If(degerler(i), DBNull.Value))
            Next
            Dim t As New DataTable
            Call New SqlDataAdapter(k).Fill(t)
            Return t
        End Using
    End Function

    Public Function Deger(sql As String, ParamArray degerler As Object()) As Object
        Dim t = Oku(sql, degerler)
        Return If(t.Rows.Count = 0, Nothing, t.Rows(0)(0))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Command.Connection.Close()
    End Sub

End Class
