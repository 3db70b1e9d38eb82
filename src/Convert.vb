' Collects conversion helpers: decimal and date strings, Boolean and integer flags, a Turkish
' number-to-words writer for amounts, image bytes, enums and lists to DataTable, and punctuation
' scrubbing. Empty or Nothing input is usually replaced by a default (0, the current time or a
' fixed floor date) before VB's culture-dependent CDec, CInt, CDate and CBool conversions run.
' DecimalToSting and both DateToSting overloads write their result into the instance field ai
' before returning it, so calls on one instance share that field. EnumToDatatable creates a second
' instance to call EnumToDescriptionStr.
Imports System.ComponentModel
Imports System.Reflection

Public Class Convert
    ''' <summary>
    ''' Result field shared by DecimalToSting and the DateToSting overloads; it holds the output of
    ''' whichever of those ran last.
    ''' </summary>
    Private ai As String

    ''' <summary>
    ''' Nothing or empty becomes "0", then every comma becomes a dot, so "12,5" gives "12.5". No
    ''' number parsing happens, so any other text passes through with only its commas changed.
    ''' </summary>
    Public Function DecimalToSting(ByVal _Decimal As String) As String
        Try
            If IsNothing(_Decimal) Then _Decimal = 0
            If _Decimal = "" Then _Decimal = 0
            ai = _Decimal.Replace(",", ".")

            Return ai
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The result comes from VB's implicit Boolean-to-Integer conversion, so True yields -1 and
    ''' False yields 0, unlike the String overload, which yields 1 for true.
    ''' </summary>
    Public Function BooleanToInteger(ByVal _Bool As Boolean) As Integer
        Try
            If _Bool Then
                _Bool = True
            Else
                _Bool = False
            End If
            Return _Bool
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Empty text counts as True. Other text goes through CBool and is stored back as "True" or
    ''' "False", then compared without regard to case. "1" or "true" give 1, "0" gives 0, and text
    ''' CBool cannot read raises an exception.
    ''' </summary>
    Public Function BooleanToInteger(ByVal _Bool As String) As Integer
        Try
            If _Bool = "" Then
                _Bool = True
            Else
                _Bool = CBool(_Bool)
            End If
            If _Bool.ToUpper = "TRUE" Then
                _Bool = 1
            Else
                _Bool = 0
            End If
            Return _Bool
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Empty text is treated as 0. The value is compared numerically with 1 and 0; any other number
    ''' is left unchanged and converted by CBool on return, so "2" also gives True.
    ''' </summary>
    Public Function IntegerToBoolean(ByVal _Int As String) As Boolean
        Try
            If _Int = "" Then
                _Int = 0
            End If
            If _Int = 1 Then
                _Int = True
            ElseIf _Int = 0 Then
                _Int = False
            End If
            Return _Int
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Nothing or empty means the current time. Year 1, the DateTime default, is replaced by the
    ''' fixed floor date so an unset value is not written as year one. The output is eight digits,
    ''' year then month then day, with no separators.
    ''' </summary>
    Public Function DateToSting(ByVal _Datetime As String) As String
        Try
            If IsNothing(_Datetime) Then _Datetime = Now
            If _Datetime = "" Then _Datetime = Now
            If CDate(_Datetime).Year = 1 Then _Datetime = "01.01.1900"

            ai = CDate(_Datetime).ToString("yyyyMMdd")

            Return ai
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Applies the same defaults as the one-argument overload; when UzunTarih is True, a space and
    ''' a 24-hour time with seconds follow the date.
    ''' </summary>
    Public Function DateToSting(ByVal _Datetime As String, UzunTarih As Boolean) As String
        Try
            If IsNothing(_Datetime) Then _Datetime = Now
            If _Datetime = "" Then _Datetime = Now
            If CDate(_Datetime).Year = 1 Then _Datetime = "01.01.1900"

            If UzunTarih Then
                ai = CDate(_Datetime).ToString("yyyyMMdd HH:mm:ss")
            Else
                ai = CDate(_Datetime).ToString("yyyyMMdd")
            End If

            Return ai
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes an amount in Turkish words: the integer part is read in groups of three as TL, and
    ''' the two rounded decimals as Kr. For 1100.50, the thousands group 001 becomes BİRBİN and then
    ''' BİN, the last group 100 becomes YÜZ, and the decimals add ELLİ, giving "BİNYÜZ TL ELLİ Kr.";
    ''' an amount of 0 gives "SIFIR Kr.".
    ''' </summary>
    Public Function TrYaziyaCevir(ByVal sayi As Decimal) As String
        Try
            ' F2 fixes exactly two decimals, and the separator is forced to a comma whatever the
            ' culture printed, so the split below finds it.
            Dim tutar As String = sayi.ToString("F2").Replace("."c, ","c)

            Dim tam As String = tutar.Substring(0, tutar.IndexOf(","c))
            Dim kurus As String = tutar.Substring(tutar.IndexOf(","c) + 1, 2)

            Dim yaz As String = ""

            Dim birler As String() = {"", "BİR", "İKİ", "ÜÇ", "DÖRT", "BEŞ", "ALTI", "YEDİ", "SEKİZ", "DOKUZ"}
            Dim onlar As String() = {"", "ON", "YİRMİ", "OTUZ", "KIRK", "ELLİ", "ALTMIŞ", "YETMİŞ", "SEKSEN", "DOKSAN"}
            ' Scale names run from largest to smallest; the group index i / 3 picks one, and the
            ' last, empty name belongs to the units group.
            Dim br As String() = {"KATRİLYON", "TRİLYON", "MİLYAR", "MİLYON", "BİN", ""}

            Dim z As Integer = 6

            ' Padding to 18 digits gives six whole groups, one per scale name, so each group is
            ' read at a fixed offset.
            tam = tam.PadLeft(z * 3, "0"c)

            Dim i As Integer = 0
            While i < z * 3

                Dim grup As String = ""

                If tam.Substring(i, 1) <> "0" Then
                    grup += birler(CInt(tam.Substring(i, 1))) & "YÜZ"
                End If

                If grup = "BİRYÜZ" Then
                    ' yüzleri okurken biryüz demek yerine sadece yüz deriz, on bir binde değil
                    grup = "YÜZ"
                End If

                grup += onlar(CInt(tam.Substring(i + 1, 1)))
                grup += birler(CInt(tam.Substring(i + 2, 1)))

                ' A group of all zeros stays empty and gets no scale name, so 1000000 reads as
                ' BİRMİLYON with no stray BİN.
                If grup <> "" Then
                    grup += br(CInt(i / 3))
                End If

                ' Only an exact BİRBİN is shortened, so 11000 still reads ONBİRBİN.
                If grup = "BİRBİN" Then
                    grup = "BİN"
                End If

                yaz += grup
                i += 3
            End While

            If yaz <> "" Then
                yaz += " TL "
            End If

            ' The length before the decimal words lets the check below tell whether any were
            ' added; if none were, SIFIR Kr. is written instead.
            Dim uz As Integer = yaz.Length

            If kurus.Substring(0, 1) <> "0" Then
                yaz += onlar(CInt(kurus.Substring(0, 1)))
            End If
            If kurus.Substring(1, 1) <> "0" Then
                yaz += birler(CInt(kurus.Substring(1, 1)))
            End If

            If yaz.Length > uz Then
                yaz += " Kr."
            Else
                yaz += "SIFIR Kr."
            End If

            Return yaz
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole file into memory in one call; a missing file or bad path raises the
    ''' file-system exception with its stack intact.
    ''' </summary>
    Public Function ImageToData(Path As String)
        Try
            Dim imageData As Byte() = System.IO.File.ReadAllBytes(Path)
            Return imageData
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Encodes the image in its RawFormat into a memory stream and returns the stream's bytes.
    ''' </summary>
    Public Function ImageToData(_Image As Image) As Byte()
        Try
            Dim ms As New System.IO.MemoryStream()
            _Image.Save(ms, _Image.RawFormat)

            Return ms.ToArray()

        Catch
            Throw
        End Try

    End Function

    Public Function DataToImage(_Byte As Byte()) As String
        Try


        Catch
        End Try
    End Function

    ''' <summary>
    ''' Looks up the enum member's field by name and returns its DescriptionAttribute text, falling
    ''' back to the member name when none is set.
    ''' </summary>
    Public Function EnumToDescriptionStr(EnumConstant As [Enum]) As String
        Dim fi As FieldInfo = EnumConstant.GetType().GetField(EnumConstant.ToString())
        Dim aattr As DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        Return If(aattr.Length > 0, aattr(0).Description.ToString(), EnumConstant.ToString())
    End Function

    ''' <summary>
    ''' Builds one row per enum name. ID holds the member's value, stored as its number by the
    ''' Integer column, and NAME holds the description or, without one, the name.
    ''' </summary>
    Public Function EnumToDatatable(EnumType As System.Type) As DataTable
        Try
            Dim Dt As New DataTable
            Dt.Columns.Add("ID", GetType(Integer))
            Dt.Columns.Add("NAME", GetType(String))

            Dim co As New Convert
            For Each i In [Enum].GetNames(EnumType)
                Dt.Rows.Add([Enum].Parse(EnumType, i), co.EnumToDescriptionStr([Enum].Parse(EnumType, i)))
            Next

            Return Dt
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function OzelKarakterToString(ByVal Deger As String) As String
        Try

            ' Each listed ASCII character is replaced by a single space rather than removed, so
            ' length and positions stay the same: "A/B-C" becomes "A B C". A Nothing input raises
            ' an exception.
            Deger = Deger.Replace(Chr(47), " ").ToString   '/
            Deger = Deger.Replace(Chr(33), " ").ToString   '!
            Deger = Deger.Replace(Chr(35), " ").ToString   '#
            Deger = Deger.Replace(Chr(36), " ").ToString   '$
            Deger = Deger.Replace(Chr(38), " ").ToString   '&
            Deger = Deger.Replace(Chr(39), " ").ToString
            Deger = Deger.Replace(Chr(40), " ").ToString   '(
            Deger = Deger.Replace(Chr(41), " ").ToString   ')
            Deger = Deger.Replace(Chr(42), " ").ToString   '*
            Deger = Deger.Replace(Chr(43), " ").ToString   '+
            Deger = Deger.Replace(Chr(44), " ").ToString   ',
            Deger = Deger.Replace(Chr(58), " ").ToString   ':
            Deger = Deger.Replace(Chr(59), " ").ToString   ';
            Deger = Deger.Replace(Chr(61), " ").ToString   '=
            Deger = Deger.Replace(Chr(63), " ").ToString   '?
            Deger = Deger.Replace(Chr(64), " ").ToString   '@
            Deger = Deger.Replace(Chr(91), " ").ToString   '[
            Deger = Deger.Replace(Chr(93), " ").ToString   ']
            Deger = Deger.Replace(Chr(45), " ").ToString   '-
            Deger = Deger.Replace(Chr(60), " ").ToString   '<
            Deger = Deger.Replace(Chr(62), " ").ToString   '>
            Deger = Deger.Replace(Chr(92), " ").ToString   '\
            Deger = Deger.Replace(Chr(123), " ").ToString  '{
            Deger = Deger.Replace(Chr(125), " ").ToString  '}
            Deger = Deger.Replace(Chr(37), " ").ToString   '%
            Deger = Deger.Replace(Chr(39), " ").ToString
            Deger = Deger.Replace(Chr(34), " ").ToString
            Deger = Deger.Replace("é", " ").ToString       'é
            Deger = Deger.Replace(Chr(46), " ").ToString   '.

            Return Deger
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Nothing and empty both become 0; other text is parsed by CDec under the current culture, and
    ''' text it cannot parse raises an exception.
    ''' </summary>
    Public Function StringToDecimal(ByVal Deger As String) As Decimal
        Try
            If Deger Is Nothing Then Deger = ""
            If Deger = "" Then Deger = "0"
            Return CDec(Deger)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uses the same defaults as StringToDecimal. CInt rounds fractional text to the nearest even
    ''' integer on halves, so 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public Function StringToInteger(ByVal Deger As String) As Integer
        Try
            If Deger Is Nothing Then Deger = ""
            If Deger = "" Then Deger = "0"
            Return CInt(Deger)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Nothing or empty gives the same fixed floor date that DateToSting substitutes for an unset
    ''' date.
    ''' </summary>
    Public Function StringToDate(ByVal Deger As String) As DateTime
        Try
            If Deger Is Nothing Then Deger = ""
            If Deger = "" Then Deger = "01.01.1900"
            Return CDate(Deger)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Creates one String-typed column per public instance property of T, named after the property,
    ''' then adds one row per item holding each property's value. An empty list gives the columns
    ''' with no rows, and the table is named after T.
    ''' </summary>
    Public Function ListToDatatable(Of T)(ByVal items As List(Of T)) As DataTable
        Try
            Dim dataTable As DataTable = New DataTable(GetType(T).Name)
            Dim Props() As PropertyInfo = GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            For Each pr As PropertyInfo In Props
                dataTable.Columns.Add(pr.Name)
            Next
            For Each item As T In items
                Dim Values(Props.Length - 1) As Object
                For i As Integer = 0 To Props.Length - 1
                    Values(i) = Props(i).GetValue(item, Nothing)
                Next
                dataTable.Rows.Add(Values)
            Next
            Return dataTable

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
