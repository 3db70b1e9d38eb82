' Loads an XML rate list from the address held in settings when the object is built, and keeps
' node lists selected from it in fields. List and Detay both read those lists by one shared index,
' so the i-th name, code and rate nodes must belong to the same Currency entry, and each entry
' must carry every child for the indices to line up. List returns every entry as display text,
' while Detay picks out only the USD and EUR rates as decimals. A failed load is rethrown from the
' constructor, so neither method runs without loaded data.
Namespace Views
    Public Class DovizKurlari
        Dim myUrl As String = My.Settings.DovizKurlariAdresi
        Dim myxml As New System.Xml.XmlDocument
        Dim tarih As System.Xml.XmlNode
        Dim mylist, adi, kod As System.Xml.XmlNodeList
        Dim doviz_alis, doviz_satis, efektif_alis, efektif_satis As System.Xml.XmlNodeList
        Public Sub New()
            Try
                '' Trying to perform an SSL/TLS initiate error. 
                System.Net.ServicePointManager.Expect100Continue = True
                ' The protocol setting applies to the whole process and must be set before Load,
                ' which fetches the address itself.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
                myxml.Load(myUrl)
                tarih = myxml.SelectSingleNode("/Tarih_Date/Tarih")
                mylist = myxml.SelectNodes("/Tarih_Date/Currency")
                adi = myxml.SelectNodes("/Tarih_Date/Currency/Isim")
                ' The @Kod path selects the code attribute of each Currency entry, which gives one
                ' code node per entry in mylist.
                kod = myxml.SelectNodes("/Tarih_Date/Currency/@Kod")
                doviz_alis = myxml.SelectNodes("/Tarih_Date/Currency/ForexBuying")
                doviz_satis = myxml.SelectNodes("/Tarih_Date/Currency/ForexSelling")
                efektif_alis = myxml.SelectNodes("/Tarih_Date/Currency/BanknoteBuying")
                efektif_satis = myxml.SelectNodes("/Tarih_Date/Currency/BanknoteSelling")
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Every column is added by name only, so each one holds strings. Rates keep their text,
        ''' with the dot swapped for a comma, so 32.1234 becomes 32,1234.
        ''' </summary>
        Public Function List() As DataTable
            Try
                Dim t As New DataTable
                t.Columns.Add("Cinsi")
                t.Columns.Add("Kisaltma")
                t.Columns.Add("Alis")
                t.Columns.Add("Satis")
                t.Columns.Add("Efektif Alis")
                t.Columns.Add("Efektif Satis")
                Dim r As DataRow
                ' One row is added for each Currency entry in the downloaded list.
                For i As Integer = 0 To mylist.Count - 1
                    r = t.NewRow
                    ' Loop indices beyond the end of any child list would fail here, so every list
                    ' has to be as long as mylist.
                    r.Item(0) = adi.Item(i).InnerText.ToString
                    r.Item(1) = kod.Item(i).InnerText.ToString
                    r.Item(2) = Replace(doviz_alis.Item(i).InnerText.ToString, ".", ",")
                    r.Item(3) = Replace(doviz_satis.Item(i).InnerText.ToString, ".", ",")
                    r.Item(4) = Replace(efektif_alis.Item(i).InnerText.ToString, ".", ",")
                    r.Item(5) = Replace(efektif_satis.Item(i).InnerText.ToString, ".", ",")
                    t.Rows.Add(r)
                Next
                Return t
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Reads the buying and selling forex rates for USD and EUR into one IResult. If a code
        ''' appears more than once, the last entry's rates are the ones kept.
        ''' </summary>
        Public Function Detay() As IResult
            Try
                Dim r As New IResult
                For i As Integer = 0 To mylist.Count - 1
                    ' Every entry is searched. A missing USD or EUR leaves
                    ' its rates at zero.
                    If kod.Item(i).InnerText.ToString = "USD" Then
                        ' Rates are parsed with the invariant culture, which uses a dot decimal
                        ' mark. An empty rate throws.
                        r.UsdAlis = Decimal.Parse(doviz_alis.Item(i).InnerText.ToString, System.Globalization.CultureInfo.InvariantCulture)
                        r.UsdSatis = Decimal.Parse(doviz_satis.Item(i).InnerText.ToString, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                    If kod.Item(i).InnerText.ToString = "EUR" Then
                        r.EuroAlis = Decimal.Parse(doviz_alis.Item(i).InnerText.ToString, System.Globalization.CultureInfo.InvariantCulture)
                        r.EuroSatis = Decimal.Parse(doviz_satis.Item(i).InnerText.ToString, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                Next
                Return r
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Holds four decimals, each zero until Detay finds its currency.
        ''' </summary>
        Public Class IResult
            Public Property UsdAlis As Decimal
            Public Property UsdSatis As Decimal
            Public Property EuroAlis As Decimal
            Public Property EuroSatis As Decimal
        End Class
    End Class
End Namespace
