Imports ElleVel
Imports ElleVel.Obredex

''' <summary>
''' A calling program's part, in short: it opens a SqlCommand on the company database, sets the
''' shared state in Islemler and runs a few of the library's jobs, printing what they return.
''' Usage: Ornek.exe "connection string of the server" [company database] [master database]
''' </summary>
Module Program

    Sub Main(args As String())
        Dim sunucu = If(args.Length > 0, args(0), "Data Source=127.0.0.1,14330;User ID=sa;Password=sa")
        Dim sirket = If(args.Length > 1, args(1), "ORNEKSIRKET")
        Dim master = If(args.Length > 2, args(2), "ORNEKMASTER")
        Kur(sunucu, sirket, master)

        Dim komut As New SqlCommand With {.Connection = New SqlConnection(sunucu & ";Initial Catalog=" & sirket)}
        komut.Connection.Open()
        Islemler.Command = komut
        Islemler.SirketName = sirket
        Islemler.MasterName = master
        Islemler.KulKod = "ORNEK"
        Islemler.SirketKodu = "01"

        Console.WriteLine("Fatura evrak no: " & Data.Eta.Genel.GetEtaEvrakNo(Enums.Moduller.Fatura, 1, komut))
        Console.WriteLine("Sonraki evrak no: " & Data.Eta.Genel.GetEtaEvrakNo(Enums.Moduller.Fatura, 1, komut))
        Console.WriteLine("Stok fiş ref no: " & Data.Eta.Genel.GetEtaRefNo(Enums.Moduller.Stok, komut))

        Dim kontrol As New Yetki.Controls(5, komut, master)
        Console.WriteLine("Yeni sipariş yetkisi: " & kontrol.Siparis(Yetki.Siparis.YeniSiparis, False))
        Console.WriteLine("Sipariş silme yetkisi: " & kontrol.Siparis(Yetki.Siparis.SiparisSil, False))
    End Sub

    ''' <summary>Creates the example's databases on the (fresh) server: the schema scripts and a few rows.</summary>
    Private Sub Kur(sunucu As String, sirket As String, master As String)
        Dim klasor = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sql")
        For Each adim In {({sirket, "sirket.sql"}), ({master, "master.sql"})}
            Calistir(sunucu, "master", "CREATE DATABASE " & adim(0))
            For Each dosya In System.IO.Directory.GetFiles(klasor, adim(1), System.IO.SearchOption.AllDirectories)
                Calistir(sunucu, adim(0), System.IO.File.ReadAllText(dosya))
            Next
        Next
        Calistir(sunucu, sirket, System.IO.File.ReadAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ornek-veri.sql")).Replace("$(MASTER)", master))
    End Sub

    ''' <summary>Runs a script's batches (split on GO lines) in the given database.</summary>
    Private Sub Calistir(sunucu As String, veritabani As String, betik As String)
        Using baglanti As New SqlConnection(sunucu & ";Initial Catalog=" & veritabani)
            baglanti.Open()
            For Each parca In Text.RegularExpressions.Regex.Split(betik, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
                If parca.Trim() = "" Then Continue For
                Using k As New SqlCommand(parca, baglanti)
                    k.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

End Module
