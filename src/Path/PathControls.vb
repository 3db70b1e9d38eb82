' Loads number-format settings and builds the document folder paths for one company and period,
' writing every result into shared members rather than into this object. The constructor first
' reads one row of the master database's THANEBOY table for the company code into
' Islemler.HaneBoy. It then fills the folder paths with defaults under GetBasePath. Rows of the
' company database's TPATH table, matched by PATHMODUL and PATHKONU codes, can replace the root of
' individual folders. SetPath then fills the e-Fatura and e-İrsaliye folders only where they are
' still empty, and PathKontrol creates the listed folders that do not exist yet. Code that reads
' these shared paths depends on this constructor having run first.
Namespace Path
''' <summary>
''' Keeps no instance state, so it is constructed only for its side effects on Islemler,
''' Islemler.HaneBoy, Islemler.Lantek and the ParamList e-document fields.
''' </summary>
Public Class PathControls
    ''' <summary>
    ''' MasterName and SirketName are concatenated into the SQL text as database names, so they must
    ''' be plain database identifiers. SirketKodu is bound as a parameter in the first query, but it
    ''' is also concatenated into every folder path. Exceptions from either query leave the
    ''' constructor.
    ''' </summary>
    Public Sub New(command As SqlClient.SqlCommand, SirketKodu As String, Donem As String, SirketName As String, MasterName As String)

        ' The connection is opened only from the Closed state and is left open afterwards, so the
        ' caller owns closing it.
        If command.Connection.State = ConnectionState.Closed Then
            command.Connection.Open()
        End If

        Dim conv As New Convert
        Dim dt As New DataTable
        dt = conv.EnumToDatatable(GetType(Enums.Moduller))

        Try

            ' The row is selected by company code through a parameter. NOLOCK reads the table
            ' without taking shared locks.
            command.CommandText = "SELECT * FROM " & MasterName & "..THANEBOY WITH(NOLOCK) WHERE HANESIRKOD=@HaneSirketKodu"
            ' A Nothing company code is bound as an empty string, so the query then matches rows
            ' whose HANESIRKOD is empty.
            command.Parameters.AddWithValue("@HaneSirketKodu", If(SirketKodu, ""))
            Dim dr As SqlClient.SqlDataReader = command.ExecuteReader
            ' The parameter is removed as soon as the reader is open, so the shared command
            ' carries no leftover parameter into the TPATH query below.
            command.Parameters.RemoveAt("@HaneSirketKodu")
            ' Only the first matching row is read, and any further rows for the same company are
            ' ignored.
            If dr.Read Then

                ' A column that is empty, whitespace or NULL (DBNull.ToString gives an empty
                ' string) falls back to a default. Otherwise the trimmed text is used: " n3 "
                ' becomes "n3" and "" becomes "n2". The values have the form of .NET standard
                ' numeric format strings.
                Islemler.HaneBoy.Miktar = If(dr("HANEMIKTAR").ToString.Trim = "", "n2", dr("HANEMIKTAR").ToString.Trim)
                Islemler.HaneBoy.Fiyat = If(dr("HANEFIYAT").ToString.Trim = "", "n2", dr("HANEFIYAT").ToString.Trim)
                Islemler.HaneBoy.Tutar = If(dr("HANETUTAR").ToString.Trim = "", "n2", dr("HANETUTAR").ToString.Trim)
                ' The currency price, rate and amount default to five decimals ("n5"), while
                ' quantity, price and amount above default to two.
                Islemler.HaneBoy.DovizFiyat = If(dr("HANEDOVFIYAT").ToString.Trim = "", "n5", dr("HANEDOVFIYAT").ToString.Trim)
                Islemler.HaneBoy.DovizKur = If(dr("HANEDOVKUR").ToString.Trim = "", "n5", dr("HANEDOVKUR").ToString.Trim)
                Islemler.HaneBoy.DovizTutar = If(dr("HANEDOVTUTAR").ToString.Trim = "", "n5", dr("HANEDOVTUTAR").ToString.Trim)
                ' The reader must be closed before the next ExecuteReader on the same connection,
                ' which is why each branch closes it.
                dr.Close()
            Else
                ' With no row for the company, all six formats become "n5", including quantity,
                ' price and amount. Those three would get "n2" if a row existed with blank
                ' columns.
                Islemler.HaneBoy.Miktar = "n5"
                Islemler.HaneBoy.Fiyat = "n5"
                Islemler.HaneBoy.Tutar = "n5"
                Islemler.HaneBoy.DovizFiyat = "n5"
                Islemler.HaneBoy.DovizKur = "n5"
                Islemler.HaneBoy.DovizTutar = "n5"
                dr.Close()
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Try
            ' Each default has the form base\SirketKodu\Donem\folder\ with a trailing backslash.
            ' For example, base "X", company "A1" and period "P1" give "X\A1\P1\designs\". Any of
            ' these paths may be replaced by a TPATH row below.
            Islemler.Path.DizaynPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\designs\"
            Islemler.Path.CrmDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Crm\"
            Islemler.Path.ServisDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Servis\"
            Islemler.Path.CariDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Cari\"
            Islemler.Path.StokDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Ürün\"
            Islemler.Path.BankaDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Banka\"
            Islemler.Path.KasaDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kasa\"
            ' The Lantek paths are written to Islemler.Lantek rather than Islemler.Path, but they
            ' follow the same default pattern.
            Islemler.Lantek.LantekFilePath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Lantek\Data\"
            Islemler.Lantek.CustomerFilePath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Lantek\Talep\"
            Islemler.Path.KaliteDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite\Doküman\"
            Islemler.Path.KaliteUygunsuzlukPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite\Uygunsuzluk\"
            Islemler.Path.KaliteDOFPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite\DOF\"
            Islemler.Path.KaliteNDTPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite\NDT\"
            Islemler.Path.KaliteToplantiPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite\Toplantı\"
            Islemler.Path.KaliteSertifikaPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite\Sertifika\"
            Islemler.Path.KaliteKalibrasyonPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite\Kalibrasyon\"
            Islemler.Path.KaliteBakimPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite\Bakım\"
            Islemler.Path.KaliteIsilDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite Isıl\"
            Islemler.Path.KaliteIsilIsEmriDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Kalite Isıl\İş Emri\"
            Islemler.Path.FuarDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Fuar\"
            Islemler.Path.OnlineMutabakat = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Online Mutabakat\"
            ' The human-resources folders use Islemler.IKName instead of company and period, so
            ' the same folder is shared across every company and period that has the same IKName.
            Islemler.Path.IseAlimPath = GetBasePath() & "\" & Islemler.IKName & "\Ise Alim\"
            Islemler.Path.InsanKaynaklariPath = GetBasePath() & "\" & Islemler.IKName & "\İnsan Kaynakları\"
            Islemler.Path.SatinalmaPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Satınalma\"
            Islemler.Path.UretimReceteDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Üretim\Reçete\"
            Islemler.Path.UretimEmriDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Üretim\Üretim Emri\"
            Islemler.Path.SiparisPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Siparis\"
            Islemler.Path.SiparisSikayetPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Siparis\Sikayet\"
            Islemler.Path.TeklifPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Teklif\"
            Islemler.Path.ServisTeklifPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Servis Teklif\"
            Islemler.Path.BildirimPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Bildirim\"
            Islemler.Path.MAGTeknikServisDocumentPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\MAG Teknik Servis\"
            Islemler.Path.PartiPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Parti\"
            ' No TPATH code overrides MasrafPath. It is also not passed to PathKontrol, so this
            ' constructor does not create its folder.
            Islemler.Path.MasrafPath = GetBasePath() & "\" & SirketKodu & "\" & Donem & "\Masraf Talep\"

            ' Every TPATH row of the company database is read with no filter. Each row is then
            ' tested against all the codes below.
            command.CommandText = "SELECT * FROM " & SirketName & "..[TPATH] WITH(NOLOCK)"
            Dim dr As SqlClient.SqlDataReader = command.ExecuteReader
            ' The Finally block closes the reader even when converting a row throws.
            Try
                While dr.Read
                    ' Code 140 sets KurumsalRaporlama to PATH\designs\ without company or period.
                    ' It has no default above, so without such a row the field keeps whatever
                    ' value it already had.
                    If 140 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.KurumsalRaporlama = dr("PATH").ToString.Trim & "\designs\"
                    ' PATHMODUL goes through ToString and CInt, so a NULL or non-numeric value
                    ' throws and ends the loop. When several rows carry the same code, the last
                    ' one read wins. For example, code 2000 with PATH " \\srv\docs " gives
                    ' "\\srv\docs\A1\P1\designs\".
                    If 2000 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.DizaynPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\designs\"
                    If 103 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.CrmDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Crm\"
                    If 124 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.ServisDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Servis\"
                    If 2 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.CariDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Cari\"
                    If 1 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.StokDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Ürün\"
                    If 39 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.BankaDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Banka\"
                    If 38 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.KasaDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kasa\"
                    ' Codes 130, 122, 134, 7 and 17 are split further by PATHKONU. VB's And does
                    ' not short-circuit, so the PATHKONU comparison is evaluated for every row,
                    ' whatever its PATHMODUL.
                    If 130 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 1 Then Islemler.Lantek.LantekFilePath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Lantek\Data\"
                    If 130 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 2 Then Islemler.Lantek.CustomerFilePath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Lantek\Talep\"
                    ' Under code 122, PATHKONU values 1 to 8 select the quality sub-folder. Value
                    ' 8 (Uygunsuzluk) is tested last, although its default is set second.
                    If 122 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 1 Then Islemler.Path.KaliteDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite\Doküman\"
                    If 122 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 2 Then Islemler.Path.KaliteDOFPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite\DOF\"
                    If 122 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 3 Then Islemler.Path.KaliteNDTPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite\NDT\"
                    If 122 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 4 Then Islemler.Path.KaliteToplantiPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite\Toplantı\"
                    If 122 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 5 Then Islemler.Path.KaliteSertifikaPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite\Sertifika\"
                    If 122 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 6 Then Islemler.Path.KaliteKalibrasyonPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite\Kalibrasyon\"
                    If 122 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 7 Then Islemler.Path.KaliteBakimPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite\Bakım\"
                    If 122 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 8 Then Islemler.Path.KaliteUygunsuzlukPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite\Uygunsuzluk\"
                    If 134 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 1 Then Islemler.Path.KaliteIsilDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite Isıl\"
                    If 134 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 2 Then Islemler.Path.KaliteIsilIsEmriDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Kalite Isıl\İş Emri\"
                    If 137 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.FuarDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Fuar\"
                    If 139 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.OnlineMutabakat = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Online Mutabakat\"

                    ' The override root for codes 128 and 121 is combined with IKName, keeping the
                    ' human-resources folders independent of company and period.
                    If 128 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.IseAlimPath = dr("PATH").ToString.Trim & "\" & Islemler.IKName & "\Ise Alim\"
                    If 121 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.InsanKaynaklariPath = dr("PATH").ToString.Trim & "\" & Islemler.IKName & "\İnsan Kaynakları\"
                    If 43 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.SatinalmaPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Satınalma\"
                    ' The override builds "\Uretim\…", whereas the default above builds
                    ' "\Üretim\…". The folder name therefore depends on whether a code-7 row
                    ' exists.
                    If 7 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 1 Then Islemler.Path.UretimReceteDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Uretim\Reçete\"
                    If 7 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 2 Then Islemler.Path.UretimEmriDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Uretim\Üretim Emri\"
                    If 17 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 1 Then Islemler.Path.SiparisPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Siparis\"
                    If 17 = CInt(dr("PATHMODUL").ToString) And dr("PATHKONU") = 2 Then Islemler.Path.SiparisSikayetPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Siparis\Sikayet\"
                    If 101 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.TeklifPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Teklif\"
                    If 125 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.ServisTeklifPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Servis Teklif\"
                    If 143 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.BildirimPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Bildirim\"
                    ' Code 1004 is the only four-digit code besides 2000. Like most single-folder
                    ' codes, it ignores PATHKONU.
                    If 1004 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.MAGTeknikServisDocumentPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\MAG Teknik Servis\"
                    If 136 = CInt(dr("PATHMODUL").ToString) Then Islemler.Path.PartiPath = dr("PATH").ToString.Trim & "\" & SirketKodu & "\" & Donem & "\Parti\"
                End While
            Finally
                dr.Close()
            End Try
        Catch ex As Exception
            ' Exceptions from the defaults or from the TPATH loop are rethrown to the caller. When
            ' that happens, the e-document paths are not set and no folders are created.
            Throw ex
        End Try

        ' Each e-document field is only filled when it is still empty, so values already set
        ' elsewhere are kept. The folder argument starts and ends with a backslash, so base "X",
        ' "A1" and "P1" give "X\A1\P1\e-Fatura\Giden\İndirilen\".
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGidenIndirilen, "\e-Fatura\Giden\İndirilen\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGidenMuhursuz, "\e-Fatura\Giden\Mühürsüz\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGidenMuhurlu, "\e-Fatura\Giden\Mühürlü\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGidenPaket, "\e-Fatura\Giden\Paket\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGidenArsiv, "\e-Fatura\Giden\Arsiv\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGelenIndirilen, "\e-Fatura\Gelen\İndirilen\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGelenPaket, "\e-Fatura\Gelen\Paket\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGelenOnayBekleyen, "\e-Fatura\Gelen\Onay Bekleyen\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGelenRedEdilen, "\e-Fatura\Gelen\Red Edilen\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GGelenArsiv, "\e-Fatura\Gelen\Arsiv\", SirketKodu, Donem)
        ' The outgoing e-Arşiv folder sits under a separate "\e-Arsiv\" branch instead of under
        ' "\e-Fatura\".
        SetPath(ElleVel.Obredex.Params.ParamList.EFatura.GEArsivGiden, "\e-Arsiv\e-Fatura\Giden\", SirketKodu, Donem)

        ' The e-İrsaliye fields follow the same fill-if-empty rule and the same folder layout as
        ' e-Fatura.
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenIndirilen, "\e-İrsaliye\Giden\İndirilen\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenMuhursuz, "\e-İrsaliye\Giden\Mühürsüz\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenMuhurlu, "\e-İrsaliye\Giden\Mühürlü\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenPaket, "\e-İrsaliye\Giden\Paket\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenArsiv, "\e-İrsaliye\Giden\Arsiv\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenIndirilen, "\e-İrsaliye\Gelen\İndirilen\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenPaket, "\e-İrsaliye\Gelen\Paket\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenOnayBekleyen, "\e-İrsaliye\Gelen\Onay Bekleyen\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenRedEdilen, "\e-İrsaliye\Gelen\Red Edilen\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenArsivlenen, "\e-İrsaliye\Gelen\Arsiv\", SirketKodu, Donem)
        SetPath(ElleVel.Obredex.Params.ParamList.EIrsaliye.GEArsivGiden, "\e-Arsiv\e-İrsaliye\Giden\", SirketKodu, Donem)


        ' Only the paths listed here are created. KasaDocumentPath, BildirimPath and MasrafPath
        ' are set above but are not in this list.
        PathKontrol({Islemler.Path.DizaynPath,
                     Islemler.Path.CrmDocumentPath,
                     Islemler.Path.StokDocumentPath,
                     Islemler.Path.CariDocumentPath,
                     Islemler.Path.ServisDocumentPath,
                     Islemler.Path.BankaDocumentPath,
                     Islemler.Path.SatinalmaPath,
                     Islemler.Path.SiparisPath,
                     Islemler.Path.SiparisSikayetPath,
                     Islemler.Path.TeklifPath,
                     Islemler.Path.ServisTeklifPath,
                     Islemler.Lantek.CustomerFilePath,
                     Islemler.Path.KaliteDocumentPath,
                     Islemler.Path.KaliteUygunsuzlukPath,
                     Islemler.Path.KaliteBakimPath,
                     Islemler.Path.KaliteKalibrasyonPath,
                     Islemler.Path.KaliteDOFPath,
                     Islemler.Path.KaliteNDTPath,
                     Islemler.Path.KaliteToplantiPath,
                     Islemler.Path.KaliteIsilDocumentPath,
                     Islemler.Path.KaliteIsilIsEmriDocumentPath,
                     Islemler.Path.KaliteSertifikaPath,
                     Islemler.Path.FuarDocumentPath,
                     Islemler.Path.IseAlimPath,
                     Islemler.Path.InsanKaynaklariPath,
                     Islemler.Path.OnlineMutabakat,
                     Islemler.Path.UretimEmriDocumentPath,
                     Islemler.Path.UretimReceteDocumentPath,
                     Islemler.Path.MAGTeknikServisDocumentPath,
                     Islemler.Path.KurumsalRaporlama,
                     Islemler.Path.PartiPath,
                     Islemler.Lantek.LantekFilePath,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGidenIndirilen,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGidenMuhursuz,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGidenMuhurlu,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGidenPaket,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGidenArsiv,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGelenIndirilen,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGelenPaket,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGelenOnayBekleyen,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGelenRedEdilen,
                     ElleVel.Obredex.Params.ParamList.EFatura.GGelenArsiv,
                     ElleVel.Obredex.Params.ParamList.EFatura.GEArsivGiden,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenIndirilen,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenMuhursuz,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenMuhurlu,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenPaket,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGidenArsiv,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenIndirilen,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenPaket,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenOnayBekleyen,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenRedEdilen,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GGelenArsivlenen,
                     ElleVel.Obredex.Params.ParamList.EIrsaliye.GEArsivGiden
                    })
    End Sub
    ''' <summary>
    ''' Inside an ASP.NET request, HttpContext.Current is set and the application's base directory
    ''' is used. Otherwise, for example outside any request or on a background thread,
    ''' ElleVel.Islemler.ApplicationServerPath is used. The constructor calls this once per default
    ''' path.
    ''' </summary>
    Public Shared Function GetBasePath() As String

        If Web.HttpContext.Current IsNot Nothing Then
            Return System.AppDomain.CurrentDomain.BaseDirectory
        Else
            Return ElleVel.Islemler.ApplicationServerPath
        End If

    End Function

    ''' <summary>
    ''' Each path is handled on its own. Any exception from a path (Nothing, empty, invalid
    ''' characters, no access) is swallowed, and the remaining paths are still processed.
    ''' CreateDirectory also creates any missing parent folders, so each nested path needs only one
    ''' call.
    ''' </summary>
    Public Sub PathKontrol(directoryPaths As String())
        For Each dizin In directoryPaths
            Try
                ' Checking first leaves existing folders untouched and skips the create call for
                ' them.
                If My.Computer.FileSystem.DirectoryExists(dizin) = False Then
                    My.Computer.FileSystem.CreateDirectory(dizin)
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' ByRef lets the default be written back into the field passed by the caller.
    ''' </summary>
    Public Sub SetPath(ByRef param As String, folderName As String, SirketKodu As String, Donem As String)
        ' In VB, comparing a String with "" using = also treats Nothing as equal, so fields that
        ' were never set are filled as well.
        If param = "" Then
            param = GetBasePath() & "\" & SirketKodu & "\" & Donem & folderName
        End If
    End Sub
End Class
End Namespace
