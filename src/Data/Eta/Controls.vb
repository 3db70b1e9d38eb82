Imports System.Data.SqlClient

Namespace Data.Eta

    ''' <summary>
    ''' Checks typed codes against the company's card tables. Every method reuses the one SqlCommand
    ''' given to the constructor, clearing its parameters and replacing its text, so calls on one
    ''' instance must not overlap.
    ''' </summary>
    Public Class Controls

#Region "Control - Değişkenler"


        ''' <summary>
        ''' Command Access Yapar !
        ''' </summary>
        ''' <remarks></remarks>
        Dim Command As SqlClient.SqlCommand

        Dim Msg As New Obredex.Editors.Messages

#End Region

        ''' <summary>
        ''' Sistem Bağlantısı İçin Bir SQL Command Oluştucaz !
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal _command As SqlClient.SqlCommand)
            ' The command is kept, not copied. Its connection stays open for the life of this
            ' object and is shared with the caller.
            Command = _command
            If Command.Connection.ConnectionString = "" Then Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")

            ' Open is called only when the state is not already Open, so a connection the caller
            ' has opened is reused.
            If Command.Connection.State = ConnectionState.Open Then

            Else
                Command.Connection.Open()
            End If

            Dim cns As New Connections
            cns.Open(Command)
        End Sub

#Region "Control Eta Fonksiyonlar "

#Region "Control - Evrak No Operations"

        ''' <summary>
        ''' Stok Kartı Alış
        ''' </summary>
        ''' <param name="Kod">Stok Kartı Kodu</param>
        ''' <returns>Eğer Stok Kodu Çalışamaz Olarak İşaretlenbmişse FALSE Dönder.Arama Sonucunda Bulunurnasa False Yoksa True Dönder</returns>
        ''' <remarks></remarks>
        Public Function Stok(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False
                Command.Parameters.Clear()
                ' Nothing is sent as an empty string, so the parameter always carries a value.
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT top 1 * FROM " & Islemler.SirketName & "..STKKART WIH(NOLOCK) WHERE STKKOD=@Kod"
                Dim oku As SqlClient.SqlDataReader
                oku = Command.ExecuteReader
                If oku.Read Then
                    Result = True
                    Dim STKCALFLAGText As String = oku("STKCALFLAG").ToString
                    ' The reader is closed before any dialog is shown. This frees the shared
                    ' connection while the user answers.
                    oku.Close()
                    Dim STKCALFLAG As Enums.Eta.CalFlag = CInt(STKCALFLAGText)

                    ' Result is already True here, so Acik and any flag value outside these three
                    ' cases accept the card.
                    Select Case STKCALFLAG
                        Case Enums.Eta.CalFlag.Kapali
                            Msg.Mesaj(Kod & " Kodlu Stok Kartı Çalışma Durumu Kapalı Olarak İşaretlenmiş ...", True)
                            Result = False

                        Case Enums.Eta.CalFlag.Acik

                        Case Enums.Eta.CalFlag.Sor
                            If Msg.Sor(Kod & " Kodlu Stok Kartı İzne Bağlı Olarak Çalışmaktadır.", True) = Windows.Forms.DialogResult.OK Then
                                Result = True
                            Else
                                Result = False
                            End If
                    End Select
                Else

                    oku.Close()
                    Result = False
                    Msg.Mesaj(Kod & " Kodlu Stok Kartı Tabloda Bulunamadı ...", True)
                End If
                Return Result
            Catch ex As Exception
                Throw ex

            End Try
        End Function

        Public Function StokGrup(ByVal GrupKodu As String) As Boolean
            Try

                Dim Result As Boolean = False
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@GrupKodu", If(GrupKodu, ""))
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..STKGRUP WIH(NOLOCK) WHERE STKGRPKOD=@GrupKodu"

                ' Existence checks accept only a count of exactly 1. No match gives False, and so
                ' do two or more rows with the same code.
                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = True
                Else
                    Result = False
                End If

                Return Result

            Catch ex As Exception
                Throw

            End Try
        End Function

        ''' <summary> 
        ''' Hizmet Kodu Girilmesini Sağlar
        ''' </summary>
        ''' <param name="Kod">Hizmet Kodu</param>
        ''' <returns>Girilen Kodun Var Olup Olmadığına Göre Boolean Dönderir.Varsa True Yada False </returns>
        ''' <remarks></remarks>
        Public Function Hizmet(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..HIZMET WIH(NOLOCK) WHERE HIZKOD=@Kod"

                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = True
                Else
                    Result = False
                End If

                Return Result

            Catch ex As Exception
                Throw

            End Try
        End Function

        ''' <summary> 
        ''' Girilen Kodu Depo Kartları İçerisinde Arar
        ''' </summary>
        ''' <param name="Kod">Depo Kodu</param>
        ''' <returns>Girilen Kodun Var Olup Olmadığına Göre Boolean Dönderir.Varsa True Yada False </returns>
        ''' <remarks></remarks>
        Public Function Depo(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                ' Unlike the other lookups, this compares under a binary collation. Case must
                ' match exactly, so "d1" does not find "D1".
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..DEPO WIH(NOLOCK) WHERE DEPKOD=@Kod COLLATE Turkish_BIN;"

                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = True
                Else
                    Result = False
                End If

                Return Result

            Catch ex As Exception
                Throw

            End Try
        End Function

        Public Function Parti(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..PARTI WIH(NOLOCK) WHERE PARTIKOD=@Kod"

                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = True
                Else
                    Result = False
                End If

                Return Result

            Catch ex As Exception
                Throw

            End Try
        End Function

        ''' <summary>
        ''' Cari Kartı Arar Bulur Uygun Olup Olmadığı duruma bakar FALSE yada TRUE  olarak bir işleme yaptırır.
        ''' Sor Klozunda Ya da KaraListe Durumunda ise TRUE ya da FALSE dönderir 0 dan bahsetmez. veri geldiği için işleme 
        ''' kaldığı yerden devam eder.
        ''' </summary>
        ''' <param name="kod">Kartları Arar Bulur Uygun Olup Olmadığı duruma bakar FALSE yada TRUE  olarak bir işleme yaptırır.</param>
        ''' <returns>Cari Kart Kullanılabilir İse True Aksi Takdirde False Dönderir.</returns>
        ''' <remarks></remarks>
        Public Function Cari(ByVal kod As String) As Boolean
            Try
                Dim Result As Boolean = False
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(kod, ""))
                Command.CommandText = "SELECT top 1 *  FROM " & Islemler.SirketName & "..CARKART WIH(NOLOCK) WHERE CARKOD=@Kod"
                Dim oku As SqlClient.SqlDataReader
                oku = Command.ExecuteReader
                If oku.Read Then

                    ' Flags are read as text and converted to Integer.
                    Dim CarCalFlagText As String = oku("CARCALFLAG").ToString.Trim
                    Dim CarKaraListeFlagText As String = oku("CARKARALISTEFLAG").ToString.Trim
                    Dim CarUyari As String = oku("CARUYARI").ToString.Trim
                    oku.Close()
                    Dim CarCalFlag As Integer = CarCalFlagText
                    Dim CarKaraListeFlag As Integer = CarKaraListeFlagText

                    ' A flag outside 0, 1 and 2 leaves Result False and shows no message.
                    Select Case CarCalFlag
                        Case 0
                            Msg.Mesaj("Seçmiş Olduğunuz Cari Çalışma Durumu Kapalı ...", True)
                            Result = False
                        Case 1
                            Result = True

                        Case 2
                            If (Msg.Sor("Seçmiş Olduğunuz Cari İzine Bağlı Çalışmaktadır." & vbCrLf & "Yinede Cariyi Seçmek İstediğinizden Emin Misiniz ...", True)) = Windows.Forms.DialogResult.OK Then
                                Result = True
                            Else
                                Result = False
                            End If
                    End Select

                    ' The blacklist prompt runs after the working-state check and its answer
                    ' replaces that result. A closed card that is also blacklisted is accepted if
                    ' the user confirms.
                    If CarKaraListeFlag = 1 Then
                        If (Msg.Sor("Seçmiş Olduğunuz Cari Kara Liste Olarak İşaretlenmiş." & vbCrLf & "Yinede Cariyi" &
                                    " Seçmek İstediğinizden Emin Misiniz ... ", True)) = Windows.Forms.DialogResult.OK Then

                            Result = True
                        Else
                            Result = False
                        End If
                    End If

                    ' The card's warning text is shown whenever it is not blank, whether or not
                    ' the card was accepted.
                    If CarUyari <> "" Then
                        Msg.Mesaj(CarUyari, False)

                    End If

                    oku.Close()

                Else
                    oku.Close()
                    Msg.Mesaj("Cari Kart Bulunamadı ...", True)
                    Result = False

                End If
                Return Result
            Catch ex As Exception
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Checks that a prospect card exists in SATKART.
        ''' </summary>
        Public Function Potansiyel(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..SATKART WIH(NOLOCK) WHERE SATKOD=@Kod"

                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = True
                Else
                    Result = False
                End If

                Return Result

            Catch ex As Exception
                Throw

            End Try
        End Function


        ''' <summary>
        ''' Returns False only when exactly one prospect card has this code and an empty
        ''' SATOZELKARTNO. It returns True in every other case, including when no card with this
        ''' code exists.
        ''' </summary>
        Public Function NitelikliMi(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..SATKART WIH(NOLOCK) WHERE SATKOD=@Kod and SATOZELKARTNO=''"

                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = False
                Else
                    Result = True
                End If

                Return Result

            Catch ex As Exception
                Throw

            End Try
        End Function


        ''' <summary> 
        ''' Girilen Kodun Muhasebe kartları içerisinde var olup olmadığına bakar, eğer var ise
        ''' alt seviyesi olup olmadığını kontrol eder. Alt seviyesi yok ise kabul edilir, var ise kabul edilmez.
        ''' </summary>
        ''' <param name="Kod">Muhasebe Hesap Kodu</param>
        ''' <returns>Eğer Muhasebe Kodu Var İse ve Alt Seviyesi Yok İse True Aksi Takdirde False Dönder.</returns>
        ''' <remarks></remarks>
        Public Function Muhasebe(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT TOP 1 MUHCALFLAG,MUHKOD FROM " & Islemler.SirketName & "..MUHHESAP WIH(NOLOCK) WHERE MUHKOD=@Kod"

                Dim oku As SqlClient.SqlDataReader = Command.ExecuteReader
                If oku.Read Then

                    Dim MUHCALFLAGText As String = oku("MUHCALFLAG").ToString.Trim


                    ' The first reader must be closed before the second ExecuteReader on the same
                    ' connection.
                    oku.Close()
                    Dim MUHCALFLAG As Integer = MUHCALFLAGText

                    Result = True


                    If Result = True Then

                        ' @Kod is still bound because parameters were not cleared. A sub-account
                        ' is any code that starts with this code followed by a space. For example,
                        ' "120" finds "120 01", but "1200" does not count.
                        Command.CommandText = "select * from " & Islemler.SirketName & "..MUHHESAP WHERE MUHKOD LIKE @Kod + ' ' +'%'"
                        oku = Command.ExecuteReader
                        ' Only leaf accounts are accepted. One sub-account row is enough to reject
                        ' the code.
                        If oku.Read Then
                            oku.Close()
                            Msg.Mesaj("Belirtmiş Olduğunuz Muhasebe Hesabı Alt Seviyesi Mevcut ...", True)
                            Result = False

                        Else
                            oku.Close()
                            Result = True

                        End If

                    End If

                Else
                    ' A missing account is rejected without a message, unlike the other card
                    ' lookups.
                    oku.Close()
                    Result = False
                End If

                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary> 
        ''' Girilen Kodun Kasa Kartlı var olup olmadığına bakar eğer var ise True yoksa False Döndürür
        ''' </summary>
        ''' <param name="Kod">Girilen Kodun Kasa Kartlı var olup olmadığına bakar eğer var ise True yoksa False Döndürür</param>
        ''' <returns>Eğer Kasa Kodu Var İse True Yok ise False Dönder.</returns>
        ''' <remarks></remarks>
        Public Function Kasa(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..KASAKART WIH(NOLOCK) WHERE KASKOD=@Kod"

                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = True
                Else
                    Result = False
                End If

                Return Result

            Catch ex As Exception
                Throw

            End Try
        End Function

        ''' <summary>
        ''' Kasa Kartı Çalışma Günü İle Bugünü Karşılaştırır Doğru Gün Gün Bir Belge Gün Girişi Yapıldıysa True Aksi Takdirde False Dönderir.
        ''' </summary>
        ''' <param name="Kont">Kasa Kartı Çalışma Tipi Mesela Her Gün Çalışılacaksa 1 Diğer Kontrtol Durumları İçin de 2,3,4 </param>
        ''' <param name="Tarih">Kasanın Geriye Dönük Çalışma Tarihi Alınır</param>
        ''' <returns>Kasa Kartı Çalışma Günlerini Kontrol Eder </returns>
        ''' <remarks></remarks>
        Public Function KasaCalisma(ByVal Kont As Integer, ByVal Tarih As Date) As Boolean
            Try
                Dim Msg As New Obredex.Editors.Messages
                ' Kont 1 compares the full calendar date, formatted as yyyyMMdd, so the time of
                ' day is ignored.
                If Kont = 1 And Now.ToString("yyyyMMdd") <> Tarih.ToString("yyyyMMdd") Then
                    Msg.Mesaj("Seçmiş Olduğunuz Kasa Kartı " & vbCrLf & "Çalışılan Günde Değil ...", True)
                    Return False
                End If
                ' Kont 3 compares the month and the year.
                If Kont = 3 And (DateAndTime.Month(Now) <> DateAndTime.Month(Tarih) Or DateAndTime.Year(Now) <> DateAndTime.Year(Tarih)) Then
                    Msg.Mesaj("Seçmiş Olduğunuz Kasa Kartı " & vbCrLf & "Çalışılan Ayda Değil ...", True)
                    Return False
                End If
                ' Kont 4 compares only the year.
                If Kont = 4 And DateAndTime.Year(Now) <> DateAndTime.Year(Tarih) Then
                    Msg.Mesaj("Seçmiş Olduğunuz Kasa Kartı " & vbCrLf & "Çalışılan Yılda Değil ...", True)
                    Return False
                End If
                ' Kont 2 compares the start of the week, using the current culture's first day of
                ' the week.
                If Kont = 2 And HaftaBasi(DateAndTime.Now) <> HaftaBasi(Tarih) Then
                    Msg.Mesaj("Seçmiş Olduğunuz Kasa Kartı " & vbCrLf & "Çalışılan Haftada Değil ...", True)
                    Return False
                End If

                ' A Kont value other than 1 to 4 performs no check and returns True.
                Return True
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Function HaftaBasi(ByVal Gun As Date) As Date
            Dim IlkGun As Integer = CInt(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek)
            Return Gun.Date.AddDays(-((7 + CInt(Gun.DayOfWeek) - IlkGun) Mod 7))
        End Function

        ''' <summary>
        ''' Girilen Kodun Banka Hesapları içerisinde var olup olmadığına ve çalışma durumuna bakar
        ''' </summary>
        ''' <param name="Kod">Girilen Kodun Banka Kartlı içerisinde var olup olmadığına bakar eğer var ise True yoksa False Döndürür</param>
        ''' <returns>Eğer Banka  Kodu Var İse ve Kullanılabilir İse True Aksi Takdirde False Dönder.</returns>
        ''' <remarks></remarks>
        Public Function Banka(ByVal Kod As String) As Boolean
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT TOP 1 *  FROM " & Islemler.SirketName & "..BANKHESAP WIH(NOLOCK)" &
                                      " WHERE BANHESKOD=@Kod"

                Dim oku As SqlClient.SqlDataReader = Command.ExecuteReader()
                If oku.Read Then

                    ' BANHESCALFLAG is converted after the reader is closed. Values other than 0, 1
                    ' and 2 leave Result False with no message.
                    Dim BANHESCALFLAGText As String = oku("BANHESCALFLAG").ToString
                    oku.Close()
                    Dim BANHESCALFLAG As Integer = BANHESCALFLAGText

                    Select Case BANHESCALFLAG
                        Case 0
                            Msg.Mesaj("Seçmiş Olduğunuz Banka Hesabı Çalışma Durumu Kapalı ...", True)
                            Result = False
                        Case 1
                            Result = True
                        Case 2
                            If (Msg.Sor("Seçmiş Olduğunuz Banka Hesabı İzine Bağlı Çalışmaktadır." & vbCrLf &
                                        "Yinede Banka Hesabını Seçmek İstediğinizden Emin Misiniz ...", True)) = Windows.Forms.DialogResult.OK Then

                                Result = True
                            Else
                                Result = False
                            End If
                    End Select

                Else
                    oku.Close()
                    Msg.Mesaj("Banka Hesabı Bulunamadı ...", True)
                    Result = False
                End If

                Return Result
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Satıcı Kartı Varlığına ya Arar Bulur
        ''' </summary>
        ''' <param name="Kod">Girilen Kodun Satıcı Kartlı içerisinde var olup olmadığına bakar eğer var ise True yoksa False Döndürür</param>
        ''' <returns>Eğer Satıcı  Kodu Var İse True Yok ise False Dönder.</returns>
        ''' <remarks></remarks>
        Public Function SaticiKarti(ByVal Kod As String)
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..SATPLSKART WIH(NOLOCK) WHERE SATPLSKOD=@Kod"

                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = True
                Else
                    Result = False
                End If

                Return Result
            Catch ex As Exception
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Checks that a cost-centre card exists in MASRAFMER.
        ''' </summary>
        Public Function MasrafMerkezi(ByVal Kod As String)
            Try

                Dim Result As Boolean = False

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.CommandText = "SELECT count(*) FROM " & Islemler.SirketName & "..MASRAFMER WIH(NOLOCK) WHERE MASMERKOD=@Kod"

                Dim value As Integer = Command.ExecuteScalar.ToString
                If value = 1 Then

                    Result = True
                Else
                    Result = False
                End If

                Return Result
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Decides whether issuing miktar from a warehouse is allowed. It compares miktar with the
        ''' summed DEPSTKBAKIYE for this stock and warehouse. What happens when the balance would go
        ''' negative depends on the GDepoKartBakiyeKontroluOnayFlagi setting.
        ''' </summary>
        Public Function DepoBakiye(ByVal Kod As String, ByVal DepoKodu As String, miktar As Decimal) As Boolean
            Try
                Dim Result As Boolean = False
                Dim MevcutStok As Decimal = 0

                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Kod", If(Kod, ""))
                Command.Parameters.AddWithValue("@DepoKodu", If(DepoKodu, ""))
                Command.CommandText = "select SUM(DEPSTKBAKIYE) from " & Islemler.SirketName & "..DEPSTKKART WITH (NOLOCK)  
                            where 1=1
                              AND DEPSTKSTKKOD =@Kod
                              AND DEPSTKDEPOKOD =@DepoKodu
                            GROUP BY DEPSTKSTKKOD,DEPSTKDEPOKOD"
                ' When no row matches, ExecuteScalar returns Nothing and CDec turns that into 0.
                ' Any positive quantity then counts as exceeding the balance.
                MevcutStok = CDec(Command.ExecuteScalar())
                ' Strictly greater than: a quantity equal to the balance passes. For example, with
                ' a balance of 10, a quantity of 10 returns True at once, while 12 goes to the
                ' setting below.
                If miktar > MevcutStok Then

                    ' A setting value outside these three cases leaves Result False without a
                    ' message.
                    Select Case Params.ParamList.Stok.GDepoKartBakiyeKontroluOnayFlagi

                        Case Params.ParamList.Stok.GDepoKartBakiyeKontroluOnayFlagEnum.Engelle
                            Msg.Mesaj("Depo Bakiyesi Sıfırın Altına Düşüyor Fiş Kayıt Edilemez ...", True)
                            Result = False
                        Case Params.ParamList.Stok.GDepoKartBakiyeKontroluOnayFlagEnum.OnaysizGecis
                            Result = True
                        Case Params.ParamList.Stok.GDepoKartBakiyeKontroluOnayFlagEnum.Sor
                            ' The prompt shows the stock code, the current balance and the
                            ' requested quantity so the user can judge the shortfall.
                            If Msg.Sor("Stok Bakiyesi Sıfırın Altına Düşüyor, Emin Misiniz ..." & vbCrLf &
                                       "Stok Kodu : " & Kod & vbCrLf &
                                       "Bakiye : " & MevcutStok & vbCrLf &
                                       "Fiş Miktarı : " & miktar & "", False) = Windows.Forms.DialogResult.OK Then
                                Result = True
                            Else
                                Result = False
                            End If
                    End Select
                Else
                    Result = True
                End If

                Return Result
            Catch ex As Exception
                Throw ex

            End Try
        End Function

#End Region

#End Region

    End Class

End Namespace
