' Provides material and quantity calculations: plate weight from dimensions and density, area and
' volume products, conversion of a stock quantity between units using factors read from the stock
' card table, and Turkish identity number validation. Each calculation checks its inputs first and
' raises an exception with a Turkish message on the first bad value. MiktarConvert reads the
' conversion factors through the caller's SqlCommand and passes them to MiktarHesap, which does
' the arithmetic. The other methods stand alone and read no shared state.
Imports ElleVel.Obredex.Data
Imports ElleVel.Obredex.Data.Eta
Imports ElleVel.Obredex.Editors.Messages

Namespace Calculate
Public Class Hesapla

    Dim Command As SqlClient.SqlCommand
    Dim MasterName, KulKod As String
    Dim Msg As New Obredex.Editors.Messages
    Dim General As Genel
    Dim Con As New Convert

#Region "Master"
    Sub New()

    End Sub


#End Region

#Region "Hesaplama"


    ''' <summary>
    ''' Every dimension and the density must be strictly positive; zero is rejected here, although
    ''' the other calculations accept it. The product is divided by 1,000,000 to scale the units: En
    ''' 1000, Boy 2000, Kalinlik 5 and OzKutle 7.85 give 10,000,000 × 7.85 / 1,000,000 = 78.5.
    ''' </summary>
    Public Function BrutAgirlik(ByVal En As Decimal, ByVal Boy As Decimal, ByVal Kalinlik As Decimal, ByVal OzKutle As Decimal) As Decimal
        Try
            If En <= 0 Then Throw New Exception("Geçersiz En Girişi...")
            If Boy <= 0 Then Throw New Exception("Geçersiz Boy Girişi...")
            If Kalinlik <= 0 Then Throw New Exception("Geçersiz Kalınlık Girişi..")
            If OzKutle <= 0 Then Throw New Exception("Geçersiz Özkütle Girişi...")

            Return En * Boy * Kalinlik * OzKutle / 1000000
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike BrutAgirlik, zero passes the checks and only negative values are rejected, so any
    ''' zero input yields 0. The result is the plain product of the three inputs divided by
    ''' 1,000,000.
    ''' </summary>
    Public Function DoluDemir(ByVal MilCap As Decimal, ByVal MilUzunluk As Decimal, ByVal OzKutle As Decimal) As Decimal
        Try
            If MilCap < 0 Then Throw New Exception("Geçersiz Çap Girişi...")
            If MilUzunluk < 0 Then Throw New Exception("Geçersiz Uzunluk Girişi...")
            If OzKutle < 0 Then Throw New Exception("Geçersiz Özkütle Girişi...")

            Return MilCap * MilUzunluk * OzKutle / 1000000
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' This overload is chosen when the first argument is a String. Each value must not be
    ''' negative, and the string is compared as a number, so non-numeric text raises an exception.
    ''' </summary>
    Public Function Boru(ByVal DisCap As String, ByVal IcCap As Decimal, ByVal Uzunluk As Decimal, ByVal OzKutle As Decimal) As Decimal
        Try
            If DisCap < 0 Then Throw New Exception("Geçersiz Dış Çap Girişi...")
            If IcCap < 0 Then Throw New Exception("Geçersiz İç Çap Girişi...")
            If Uzunluk < 0 Then Throw New Exception("Geçersiz Uzunluk Girişi...")
            If OzKutle < 0 Then Throw New Exception("Geçersiz Öz Kütle Girişi...")

            Return IcCap
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' This overload takes the wall thickness instead of the inner diameter and applies the same
    ''' non-negative checks to all four inputs.
    ''' </summary>
    Public Function Boru(ByVal DisCap As Decimal, ByVal EtKalinlik As Decimal, ByVal Uzunluk As Decimal, ByVal OzKutle As Decimal) As Decimal
        Try
            If DisCap < 0 Then Throw New Exception("Geçersiz Dış Çap Girişi...")
            If EtKalinlik < 0 Then Throw New Exception("Geçersiz Et Kalınlığı Girişi...")
            If Uzunluk < 0 Then Throw New Exception("Geçersiz Uzunluk Girişi...")
            If OzKutle < 0 Then Throw New Exception("Geçersiz Öz Kütle Girişi...")

            Return EtKalinlik
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Zero is allowed and only negative sides are rejected. No unit scaling is applied, so En 2.5
    ''' and Boy 4 give 10.
    ''' </summary>
    Public Function YuzeyAlani(ByVal En As Decimal, ByVal Boy As Decimal) As Decimal
        Try
            If En < 0 Then Throw New Exception("Geçersiz En Girişi...")
            If Boy < 0 Then Throw New Exception("Geçersiz Boy Girişi...")

            Return En * Boy
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Uses the same non-negative rule as YuzeyAlani, extended to a third dimension and again
    ''' without scaling: 2 × 3 × 4 gives 24.
    ''' </summary>
    Public Function HacimAlani(ByVal En As Decimal, ByVal Boy As Decimal, ByVal Yukseklik As Decimal) As Decimal
        Try

            If En < 0 Then Throw New Exception("Geçersiz En Girişi...")
            If Boy < 0 Then Throw New Exception("Geçersiz Boy Girişi...")
            If Yukseklik < 0 Then Throw New Exception("Geçersiz Yükseklik Girişi...")

            Return En * Boy * Yukseklik

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Converts a quantity between the primary unit and the second unit of one stock item. The
    ''' caller supplies the command and owns its connection: it is opened here when closed but is
    ''' not closed afterwards, so it stays open for further commands. Only MiktarType.Miktar and
    ''' MiktarType.Miktar2 are handled; for any other type, every field of the returned Miktars is
    ''' 0.
    ''' </summary>
    Public Function MiktarConvert(ByVal MiktarTipi As MiktarType, ByVal Miktar As Decimal, ByVal StkKod As String, ByVal Cmd As SqlClient.SqlCommand) As Miktars
        Try
            Dim Blm2Car, Blm2Bol, Blm3Car, Blm3Bol, Blm4Car, Blm4Bol, Blm5Car, Blm5Bol As Decimal
            Blm2Car = 0
            Blm2Bol = 0
            Blm3Car = 0
            Blm3Bol = 0
            Blm4Car = 0
            Blm4Bol = 0
            Blm5Car = 0
            Blm5Bol = 0

            ' An empty connection string is reported with its own message instead of failing
            ' inside Open.
            If Cmd.Connection.ConnectionString = "" Then Throw New Exception("Connection String Özelliği Başlatılmamış ...")
            If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()

            ' The database name comes from Islemler.SirketName and is joined into the query text.
            ' The stock code goes in as a parameter, with Nothing sent as an empty string.
            Cmd.CommandText = "SELECT TOP 1 * FROM " & Islemler.SirketName & "..STKKART WITH(NOLOCK) WHERE STKKOD=@StkKod"
            ' The same command object can arrive here again, so any leftover @StkKod is removed
            ' first and the parameter is never added twice.
            If Cmd.Parameters.Contains("@StkKod") Then Cmd.Parameters.RemoveAt("@StkKod")
            Cmd.Parameters.AddWithValue("@StkKod", If(StkKod, ""))

            Dim rdr As SqlClient.SqlDataReader = Cmd.ExecuteReader
            ' The query has already run, so the parameter is dropped at once and the command goes
            ' back to the caller without it.
            Cmd.Parameters.RemoveAt("@StkKod")
            ' The reader is closed on both paths so the connection can run the next command; when
            ' no row matches the stock code, an exception follows the close.
            If rdr.Read = True Then
                ' Only the second to fifth unit factors are read. A NULL column turns into an
                ' empty string, which CDec rejects with an exception.
                Blm2Car = CDec(rdr("STKBRM2CAR").ToString)
                Blm2Bol = CDec(rdr("STKBRM2BOL").ToString)
                Blm3Car = CDec(rdr("STKBRM3CAR").ToString)
                Blm3Bol = CDec(rdr("STKBRM3BOL").ToString)
                Blm4Car = CDec(rdr("STKBRM4CAR").ToString)
                Blm4Bol = CDec(rdr("STKBRM4BOL").ToString)
                Blm5Car = CDec(rdr("STKBRM5CAR").ToString)
                Blm5Bol = CDec(rdr("STKBRM5BOL").ToString)
                rdr.Close()
            Else
                rdr.Close()
                Throw New Exception("Belirtmiş Olduğunuz Ürün Tabloda Bulunamadı ...")
            End If

            Dim Miktars As New Miktars

            ' The factors are passed in opposite order for the two directions, so the conversions
            ' undo each other. With STKBRM2CAR 0 and STKBRM2BOL 12, a Miktar of 5 gives Miktar2 =
            ' 5 × 12 = 60, and a Miktar2 of 60 gives Miktar = 60 / 12 = 5.
            Select Case MiktarTipi
                Case MiktarType.Miktar
                    Miktars.Miktar = Miktar
                    Miktars.Miktar2 = MiktarHesap(Blm2Car, Blm2Bol, Miktar)
                Case MiktarType.Miktar2
                    Miktars.Miktar = MiktarHesap(Blm2Bol, Blm2Car, Miktar)
                    Miktars.Miktar2 = Miktar
            End Select

            Return Miktars

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Holds one quantity in up to five units; fields that MiktarConvert does not fill stay 0.
    ''' </summary>
    Class Miktars
        Public Property Miktar As Decimal = 0
        Public Property Miktar2 As Decimal = 0
        Public Property Miktar3 As Decimal = 0
        Public Property Miktar4 As Decimal = 0
        Public Property Miktar5 As Decimal = 0
    End Class

    ''' <summary>
    ''' Tells MiktarConvert which unit the incoming quantity is expressed in.
    ''' </summary>
    Enum MiktarType
        Miktar
        Miktar2
        Miktar3
        Miktar4
        Miktar5
    End Enum

    ''' <summary>
    ''' A zero factor is treated as absent, so no branch divides by zero. Both zero gives 0; a zero
    ''' Carpan multiplies by Bolen; a zero Bolen divides by Carpan; otherwise the result is Miktar ×
    ''' Bolen / Carpan, so Carpan 4, Bolen 2 and Miktar 10 give 5.
    ''' </summary>
    Public Function MiktarHesap(ByVal Carpan As Decimal, ByVal Bolen As Decimal, ByVal Miktar As Decimal) As Decimal
        Try
            Dim FMiktar As Decimal = 0
            If Carpan = 0 And Bolen = 0 Then
                FMiktar = 0
            ElseIf Carpan = 0 And Bolen <> 0 Then
                FMiktar = Miktar * Bolen
            ElseIf Carpan <> 0 And Bolen = 0 Then
                FMiktar = Miktar / Carpan
            ElseIf Carpan <> 0 And Bolen <> 0 Then
                FMiktar = Miktar * Bolen / Carpan
            End If
            Return FMiktar
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Validates an 11-digit Turkish identity number against its two check digits. When TcVatandasi
    ''' is False, no check is made and True is returned. Each character goes through CInt, so a
    ''' non-digit raises an exception instead of returning False, and a Nothing number fails on
    ''' Length.
    ''' </summary>
    Public Function TcKontrol(_Tc As String, TcVatandasi As Boolean) As Boolean
        Try
            Dim F As Boolean = True
            If TcVatandasi = True Then
                Dim chars() As Char
                Dim ilk10BirlerToplami As Integer = 0
                Dim ilk9ModTen As Integer = 0
                Dim ilk9MinusIlkHane As Integer = 0
                Dim ilk10DanOnEkle As Integer = 0
                Dim modTen As Integer = 0

                ' The length test comes first so that the fixed indexes 0 to 10 below stay inside
                ' the array.
                If _Tc.Length <> 11 Then
                    F = False : Return F
                End If
                'Basamak Kontrolu Yapılsın..
                If _Tc = "11111111111" Then F = True : Return F
                chars = _Tc.ToCharArray()
                ' A leading zero is rejected.
                If CInt(chars(0).ToString()) = 0 Then F = False : Return F
                For i = 0 To 8 Step 2
                    ilk10BirlerToplami = ilk10BirlerToplami + CInt(chars(i).ToString())
                Next i
                ilk10BirlerToplami = ilk10BirlerToplami * 7
                For i = 1 To 7 Step 2
                    ilk9MinusIlkHane = ilk9MinusIlkHane + CInt(chars(i).ToString())
                Next i
                ilk9ModTen = ilk10BirlerToplami - ilk9MinusIlkHane
                ilk9ModTen = (ilk9ModTen Mod 10 + 10) Mod 10
                ' The tenth digit is (7 * sum of digits 1,3,5,7,9 - sum of digits 2,4,6,8) mod 10.
                ' For first nine digits 123456789 that is (7*25 - 20) mod 10 = 5. VB Mod keeps the
                ' sign, so 10 is added before the second Mod: -29 gives 1.
                If CInt(chars(9).ToString()) <> ilk9ModTen Then  'onbirler mod 10 = 10. haneyi sağlama. 
                    F = False : Return F
                End If

                ' The eleventh digit must equal the sum of the first ten digits mod 10. Continuing
                ' the tenth-digit example, 123456789 followed by 5 sums to 50, so 12345678950 is
                ' valid.
                For i = 0 To 9 Step 1
                    ilk10DanOnEkle = ilk10DanOnEkle + CInt(chars(i).ToString())
                Next i
                modTen = ilk10DanOnEkle Mod 10
                If modTen <> CInt(chars(10).ToString()) Then
                    F = False : Return F
                Else
                    F = True
                End If
            Else
                F = True
            End If
            Return F
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
End Namespace
