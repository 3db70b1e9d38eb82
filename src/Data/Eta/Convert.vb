' Copies document headers and lines between two SQL Server databases by building INSERT ... SELECT
' statements and running them on one caller-supplied SqlCommand. Convert holds the shared state,
' and each nested converter inherits it. Fatura and Irsaliye write STKHAR and STKFIS rows, and
' Fatura also writes CARHAR and CARFIS rows. Kasa and Banka build one CARFIS header plus CARHAR
' lines from KASAFIS/KASAHAR or BANKAFIS/BANKAHAR. A zero target number is replaced from a counter
' through Genel, and after lines are written the stock or account codes involved are passed to
' Mizan. Because all statements share one command, each reader is closed before the next statement
' runs.
Namespace Data.Eta
''' <summary>
''' Convert is both the base type that holds the shared values and the container of the converters
''' nested inside it. The nested classes inherit from it, so each instance carries its own copy of
''' these properties.
''' </summary>
Public Class Convert
    ''' <summary>
    ''' Each converter below inherits these, so it keeps its own companies and numbers however many
    ''' converters are in use. Kasa and Banka keep their own HedefRefNo and HedefFisTipi fields.
    ''' </summary>
    Public Property Kmt As SqlClient.SqlCommand
    ''' <summary>
    ''' Used as the database prefix in the SQL Server form "name..TABLE" for every source table
    ''' (FATHAR, FATFIS, FATFISTOPLAM, IRSHAR, IRSFIS, KASAHAR, BANKAHAR and their headers). It is
    ''' concatenated into the SQL text unchanged, so it must be a valid database name.
    ''' </summary>
    Public Property KaynakSirket As String
    ''' <summary>
    ''' Number of the source document. It is compared with the source REFNO column, sometimes as a
    ''' quoted literal that SQL Server converts and sometimes as a bare number. Kasa and Banka
    ''' return it from Cari.
    ''' </summary>
    Public Property KaynakRefNo As Integer
    ''' <summary>
    ''' Database prefix for every target table (STKHAR, STKFIS, CARHAR, CARFIS). It is also the
    ''' database passed to Mizan when balances are refreshed after lines are inserted.
    ''' </summary>
    Public Property HedefSirket As String
    ''' <summary>
    ''' Number written into the REFNO column of every target row. Fatura and Irsaliye also use it
    ''' afterwards to find the rows they just inserted. If the constructor receives zero, the
    ''' constructor fills it from the stock counter.
    ''' </summary>
    Public Property HedefRefNo As Integer
    ''' <summary>
    ''' Written into every target TIPI column. Fatura and Irsaliye take it from the caller. Kasa and
    ''' Banka hide it and read their own value from the source type table.
    ''' </summary>
    Public Property HedefFisTipi As Integer
    ''' <summary>
    ''' Concatenated into the SQL as the value of the target KAYNAK column. StokHareket and StokFis
    ''' put it between quotes, while Fatura.CariHareket and CariFis put it in bare.
    ''' </summary>
    Public Property Kaynak As Obredex.Enums.Moduller

    ''' <summary>
    ''' Converts one FATFIS header and its FATHAR lines. StokHareket and StokFis write the stock
    ''' side, and CariHareket and CariFis write the account side. All four write the same HedefRefNo
    ''' and HedefFisTipi.
    ''' </summary>
    Public Class Fatura
        Inherits Convert
        ''' <summary>
        ''' Stores the arguments in the inherited properties. If no target number is given, it
        ''' reserves one before any insert runs, so every method of this instance writes the same
        ''' number.
        ''' </summary>
        Public Sub New(_Kmt As SqlClient.SqlCommand, _KaynakSirket As String, _KaynakRefNo As Integer, _HedefSirket As String, _HedefRefNo As Integer, _HedefFisTipi As Integer, _Kaynak As Obredex.Enums.Moduller)
            Kmt = _Kmt
            KaynakSirket = _KaynakSirket
            KaynakRefNo = _KaynakRefNo
            HedefSirket = _HedefSirket
            HedefRefNo = _HedefRefNo
            HedefFisTipi = _HedefFisTipi
            Kaynak = _Kaynak
            ' Genel receives the same command, so counter reads and writes go through the caller's
            ' connection.
            Dim gnl As New ElleVel.Obredex.Data.Eta.Genel(Kmt)
            ' Worked example: if the stock counter reads 500, HedefRefNo becomes 500 and the
            ' counter is stored as 501. The account rows written by CariHareket and CariFis also
            ' carry this number taken from the stock counter.
            If HedefRefNo = 0 Then
                HedefRefNo = gnl.GetEtaRefNo(Obredex.Enums.Moduller.Stok)
                gnl.SetEtaRefNo(Obredex.Enums.Moduller.Stok, HedefRefNo + 1)
            End If
        End Sub

        ''' <summary>
        ''' Inserts one STKHAR row for each source FATHAR line with FATHARKODTIP=1, in FATHARSIRANO
        ''' order. It then refreshes stock balances for every distinct stock code that now carries
        ''' the target number.
        ''' </summary>
        Public Sub StokHareket()
            Try
                ' The INSERT column list and the SELECT list are matched by position, not by the
                ' aliases. An alias such as FATHARREFNO is only a label. Any column added to one
                ' list must be added at the same position in the other. DEPO, OZELFIS and REFNO2
                ' are forced to 0 and KARDEPO to empty, and FATHARDEPOKOD fills STKHARANADEPO.
                Kmt.CommandText = "INSERT INTO " & HedefSirket & "..STKHAR(STKHARTAR,STKHARREFNO,STKHARTIPI,STKHARGCFLAG,STKHARKAYONC,STKHARDEPO,STKHAROZELFIS," & vbCrLf &
                                  "STKHARIADE,STKHARKAYNAK,STKHARCARKOD,STKHARREFNO2,STKHARANADEPO,STKHARKARDEPO," & vbCrLf &
                                  "STKHARSTKKOD,STKHARSTKCINS,STKHARSTKBRM,STKHARBARKOD,STKHAROZDESKOD,STKHARBENZERKOD," & vbCrLf &
                                  "STKHARMIKTAR,STKHARMIKTAR2,STKHARMIKTAR3,STKHARMIKTAR4,STKHARMIKTAR5,STKHARFIYAT,STKHARTUTAR," & vbCrLf &
                                  "STKHARDOVKOD,STKHARDOVTUR,STKHARDOVTUTAR,STKHAROZKOD,STKHARACIKLAMA,STKHARKDVYUZ," & vbCrLf &
                                  "STKHARISKYUZ1,STKHARISKYUZ2,STKHARISKYUZ3,STKHARISKYUZ4,STKHARISKYUZ5," & vbCrLf &
                                  "STKHARISKYTUT1,STKHARISKYTUT2,STKHARISKYTUT3,STKHARISKYTUT4,STKHARISKYTUT5," & vbCrLf &
                                  "STKHARISKGTUT1,STKHARISKGTUT2,STKHARISKGTUT3,STKHARISKGTUT4,STKHARISKGTUT5," & vbCrLf &
                                  "STKHARDIGERIND,STKHARTOPLAMIND,STKHARKDVMATRAH,STKHARKDVTUTAR,STKHARTOPLAMTUT,STKHARVADETAR," & vbCrLf &
                                  "STKHARACIKLAMA1,STKHARACIKLAMA2,STKHARACIKLAMA3,STKHARPARTINO,STKHARMASMER,STKHARSERINO1,STKHARSERINO2," & vbCrLf &
                                  "STKHARRB1,STKHARRB2,STKHARRB3,STKHARRB4,STKHARRB5,STKHARFIYTIP,STKHARSIRANO,STKHARTOPLAMMAS," & vbCrLf &
                                  "STKHARNETTUTAR,STKHARNETFIYAT,STKHARMALIYET,STKHAROTVMATRAH,STKHAROTVORAN,STKHAROTVFIYAT," & vbCrLf &
                                  "STKHARTOPOTV,STKHAROTVTUTAR,STKHARDOVFIYAT,STKHAREBTEN,STKHAREBTBOY,STKHAREBTYUK,STKHAREBTHCM," & vbCrLf &
                                  "STKHAREBTAGR,STKHAREKCHAR1,STKHAREKCHAR2,STKHAREKINT1,STKHAREKINT2,STKHAREKDATE1,STKHAREKDATE2," & vbCrLf &
                                  "STKHAREKTUT1,STKHAREKTUT2,STKHAREKMIK1,STKHAREKMIK2,STKHAREKDOVTUT1,STKHAREKDOVTUT2,STKHAREKORAN1,STKHAREKORAN2,STKHARDOVKUR,STKHARDISTIP,STKHARDISKOD)" & vbCrLf &
                                  "" & vbCrLf &
                                  "SELECT FATHARTAR," & HedefRefNo & " FATHARREFNO," & HedefFisTipi & " FATHARTIPI,FATHARGCFLAG,FATHARKAYONC,0 FATHARDEPO,0 FATHAROZELFIS,FATHARIADE,'" & Kaynak & "' FATHARKAYNAK,FATHARCARKOD,0 FATHARREFNO2,FATHARDEPOKOD,''FATHARKARDEPO," & vbCrLf &
                                  "FATHARSTKKOD,FATHARSTKCINS,FATHARSTKBRM,FATHARBARKOD,FATHAROZDESKOD,FATHARBENZERKOD,FATHARMIKTAR,FATHARMIKTAR2,FATHARMIKTAR3,FATHARMIKTAR4,FATHARMIKTAR5," & vbCrLf &
                                  "FATHARFIYAT,FATHARTUTAR,FATHARDOVKOD,FATHARDOVTUR,FATHARDOVTUTAR,FATHAROZKOD,FATHARACIKLAMA,FATHARKDVYUZ,FATHARISKYUZ1,FATHARISKYUZ2,FATHARISKYUZ3," & vbCrLf &
                                  "FATHARISKYUZ4,FATHARISKYUZ5,FATHARISKYTUT1,FATHARISKYTUT2,FATHARISKYTUT3,FATHARISKYTUT4,FATHARISKYTUT5," & vbCrLf &
                                  "FATHARISKGTUT1,FATHARISKGTUT2,FATHARISKGTUT3,FATHARISKGTUT4,FATHARISKGTUT5,FATHARDIGERIND,FATHARTOPLAMIND,FATHARKDVMATRAH," & vbCrLf &
                                  "FATHARKDVTUTAR,FATHARTOPLAMTUT,FATHARVADETAR,FATHARACIKLAMA1,FATHARACIKLAMA2,FATHARACIKLAMA3,FATHARPARTINO,FATHARMASMER," & vbCrLf &
                                  "FATHARSERINO1,FATHARSERINO2,FATHARRB1,FATHARRB2,FATHARRB3,FATHARRB4,FATHARRB5,FATHARFIYTIP,FATHARSIRANO,FATHARTOPLAMMAS," & vbCrLf &
                                  "FATHARNETTUTAR,FATHARNETFIYAT,FATHARMALIYET,FATHAROTVMATRAH,FATHAROTVORAN,FATHAROTVFIYAT,FATHARTOPOTV,FATHAROTVTUTAR," & vbCrLf &
                                  "FATHARDOVFIYAT,FATHAREBTEN,FATHAREBTBOY,FATHAREBTYUK,FATHAREBTHCM,FATHAREBTAGR,FATHAREKCHAR1,FATHAREKCHAR2,FATHAREKINT1,FATHAREKINT2," & vbCrLf &
                                  "FATHAREKDATE1,FATHAREKDATE2,FATHAREKTUT1,FATHAREKTUT2,FATHAREKMIK1,FATHAREKMIK2,FATHAREKDOVTUT1,FATHAREKDOVTUT2," & vbCrLf &
                                  "FATHAREKORAN1,FATHAREKORAN2,FATHARDOVKUR,FATHARDISTIP,FATHARDISKOD FROM " & KaynakSirket & "..FATHAR WHERE FATHARKODTIP=1 AND FATHARREFNO='" & KaynakRefNo & "' " & vbCrLf &
                                  "ORDER BY FATHARSIRANO"
                ' Runs the insert. If the source has no matching line, no row is written, and the
                ' code query below returns only rows that already carry the target number.
                Kmt.ExecuteNonQuery()
                Dim StokTbl As New DataTable
                ' GROUP BY returns each stock code once, so Mizan.Stok is called once per code
                ' even when a code appears on several lines. This query matches every STKHAR row
                ' with the target number, including rows that existed before this call.
                Kmt.CommandText = "SELECT STKHARSTKKOD FROM " & HedefSirket & "..STKHAR WITH(NOLOCK) WHERE STKHARREFNO='" & HedefRefNo & "' GROUP BY STKHARSTKKOD"
                StokTbl = DataFill.Datatable(Kmt)
                Dim mzn As New ElleVel.Obredex.Data.Eta.Mizan(Kmt)
                ' With no rows the loop body does not run, and no balance is refreshed.
                For i = 0 To StokTbl.Rows.Count - 1
                    mzn.Stok(StokTbl(i)(0).ToString, HedefSirket.ToString)
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Inserts the STKFIS header from the single FATFIS row and returns the target number. It
        ''' writes a company log entry even if the source header is missing and the insert affects
        ''' no row.
        ''' </summary>
        Public Function StokFis() As Integer
            Try
                ' Totals are renamed by position: FATFISBRUTTOPLAM goes to STKFISTOPBTUT,
                ' GENINDTOP to TOPISK, KDVMATRAHI to TOPNTUT, KDVTUTARI to TOPKDV, MALTOP to
                ' TOPKTUT and GENDOVTOP to DOVTOP. FATFISMUHREFNO is copied, while REFNO2 is 0 and
                ' KARDEPO is empty.
                Kmt.CommandText = "INSERT INTO " & HedefSirket & "..STKFIS(STKFISTAR,STKFISREFNO,STKFISTIPI,STKFISGCFLAG,STKFISKAYONC,STKFISDEPO,STKFISOZELFIS,STKFISIADE,STKFISKAYNAK,STKFISCARKOD,STKFISREFNO2,STKFISANADEPO," & vbCrLf &
                                  "STKFISKARDEPO,STKFISOZKOD1,STKFISOZKOD2,STKFISOZKOD3,STKFISACIKLAMA1,STKFISACIKLAMA2,STKFISACIKLAMA3,STKFISEVRAKNO1,STKFISEVRAKNO2,STKFISEVRAKNO3,STKFISDOVTAR," & vbCrLf &
                                  "STKFISPARTIKOD,STKFISMASMER,STKFISTOPBTUT,STKFISTOPISK,STKFISTOPNTUT,STKFISTOPKDV,STKFISTOPKTUT,STKFISSEVNO,STKFISISYKOD,STKFISOTVFLAG,STKFISTOPOTV,STKFISTOPOTUT," & vbCrLf &
                                  "STKFISDOVKOD,STKFISDOVTUR,STKFISDOVKUR,STKFISDOVTOP,STKFISTRNTAR,STKFISTRNREFNO,STKFISTRNTIPI,STKFISDISTIP,STKFISDISKOD,STKFISMUHREFNO)" & vbCrLf &
                                  " " & vbCrLf &
                                  " SELECT FATFISTAR,'" & HedefRefNo & "' FATFISREFNO," & HedefFisTipi & " FATFISTIPI,FATFISGCFLAG,FATFISKAYONC,FATFISDEPOFLAG,FATFISOZELFIS,FATFISIADEFLAG,'" & Kaynak & "' FATFISKAYNAK,FATFISCARKOD,0 FATFISREFNO2,FATFISANADEPO," & vbCrLf &
                                  " '' FATFISKARDEPO,FATFISOZKOD1,FATFISOZKOD2,FATFISOZKOD3,FATFISACIKLAMA1,FATFISACIKLAMA2,FATFISACIKLAMA3,FATFISEVRAKNO1,FATFISEVRAKNO2,FATFISEVRAKNO3,FATFISDOVTAR,FATFISPARTIKOD,FATFISMASMER," & vbCrLf &
                                  "FATFISBRUTTOPLAM FATFISTOPBTUT,FATFISGENINDTOP FATFISTOPISK,FATFISKDVMATRAHI FATFISTOPNTUT,FATFISKDVTUTARI FATFISTOPKDV,FATFISMALTOP FATFISTOPKTUT,FATFISSEVNO,FATFISISYKOD,FATFISOTVFLAG,FATFISTOPOTV,FATFISTOPOTUT,FATFISDOVKOD,FATFISDOVTUR,FATFISDOVKUR,FATFISGENDOVTOP," & vbCrLf &
                                  "FATFISTRNTAR,FATFISTRNREFNO,FATFISTRNTIPI,FATFISDISTIP,FATFISDISKOD,FATFISMUHREFNO FROM " & KaynakSirket & "..FATFIS WHERE FATFISREFNO='" & KaynakRefNo & "'"
                Kmt.ExecuteNonQuery()
                Dim gnl As New ElleVel.Obredex.Data.Eta.Genel(Kmt)
                ' Logs the stock-module target number with the user code held in Islemler.KulKod,
                ' as a voucher-type entry on the voucher subject.
                gnl.SetSirketLog(Obredex.Enums.Moduller.Stok, Islemler.KulKod, HedefRefNo, "", Obredex.Enums.Eta.SirlogKytTipi.Fis, Obredex.Enums.Eta.SirlogKonu.Fis)
                Return HedefRefNo
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Writes the account lines for the FATFIS document. It first inserts one main line for the
        ''' full total, then at most one line for each of the FFTKONU values 2001 and 2002 found in
        ''' FATFISTOPLAM, then refreshes the balance of each account code.
        ''' </summary>
        Public Sub CariHareket()
            Try
                ' The main line gets SIRANO 1, ISTIPNO 1 and ISTIPKOD 'FATURA'. FATFISEVRAKNO1
                ' fills both CARHAREVRAKNO and CARHARACIKLAMA. The flag is flipped: source 1
                ' becomes 2, and anything else becomes 1. FATFISGENTOPLAM is written as both the
                ' amount and the remaining amount, with the paid amount 0.
                Kmt.CommandText = "INSERT INTO " & HedefSirket & "..CARHAR(CARHARTAR,CARHARREFNO,CARHARTIPI,CARHARKAYONC,CARHAROZELFIS,CARHARKAYNAK,CARHARKARREFNO,CARHARMUHREFNO,CARHARCARKOD,CARHARCARUNVAN," & vbCrLf &
                                  "CARHARCARKARSIKOD,CARHARCARKARSIUNVAN,CARHARSIRANO,CARHARISTIPNO,CARHARISTIPKOD,CARHAREVRAKNO,CARHARACIKLAMA,CARHARGCFLAG,CARHARTUTAR," & vbCrLf &
                                  "CARHARDOVKOD,CARHARDOVTUR,CARHARDOVTUTAR,CARHARVADETAR,CARHARVALORTAR,CARHAROZKOD,CARHARCSKENDI,CARHARODENDI,CARHARACIKLAMA1,CARHARACIKLAMA2,CARHARACIKLAMA3," & vbCrLf &
                                  "CARHARMUHKOD,CARHARMASMER,CARHARIADEFLAG,CARHARKDVVADESI,CARHARKDVTUTAR,CARHARTOPREFNO," & vbCrLf &
                                  "CARHARDOVKUR,CARHARODENEN,CARHARKALAN,CARHARODEREFNO,CARHARODESIRANO,CARHARDISTIP,CARHARDISKOD)" & vbCrLf &
                                  "" & vbCrLf &
                                  "SELECT FATFISTAR,'" & HedefRefNo & "' FATFISREFNO,'" & HedefFisTipi & "' FATFISTIPI,FATFISKAYONC,FATFISOZELFIS," & Kaynak & ",0 FATFISKARREFNO,0 FATFISMUHREFNO,FATFISCARKOD,FATFISCARUNVAN," & vbCrLf &
                                  "'' FATFISCARKARSIKOD,'' FATFISCARKARSIUNVAN,1 FATFISSIRANO,1 FATFISISTIPNO,'FATURA' FATFISISTIPKOD,FATFISEVRAKNO1,FATFISEVRAKNO1,CASE WHEN FATFISGCFLAG=1 THEN 2 ELSE 1 END FATFISGCFLAG," & vbCrLf &
                                  "FATFISGENTOPLAM FATFISTUTAR," & vbCrLf &
                                  "FATFISDOVKOD,FATFISDOVTUR,FATFISGENDOVTOP FATFISDOVTUTAR,FATFISVADETAR,'' FATFISVALORTAR,'' FATFISOZKOD,0 FATFISCSKENDI,0 FATFISODENDI,FATFISACIKLAMA1,FATFISACIKLAMA2,FATFISACIKLAMA3," & vbCrLf &
                                  "''FATFISMUHKOD,FATFISMASMER,FATFISIADEFLAG,FATFISKDVVADETAR,FATFISKDVTUTARI,0 FATFISTOPREFNO," & vbCrLf &
                                  "FATFISDOVKUR,0 FATFISODENEN,FATFISGENTOPLAM FATFISKALAN,0 FATFISODEREFNO,0 FATFISODESIRANO,FATFISDISTIP,FATFISDISKOD" & vbCrLf &
                                  "FROM " & KaynakSirket & "..FATFIS WHERE FATFISREFNO='" & KaynakRefNo & "'"
                Kmt.ExecuteNonQuery()

                ' SIRANO counter for this document. The main line already holds 1, and each extra
                ' line adds one before its insert. With both totals present the extra lines get 2
                ' and 3. With only 2002 present it gets 2.
                Dim sirasi As Integer = 1
                ' TOP 1 means that only the first FATFISTOPLAM row for subject 2001 is used, even
                ' if several exist.
                Kmt.CommandText = "select TOP 1 FFTTUTAR,FFTTAMSAYI2 from " & KaynakSirket & "..FATFISTOPLAM WHERE FFTREFNO='" & KaynakRefNo & "' and FFTKONU=2001"
                Dim rdr = Kmt.ExecuteReader()
                If rdr.Read Then
                    ' A stored 6 is written as 8, and every other value is kept. For example, 6
                    ' becomes 8 and 2 stays 2. A DBNull gives an empty string, which CInt rejects
                    ' with an exception.
                    Dim FFTTAMSAYI As Integer = If(CInt(rdr("FFTTAMSAYI2").ToString) = 6, 8, CInt(rdr("FFTTAMSAYI2").ToString))
                    ' The decimal is parsed from its string form using the current culture, and an
                    ' empty value throws.
                    Dim FFTTUTAR As Decimal = rdr("FFTTUTAR").ToString
                    ' The reader must be closed here, before the next ExecuteNonQuery on the same
                    ' command. SqlClient refuses a new command on a connection with an open reader
                    ' unless multiple active result sets are enabled.
                    rdr.Close()
                    sirasi = sirasi + 1
                    ' The flag CASE here is the reverse of the main line's: a source flag of 1
                    ' gives 1 here and 2 on the main line. The paid amount is the FATFISTOPLAM
                    ' amount and the remainder is 0. ISTIPNO 2 selects the label 'NAKİT', and any
                    ' other value selects 'KREDİ KARTI'. KAYNAK is copied from FATFISKAYNAK rather
                    ' than from Kaynak.
                    Kmt.CommandText = "INSERT INTO " & HedefSirket & "..CARHAR(CARHARTAR,CARHARREFNO,CARHARTIPI,CARHARKAYONC,CARHAROZELFIS,CARHARKAYNAK,CARHARKARREFNO,CARHARMUHREFNO,CARHARCARKOD,CARHARCARUNVAN," & vbCrLf &
                                  "CARHARCARKARSIKOD,CARHARCARKARSIUNVAN,CARHARSIRANO,CARHARISTIPNO,CARHARISTIPKOD,CARHAREVRAKNO,CARHARACIKLAMA,CARHARGCFLAG,CARHARTUTAR," & vbCrLf &
                                  "CARHARDOVKOD,CARHARDOVTUR,CARHARDOVTUTAR,CARHARVADETAR,CARHARVALORTAR,CARHAROZKOD,CARHARCSKENDI,CARHARODENDI,CARHARACIKLAMA1,CARHARACIKLAMA2,CARHARACIKLAMA3," & vbCrLf &
                                  "CARHARMUHKOD,CARHARMASMER,CARHARIADEFLAG,CARHARKDVVADESI,CARHARKDVTUTAR,CARHARTOPREFNO," & vbCrLf &
                                  "CARHARDOVKUR,CARHARODENEN,CARHARKALAN,CARHARODEREFNO,CARHARODESIRANO,CARHARDISTIP,CARHARDISKOD)" & vbCrLf &
                                  "" & vbCrLf &
                                  "SELECT FATFISTAR,'" & HedefRefNo & "' FATFISREFNO,'" & HedefFisTipi & "' FATFISTIPI,FATFISKAYONC,FATFISOZELFIS,FATFISKAYNAK,0 FATFISKARREFNO,0 FATFISMUHREFNO,FATFISCARKOD,FATFISCARUNVAN," & vbCrLf &
                                  "'' FATFISCARKARSIKOD,'' FATFISCARKARSIUNVAN,'" & sirasi & "' FATFISSIRANO,'" & FFTTAMSAYI & "' FATFISISTIPNO,'" & If(FFTTAMSAYI = 2, "NAKİT", "KREDİ KARTI") & "' FATFISISTIPKOD,FATFISEVRAKNO1,FATFISEVRAKNO1,CASE WHEN FATFISGCFLAG=1 THEN 1 ELSE 2 END FATFISGCFLAG," & vbCrLf &
                                  "'" & FFTTUTAR.ToString.Replace(",", ".") & "' FATFISTUTAR," & vbCrLf &
                                  "FATFISDOVKOD,FATFISDOVTUR,FATFISGENDOVTOP FATFISDOVTUTAR,FATFISVADETAR,'' FATFISVALORTAR,'' FATFISOZKOD,0 FATFISCSKENDI,0 FATFISODENDI,FATFISACIKLAMA1,FATFISACIKLAMA2,FATFISACIKLAMA3," & vbCrLf &
                                  "''FATFISMUHKOD,FATFISMASMER,FATFISIADEFLAG,FATFISKDVVADETAR,FATFISKDVTUTARI,0 FATFISTOPREFNO," & vbCrLf &
                                  "FATFISDOVKUR,'" & FFTTUTAR.ToString.Replace(",", ".") & "' FATFISODENEN,0 FATFISKALAN,0 FATFISODEREFNO,0 FATFISODESIRANO,FATFISDISTIP,FATFISDISKOD " & vbCrLf &
                                  "FROM " & KaynakSirket & "..FATFIS WHERE FATFISREFNO='" & KaynakRefNo & "'"
                    ' Example of the amount text: under a culture with a comma decimal separator,
                    ' 1250,50 is written as '1250.50' after Replace, so SQL Server can convert it.
                    Kmt.ExecuteNonQuery()
                Else
                    ' Closes the unused reader when subject 2001 has no row, so the next query can
                    ' run.
                    rdr.Close()
                End If
                ' Same lookup for subject 2002, handled like 2001 except for the two differences
                ' noted below.
                Kmt.CommandText = "select TOP 1 FFTTUTAR,FFTTAMSAYI2 from " & KaynakSirket & "..FATFISTOPLAM WHERE FFTREFNO='" & KaynakRefNo & "' and FFTKONU=2002"
                rdr = Kmt.ExecuteReader()
                If rdr.Read Then
                    ' Unlike the 2001 branch, no 6 to 8 mapping is applied here. The string
                    ' converts to Integer implicitly.
                    Dim FFTTAMSAYI As Integer = rdr("FFTTAMSAYI2").ToString
                    Dim FFTTUTAR As Decimal = rdr("FFTTUTAR").ToString
                    rdr.Close()
                    sirasi = sirasi + 1
                    ' Matches the 2001 insert except that any ISTIPNO other than 2 selects the
                    ' label 'KREDİ'.
                    Kmt.CommandText = "INSERT INTO " & HedefSirket & "..CARHAR(CARHARTAR,CARHARREFNO,CARHARTIPI,CARHARKAYONC,CARHAROZELFIS,CARHARKAYNAK,CARHARKARREFNO,CARHARMUHREFNO,CARHARCARKOD,CARHARCARUNVAN," & vbCrLf &
                                  "CARHARCARKARSIKOD,CARHARCARKARSIUNVAN,CARHARSIRANO,CARHARISTIPNO,CARHARISTIPKOD,CARHAREVRAKNO,CARHARACIKLAMA,CARHARGCFLAG,CARHARTUTAR," & vbCrLf &
                                  "CARHARDOVKOD,CARHARDOVTUR,CARHARDOVTUTAR,CARHARVADETAR,CARHARVALORTAR,CARHAROZKOD,CARHARCSKENDI,CARHARODENDI,CARHARACIKLAMA1,CARHARACIKLAMA2,CARHARACIKLAMA3," & vbCrLf &
                                  "CARHARMUHKOD,CARHARMASMER,CARHARIADEFLAG,CARHARKDVVADESI,CARHARKDVTUTAR,CARHARTOPREFNO," & vbCrLf &
                                  "CARHARDOVKUR,CARHARODENEN,CARHARKALAN,CARHARODEREFNO,CARHARODESIRANO,CARHARDISTIP,CARHARDISKOD)" & vbCrLf &
                                  "" & vbCrLf &
                                  "SELECT FATFISTAR,'" & HedefRefNo & "' FATFISREFNO,'" & HedefFisTipi & "' FATFISTIPI,FATFISKAYONC,FATFISOZELFIS,FATFISKAYNAK,0 FATFISKARREFNO,0 FATFISMUHREFNO,FATFISCARKOD,FATFISCARUNVAN," & vbCrLf &
                                  "'' FATFISCARKARSIKOD,'' FATFISCARKARSIUNVAN,'" & sirasi & "' FATFISSIRANO,'" & FFTTAMSAYI & "' FATFISISTIPNO,'" & If(FFTTAMSAYI = 2, "NAKİT", "KREDİ") & "' FATFISISTIPKOD,FATFISEVRAKNO1,FATFISEVRAKNO1,CASE WHEN FATFISGCFLAG=1 THEN 1 ELSE 2 END FATFISGCFLAG," & vbCrLf &
                                  "'" & FFTTUTAR.ToString.Replace(",", ".") & "' FATFISTUTAR," & vbCrLf &
                                  "FATFISDOVKOD,FATFISDOVTUR,FATFISGENDOVTOP FATFISDOVTUTAR,FATFISVADETAR,'' FATFISVALORTAR,'' FATFISOZKOD,0 FATFISCSKENDI,0 FATFISODENDI,FATFISACIKLAMA1,FATFISACIKLAMA2,FATFISACIKLAMA3," & vbCrLf &
                                  "''FATFISMUHKOD,FATFISMASMER,FATFISIADEFLAG,FATFISKDVVADETAR,FATFISKDVTUTARI,0 FATFISTOPREFNO," & vbCrLf &
                                  "FATFISDOVKUR,'" & FFTTUTAR.ToString.Replace(",", ".") & "' FATFISODENEN,0 FATFISKALAN,0 FATFISODEREFNO,0 FATFISODESIRANO,FATFISDISTIP,FATFISDISKOD " & vbCrLf &
                                  "FROM " & KaynakSirket & "..FATFIS WHERE FATFISREFNO='" & KaynakRefNo & "'"
                    Kmt.ExecuteNonQuery()
                Else
                    ' Closes the unused reader when subject 2002 has no row.
                    rdr.Close()
                End If

                Dim CarTbl As New DataTable
                ' Groups by account code, so the main line and the payment lines of the same
                ' account trigger a single Mizan.Cari call.
                Kmt.CommandText = "select CARHARCARKOD FROM " & HedefSirket & "..CARHAR WITH(NOLOCK) WHERE CARHARREFNO='" & HedefRefNo & "' GROUP BY CARHARCARKOD"
                CarTbl = DataFill.Datatable(Kmt)
                Dim mzn As New ElleVel.Obredex.Data.Eta.Mizan(Kmt)
                For i = 0 To CarTbl.Rows.Count - 1
                    mzn.Cari(CarTbl(i)(0).ToString, HedefSirket)
                Next

            Catch ex As Exception
                ' The new message appends the SQL text that was last set on Kmt, so the failing
                ' statement can be seen in the error.
                Throw New Exception(ex.Message & vbCrLf & Kmt.CommandText)
            End Try
        End Sub

        ''' <summary>
        ''' Inserts the CARFIS header from FATFIS and logs it under the account module. It returns
        ''' the same target number as the stock methods.
        ''' </summary>
        Public Function CariFis() As Integer
            Try
                ' The numbers are set into T-SQL INT variables from quoted literals, which SQL
                ' Server converts. Example of the totals: a flag of 2 with FATFISGENTOPLAM 1000
                ' gives BORCTOP 1000 and ALACAKTOP 0. A flag of 1 gives the reverse, and any other
                ' flag leaves both at 0. The currency totals follow the same rule using
                ' FATFISGENDOVTOP. MUHREFNO is copied from the source.
                Kmt.CommandText = "declare @CARFISTIP INT,@CARREFNO INT,@FATREFNO INT" & vbCrLf &
                                  "set @CARFISTIP='" & HedefFisTipi & "'" & vbCrLf &
                                  "set @CARREFNO='" & HedefRefNo & "'" & vbCrLf &
                                  "set @FATREFNO='" & KaynakRefNo & "'" & vbCrLf &
                                  "INSERT INTO " & HedefSirket & "..CARFIS(CARFISTAR,CARFISREFNO,CARFISTIPI,CARFISKAYONC,CARFISOZELFIS,CARFISKAYNAK,CARFISKARREFNO,CARFISMUHREFNO," & vbCrLf &
                                  "CARFISCARKOD,CARFISCARUNVAN,CARFISCARKARSIKOD,CARFISCARKARSIUNVAN,CARFISOZKOD1,CARFISOZKOD2,CARFISOZKOD3," & vbCrLf &
                                  "CARFISACIKLAMA1,CARFISACIKLAMA2,CARFISACIKLAMA3,CARFISEVRAKNO1,CARFISEVRAKNO2,CARFISEVRAKNO3,CARFISDOVTAR," & vbCrLf &
                                  "CARFISBORCTOP,CARFISALACAKTOP,CARFISDOVBORCTOP,CARFISDOVALACAKTOP,CARFISHAZKOD,CARFISHAZTAR,CARFISHAZNOT,CARFISKONTKOD," & vbCrLf &
                                  "CARFISKONTTAR,CARFISKONTNOT,CARFISONAYKOD,CARFISONAYTAR,CARFISONAYNOT,CARFISMASMER,CARFISTOPREFNO,CARFISSEVNO,CARFISISYKOD," & vbCrLf &
                                  "CARFISDOVKOD,CARFISDOVTUR,CARFISDOVKUR,CARFISKARTDOVTOP,CARFISTRNTAR,CARFISTRNREFNO,CARFISTRNTIPI)" & vbCrLf &
                                  "" & vbCrLf &
                                  "SELECT FATFISTAR,@CARREFNO FATFISREFNO,@CARFISTIP FATFISTIPI,FATFISKAYONC,FATFISOZELFIS," & Kaynak & ",0 FATFISKARREFNO,FATFISMUHREFNO," & vbCrLf &
                                  "FATFISCARKOD,FATFISCARUNVAN,'' FATFISCARKARSIKOD,'' FATFISCARKARSIUNVAN,FATFISOZKOD1,FATFISOZKOD2,FATFISOZKOD3," & vbCrLf &
                                  "FATFISACIKLAMA1,FATFISACIKLAMA2,FATFISACIKLAMA3,FATFISEVRAKNO1,FATFISEVRAKNO2,FATFISEVRAKNO3,FATFISDOVTAR," & vbCrLf &
                                  "CASE WHEN FATFISGCFLAG=2 THEN FATFISGENTOPLAM ELSE 0 END FATFISBORCTOP,CASE WHEN FATFISGCFLAG=1 THEN FATFISGENTOPLAM ELSE 0 END FATFISALACAKTOP," & vbCrLf &
                                  "CASE WHEN FATFISGCFLAG=2 THEN FATFISGENDOVTOP ELSE 0 END  FATFISDOVBORCTOP,CASE WHEN FATFISGCFLAG=1 THEN FATFISGENDOVTOP ELSE 0 END FATFISDOVALACAKTOP,FATFISHAZKOD,FATFISHAZTAR,FATFISHAZNOT,FATFISKONTKOD," & vbCrLf &
                                  "FATFISKONTTAR,FATFISKONTNOT,FATFISONAYKOD,FATFISONAYTAR,FATFISONAYNOT,FATFISMASMER,0 FATFISTOPREFNO,FATFISSEVNO,FATFISISYKOD," & vbCrLf &
                                  "FATFISDOVKOD,FATFISDOVTUR,FATFISDOVKUR,0 FATFISKARTDOVTOP,FATFISTRNTAR,FATFISTRNREFNO,FATFISTRNTIPI FROM " & KaynakSirket & "..FATFIS WITH(NOLOCK)" & vbCrLf &
                                  "WHERE FATFISREFNO=@FATREFNO"
                Kmt.ExecuteNonQuery()
                Dim gnl As New ElleVel.Obredex.Data.Eta.Genel(Kmt)
                ' Same log call as StokFis, but under the account module.
                gnl.SetSirketLog(Obredex.Enums.Moduller.Cari, Islemler.KulKod, HedefRefNo, "", Obredex.Enums.Eta.SirlogKytTipi.Fis, Obredex.Enums.Eta.SirlogKonu.Fis)
                Return HedefRefNo
            Catch ex As Exception
                Throw
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Converts one IRSFIS header and its IRSHAR lines into STKHAR and STKFIS rows. It has no
    ''' account methods. Its constructor reserves a number from the stock counter exactly as
    ''' Fatura's does.
    ''' </summary>
    Public Class Irsaliye
        Inherits Convert

        Public Sub New(_Kmt As SqlClient.SqlCommand, _KaynakSirket As String, _KaynakRefNo As Integer, _HedefSirket As String, _HedefRefNo As Integer, _HedefFisTipi As Integer, _Kaynak As Obredex.Enums.Moduller)
            Kmt = _Kmt
            KaynakSirket = _KaynakSirket
            KaynakRefNo = _KaynakRefNo
            HedefSirket = _HedefSirket
            HedefRefNo = _HedefRefNo
            HedefFisTipi = _HedefFisTipi
            Kaynak = _Kaynak
            Dim gnl As New ElleVel.Obredex.Data.Eta.Genel(Kmt)
            ' Worked example: if the counter reads 120, this instance writes 120 and the counter
            ' is stored as 121.
            If HedefRefNo = 0 Then
                HedefRefNo = gnl.GetEtaRefNo(Obredex.Enums.Moduller.Stok)
                gnl.SetEtaRefNo(Obredex.Enums.Moduller.Stok, HedefRefNo + 1)
            End If
        End Sub

        Public Sub StokHareket()
            Try
                ' The multi-line string puts line breaks into the SQL, which SQL Server ignores.
                ' The columns again pair by position. Unlike Fatura, DEPO, OZELFIS, REFNO2 and
                ' KARDEPO are not listed, so they take the table defaults. IRSHARSIRANO is copied
                ' into STKHARSIRANO, and the source number is compared without quotes.
                Kmt.CommandText = "INSERT INTO " & HedefSirket & "..STKHAR(STKHARTAR,STKHARREFNO,STKHARTIPI,STKHARGCFLAG,STKHARKAYONC,
STKHARKAYNAK,STKHARIADE,STKHARCARKOD,STKHARSIRANO,STKHARSTKKOD,STKHARSTKCINS,
STKHARSTKBRM,STKHARANADEPO,STKHARBARKOD,STKHAROZDESKOD,STKHARBENZERKOD,STKHARMIKTAR,STKHARMIKTAR2,STKHARMIKTAR3,STKHARMIKTAR4,STKHARMIKTAR5,
STKHARFIYTIP,STKHARFIYAT,STKHARTUTAR,STKHARDOVKOD,STKHARDOVTUR,STKHARDOVTUTAR,STKHAROZKOD,STKHARACIKLAMA,STKHARKDVYUZ,
STKHARISKYUZ1,STKHARISKYUZ2,STKHARISKYUZ3,STKHARISKYUZ4,STKHARISKYUZ5,STKHARISKYTUT1,STKHARISKYTUT2,STKHARISKYTUT3,STKHARISKYTUT4,STKHARISKYTUT5,
STKHARISKGTUT1,STKHARISKGTUT2,STKHARISKGTUT3,STKHARISKGTUT4,STKHARISKGTUT5,STKHARDIGERIND,STKHARTOPLAMIND,STKHARKDVMATRAH,STKHARKDVTUTAR,STKHARTOPLAMTUT,
STKHARVADETAR,STKHARACIKLAMA1,STKHARACIKLAMA2,STKHARACIKLAMA3,STKHARPARTINO,STKHARMASMER,STKHARSERINO1,STKHARSERINO2,STKHARRB1,STKHARRB2,STKHARRB3,STKHARRB4,
STKHARRB5,STKHARTOPLAMMAS,STKHARNETTUTAR,STKHARNETFIYAT,STKHARMALIYET,STKHAROTVMATRAH,STKHAROTVORAN,STKHAROTVFIYAT,STKHARTOPOTV,
STKHAROTVTUTAR,STKHARDOVFIYAT,STKHAREBTEN,STKHAREBTBOY,STKHAREBTYUK,STKHAREBTHCM,STKHAREBTAGR,STKHAREKCHAR1,STKHAREKCHAR2,
STKHAREKINT1,STKHAREKINT2,STKHAREKDATE1,STKHAREKDATE2,STKHAREKTUT1,STKHAREKTUT2,STKHAREKMIK1,STKHAREKMIK2,STKHAREKDOVTUT1,STKHAREKDOVTUT2,STKHAREKORAN1,STKHAREKORAN2,
STKHARDOVKUR,STKHARDISTIP,STKHARDISKOD)
	
SELECT IRSHARTAR," & HedefRefNo & " IRSHARREFNO," & HedefFisTipi & " IRSHARTIPI,IRSHARGCFLAG,IRSHARKAYONC,
'" & Kaynak & "' IRSHARKAYNAK,IRSHARIADE,IRSHARCARKOD,IRSHARSIRANO,IRSHARSTKKOD,IRSHARSTKCINS,
IRSHARSTKBRM,IRSHARDEPOKOD,IRSHARBARKOD,IRSHAROZDESKOD,IRSHARBENZERKOD,IRSHARMIKTAR,IRSHARMIKTAR2,IRSHARMIKTAR3,IRSHARMIKTAR4,IRSHARMIKTAR5,
IRSHARFIYTIP,IRSHARFIYAT,IRSHARTUTAR,IRSHARDOVKOD,IRSHARDOVTUR,IRSHARDOVTUTAR,IRSHAROZKOD,IRSHARACIKLAMA,IRSHARKDVYUZ,
IRSHARISKYUZ1,IRSHARISKYUZ2,IRSHARISKYUZ3,IRSHARISKYUZ4,IRSHARISKYUZ5,IRSHARISKYTUT1,IRSHARISKYTUT2,IRSHARISKYTUT3,IRSHARISKYTUT4,IRSHARISKYTUT5,
IRSHARISKGTUT1,IRSHARISKGTUT2,IRSHARISKGTUT3,IRSHARISKGTUT4,IRSHARISKGTUT5,IRSHARDIGERIND,IRSHARTOPLAMIND,IRSHARKDVMATRAH,IRSHARKDVTUTAR,IRSHARTOPLAMTUT,
IRSHARVADETAR,IRSHARACIKLAMA1,IRSHARACIKLAMA2,IRSHARACIKLAMA3,IRSHARPARTINO,IRSHARMASMER,IRSHARSERINO1,IRSHARSERINO2,IRSHARRB1,IRSHARRB2,IRSHARRB3,IRSHARRB4,
IRSHARRB5,IRSHARTOPLAMMAS,IRSHARNETTUTAR,IRSHARNETFIYAT,IRSHARMALIYET,IRSHAROTVMATRAH,IRSHAROTVORAN,IRSHAROTVFIYAT,IRSHARTOPOTV,
IRSHAROTVTUTAR,IRSHARDOVFIYAT,IRSHAREBTEN,IRSHAREBTBOY,IRSHAREBTYUK,IRSHAREBTHCM,IRSHAREBTAGR,IRSHAREKCHAR1,IRSHAREKCHAR2,
IRSHAREKINT1,IRSHAREKINT2,IRSHAREKDATE1,IRSHAREKDATE2,IRSHAREKTUT1,IRSHAREKTUT2,IRSHAREKMIK1,IRSHAREKMIK2,IRSHAREKDOVTUT1,IRSHAREKDOVTUT2,IRSHAREKORAN1,IRSHAREKORAN2,
IRSHARDOVKUR,IRSHARDISTIP,IRSHARDISKOD FROM " & KaynakSirket & "..IRSHAR WHERE IRSHARREFNO=" & KaynakRefNo & " AND IRSHARKODTIP=1 ORDER BY IRSHARSIRANO"
                Kmt.ExecuteNonQuery()

                Dim StokTbl As New DataTable
                ' Collects the distinct stock codes on the target number, including rows that
                ' existed before this call, for the balance refresh below.
                Kmt.CommandText = "SELECT STKHARSTKKOD FROM " & HedefSirket & "..STKHAR WITH(NOLOCK) WHERE STKHARREFNO='" & HedefRefNo & "' GROUP BY STKHARSTKKOD"
                StokTbl = DataFill.Datatable(Kmt)
                Dim mzn As New ElleVel.Obredex.Data.Eta.Mizan(Kmt)
                ' One Mizan.Stok call per distinct code. An empty result means no call is made.
                For i = 0 To StokTbl.Rows.Count - 1
                    mzn.Stok(StokTbl(i)(0).ToString, HedefSirket.ToString)
                Next
            Catch ex As Exception
                Throw
            End Try
        End Sub

        Public Function StokFis() As Integer
            Try
                ' Maps totals the same way as Fatura.StokFis, with IRSFISBRUTTOPLAM going to
                ' TOPBTUT and so on. STKFISMUHREFNO is always written as 0 instead of being
                ' copied.
                Kmt.CommandText = "INSERT INTO " & HedefSirket & "..STKFIS(STKFISTAR,STKFISREFNO,STKFISTIPI,STKFISGCFLAG,STKFISKAYONC,STKFISDEPO,STKFISOZELFIS,
STKFISIADE,STKFISKAYNAK,STKFISCARKOD,STKFISREFNO2,STKFISANADEPO,STKFISKARDEPO,STKFISOZKOD1,STKFISOZKOD2,STKFISOZKOD3,
STKFISACIKLAMA1,STKFISACIKLAMA2,STKFISACIKLAMA3,STKFISEVRAKNO1,STKFISEVRAKNO2,STKFISEVRAKNO3,STKFISDOVTAR,STKFISPARTIKOD,
STKFISMASMER,STKFISTOPBTUT,STKFISTOPISK,STKFISTOPNTUT,STKFISTOPKDV,STKFISTOPKTUT,STKFISSEVNO,STKFISISYKOD,STKFISOTVFLAG,
STKFISTOPOTV,STKFISTOPOTUT,STKFISDOVKOD,STKFISDOVTUR,STKFISDOVKUR,STKFISDOVTOP,STKFISTRNTAR,STKFISTRNREFNO,STKFISTRNTIPI,STKFISDISTIP,STKFISDISKOD,STKFISMUHREFNO)

SELECT IRSFISTAR," & HedefRefNo & " IRSFISREFNO," & HedefFisTipi & " IRSFISTIPI,IRSFISGCFLAG,IRSFISKAYONC,IRSFISDEPOFLAG,IRSFISOZELFIS,IRSFISIADEFLAG,'" & Kaynak & "' IRSFISKAYNAK,
IRSFISCARKOD,0 IRSFISREFNO2,IRSFISANADEPO,'' IRSFISKARDEPO,IRSFISOZKOD1,IRSFISOZKOD2,IRSFISOZKOD3,
IRSFISACIKLAMA1,IRSFISACIKLAMA2,IRSFISACIKLAMA3,IRSFISEVRAKNO1,IRSFISEVRAKNO2,IRSFISEVRAKNO3,IRSFISDOVTAR,
IRSFISPARTIKOD,IRSFISMASMER,IRSFISBRUTTOPLAM IRSFISTOPBTUT,IRSFISGENINDTOP IRSFISTOPISK,IRSFISKDVMATRAHI IRSFISTOPNTUT,IRSFISKDVTUTARI IRSFISTOPKDV,IRSFISMALTOP IRSFISTOPKTUT,IRSFISSEVNO,
IRSFISISYKOD,IRSFISOTVFLAG,IRSFISTOPOTV,IRSFISTOPOTUT,IRSFISDOVKOD,IRSFISDOVTUR,IRSFISDOVKUR,IRSFISGENDOVTOP,IRSFISTRNTAR,
IRSFISTRNREFNO,IRSFISTRNTIPI,IRSFISDISTIP,IRSFISDISKOD,0 MUHREF FROM " & KaynakSirket & "..IRSFIS WHERE IRSFISREFNO='" & KaynakRefNo & "'"
                Kmt.ExecuteNonQuery()
                Dim gnl As New ElleVel.Obredex.Data.Eta.Genel(Kmt)
                ' Logs the stock-module target number for this user before returning it.
                gnl.SetSirketLog(Obredex.Enums.Moduller.Stok, Islemler.KulKod, HedefRefNo, "", Obredex.Enums.Eta.SirlogKytTipi.Fis, Obredex.Enums.Eta.SirlogKonu.Fis)
                Return HedefRefNo
            Catch ex As Exception
                Throw
            End Try
        End Function

    End Class

    ''' <summary>
    ''' This converts a cash voucher into an account voucher with its lines. The number and type are
    ''' kept in private fields, and the company names and source number in the inherited ones.
    ''' </summary>
    Public Class Kasa
        Inherits Convert

        ''' <summary>
        ''' These private fields hide the inherited HedefFisTipi and HedefRefNo inside this class.
        ''' </summary>
        Private Shadows HedefFisTipi As Integer = 0
        ''' <summary>
        ''' Within Kasa, HedefRefNo and HedefFisTipi refer to these fields, so Convert's properties
        ''' of the same name are never set by this class.
        ''' </summary>
        Private Shadows HedefRefNo As Integer = 0
        ''' <summary>
        ''' Kasa runs all its SQL on this private command. It does not assign the inherited Kmt.
        ''' </summary>
        Private Komut As SqlClient.SqlCommand
        ''' <summary>
        ''' Filled by Cari from the first KASAHAR row of the source voucher. CariFis writes these
        ''' into the header's account columns.
        ''' </summary>
        Private CarKod As String = ""
        Private CarUnvan As String = ""
        ''' <summary>
        ''' When True, Cari writes the target number back into KASFISTOPCARREFNO and
        ''' KASHARTOPCARREFNO of the source voucher.
        ''' </summary>
        Private KasFisCarRefYaz As Boolean = False
        ''' <summary>
        ''' When True, Cari refreshes the account balance of CarKod through Mizan after the rows are
        ''' written.
        ''' </summary>
        Private KartHareket As Boolean = False

        ''' <summary>
        ''' Only stores the arguments. No counter is read here, and the voucher type is not a
        ''' parameter. Cari reads both once it finds the source voucher.
        ''' </summary>
        Public Sub New(_Kmt As SqlClient.SqlCommand, _KaynakSirket As String, _KaynakRefNo As Integer, _HedefSirket As String, _HedefRefNo As Integer, _KasFisCarRefYaz As Boolean, _KartHareket As Boolean)
            Komut = _Kmt
            KaynakSirket = _KaynakSirket
            KaynakRefNo = _KaynakRefNo
            HedefSirket = _HedefSirket
            HedefRefNo = _HedefRefNo
            KasFisCarRefYaz = _KasFisCarRefYaz
            KartHareket = _KartHareket
        End Sub

        ''' <summary>
        ''' Reads the first line of the source voucher, fixes the account code, title and type, and
        ''' reserves a number if none was given. It then writes the header before the lines,
        ''' optionally writes the number back and refreshes the balance. It returns KaynakRefNo, not
        ''' the target number.
        ''' </summary>
        Public Function Cari() As Integer
            Try
                Dim mzn As New Mizan(Komut)
                ' The correlated subquery maps the line's KASHARTIPI to KASFTCARFTNO in KASFISTIP,
                ' and ISNULL yields 0 when no type row matches. There is no ORDER BY, so the row
                ' read is whichever one the server returns first.
                Komut.CommandText = "select KASHARCARKOD,KASHARCARUNVAN," & vbCrLf &
                                    "ISNULL((SELECT KASFTCARFTNO FROM " & KaynakSirket & "..KASFISTIP WITH(NOLOCK) WHERE KASFTNO=KASHARTIPI),0) KASFTCARFTNO from " & KaynakSirket & "..KASAHAR WITH(NOLOCK) " & vbCrLf &
                                    "WHERE KASHARREFNO='" & KaynakRefNo & "'"
                Dim rdr = Komut.ExecuteReader
                If rdr.Read Then
                    CarKod = rdr("KASHARCARKOD").ToString.Trim
                    CarUnvan = rdr("KASHARCARUNVAN").ToString.Trim
                    ' A string is assigned to an Integer and converted implicitly. For example,
                    ' "0" gives 0.
                    HedefFisTipi = rdr("KASFTCARFTNO").ToString.Trim
                    ' Closed before Genel and the inserts reuse Komut.
                    rdr.Close()
                    ' When no number is given, the current account counter value is used and the
                    ' counter is advanced past it (this overload stores the number after the one
                    ' given), so the next conversion gets a fresh number.
                    If HedefRefNo = 0 Then
                        Dim gnl As New Data.Eta.Genel(Komut)
                        HedefRefNo = gnl.GetEtaRefNo(Enums.Moduller.Cari)
                        gnl.SetEtaRefNo(Enums.Moduller.Cari, HedefRefNo)
                    End If
                    ' The header is inserted before its lines. Both read HedefRefNo, HedefFisTipi,
                    ' CarKod and CarUnvan as set above.
                    CariFis()
                    CariHareket()
                    If KasFisCarRefYaz = True Then
                        ' Two UPDATE statements run in one batch, stamping the same target number
                        ' on the source header and all its lines.
                        Komut.CommandText = "UPDATE " & KaynakSirket & "..KASAFIS SET KASFISTOPCARREFNO='" & HedefRefNo & "' WHERE KASFISREFNO='" & KaynakRefNo & "'" & vbCrLf &
                                            "UPDATE " & KaynakSirket & "..KASAHAR SET KASHARTOPCARREFNO='" & HedefRefNo & "' WHERE KASHARREFNO='" & KaynakRefNo & "'"
                        Komut.ExecuteNonQuery()
                    End If
                    If KartHareket = True Then
                        ' Refreshes only the account taken from the first line, even if other
                        ' lines name different accounts.
                        mzn.Cari(CarKod, HedefSirket)
                    End If
                    Return KaynakRefNo
                End If
                ' Reached only when the source query returns no row. The reader is closed before
                ' the exception is thrown, and the Catch block rethrows it unchanged.
                rdr.Close()
                Throw New Exception("Kasa Fişi Bulunamadı ...")
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Sub CariHareket()
            Try
                ' Doubling quotes keeps a title such as O'NEIL valid inside the SQL literal as
                ' 'O''NEIL'. The numbers are passed as quoted text that SQL Server converts to
                ' INT.
                Komut.CommandText = "DECLARE @CARKOD VARCHAR(40),@CARUNVAN VARCHAR(80),@KASREFNO AS INT,@CARREFNO AS INT,@CARFISTIP INT" & vbCrLf &
                                    "set @CARKOD='" & CarKod.Replace("'", "''") & "'" & vbCrLf &
                                    "set @CARUNVAN='" & CarUnvan.Replace("'", "''") & "'" & vbCrLf &
                                    "set @KASREFNO='" & KaynakRefNo & "'" & vbCrLf &
                                    "set @CARREFNO='" & HedefRefNo & "'" & vbCrLf &
                                    "SET @CARFISTIP='" & HedefFisTipi & "'" & vbCrLf &
                                    "" & vbCrLf &
                                    "INSERT INTO " & HedefSirket & "..CARHAR(CARHARTAR,CARHARREFNO,CARHARTIPI,CARHARKAYONC,CARHAROZELFIS,CARHARKAYNAK,CARHARKARREFNO,CARHARMUHREFNO,CARHARCARKOD,CARHARCARUNVAN," & vbCrLf &
                                    "CARHARCARKARSIKOD,CARHARCARKARSIUNVAN,CARHARSIRANO,CARHARISTIPNO,CARHARISTIPKOD,CARHAREVRAKNO,CARHARACIKLAMA,CARHARGCFLAG,CARHARTUTAR," & vbCrLf &
                                    "CARHARDOVKOD,CARHARDOVTUR,CARHARDOVTUTAR,CARHARVADETAR,CARHARVALORTAR,CARHAROZKOD,CARHARCSKENDI,CARHARODENDI,CARHARACIKLAMA1,CARHARACIKLAMA2,CARHARACIKLAMA3," & vbCrLf &
                                    "CARHARMUHKOD,CARHARMASMER,CARHARIADEFLAG,CARHARKDVVADESI,CARHARKDVTUTAR,CARHARTOPREFNO," & vbCrLf &
                                    "CARHARDOVKUR,CARHARODENEN,CARHARKALAN,CARHARODEREFNO,CARHARODESIRANO,CARHARDISTIP,CARHARDISKOD)" & vbCrLf &
                                    "" & vbCrLf &
                                    "SELECT KASHARTAR,@CARREFNO KASHARREFNO,@CARFISTIP  KASHARTIPI,KASHARKAYONC,KASHAROZELFIS,38 KASHARKAYNAK,0 KASHARKARREFNO,0 KASHARMUHREFNO,KASHARCARKOD,KASHARCARUNVAN," & vbCrLf &
                                    "'' KASHARCARKARSIKOD,'' KASHARCARKARSIUNVAN,1 KASHARSIRANO,KASHARISTIPNO,KASHARISTIPKOD,KASHAREVRAKNO,KASHARACIKLAMA,CASE WHEN KASHARGCFLAG=1 THEN 2 ELSE 1 END KASHARGCFLAG,KASHARTUTAR," & vbCrLf &
                                    "KASHARDOVKOD,KASHARDOVTUR,KASHARDOVTUTAR,KASHARVADETAR,'' KASHARVALORTAR,KASHAROZKOD,0 KASHARCSKENDI,1 KASHARODENDI,KASHARACIKLAMA1,KASHARACIKLAMA2,KASHARACIKLAMA3," & vbCrLf &
                                    "KASHARMUHKOD,KASHARMASMER,0 KASHARIADEFLAG,'' KASHARKDVVADESI,0 KASHARKDVTUTAR,@CARREFNO KASHARTOPREFNO," & vbCrLf &
                                    "KASHARDOVKUR,KASHARTUTAR KASHARODENEN,0 KASHARKALAN,0 KASHARODEREFNO,0 KASHARODESIRANO,KASHARDISTIP,KASHARDISKOD FROM " & KaynakSirket & "..KASAHAR WHERE KASHARREFNO=@KASREFNO AND KASHARCARKOD<>''"
                Komut.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub

        Private Sub CariFis()
            Try
                ' The header takes its account code and title from the first line, not from
                ' KASAFIS. Its totals are those of the account lines written from the cash lines
                ' with an account: a cash debit is an account credit, anything else a debit.
                Dim Hareket As String = " FROM " & KaynakSirket & "..KASAHAR WITH(NOLOCK) WHERE KASHARREFNO=@KASREFNO AND KASHARCARKOD<>'')"
                ' KASFISEVRAKNO1 fills both CARFISEVRAKNO1 and CARFISEVRAKNO2. TOPREFNO is the
                ' target number, and the TRN columns are 0.
                Komut.CommandText = vbCrLf &
                                    "DECLARE @CARKOD VARCHAR(40),@CARUNVAN VARCHAR(80),@KASREFNO AS INT,@CARREFNO AS INT,@CARFISTIP INT" & vbCrLf &
                                    "set @CARKOD='" & CarKod.Replace("'", "''") & "'" & vbCrLf &
                                    "set @CARUNVAN='" & CarUnvan.Replace("'", "''") & "'" & vbCrLf &
                                    "set @KASREFNO='" & KaynakRefNo & "'" & vbCrLf &
                                    "set @CARREFNO='" & HedefRefNo & "'" & vbCrLf &
                                    "SET @CARFISTIP='" & HedefFisTipi & "'" & vbCrLf &
                                    "" & vbCrLf &
                                    "INSERT INTO " & HedefSirket & "..CARFIS(CARFISTAR,CARFISREFNO,CARFISTIPI,CARFISKAYONC,CARFISOZELFIS,CARFISKAYNAK,CARFISKARREFNO,CARFISMUHREFNO," & vbCrLf &
                                    "CARFISCARKOD,CARFISCARUNVAN,CARFISCARKARSIKOD,CARFISCARKARSIUNVAN,CARFISOZKOD1,CARFISOZKOD2,CARFISOZKOD3," & vbCrLf &
                                    "CARFISACIKLAMA1,CARFISACIKLAMA2,CARFISACIKLAMA3,CARFISEVRAKNO1,CARFISEVRAKNO2,CARFISEVRAKNO3,CARFISDOVTAR," & vbCrLf &
                                    "CARFISBORCTOP,CARFISALACAKTOP,CARFISDOVBORCTOP,CARFISDOVALACAKTOP,CARFISHAZKOD,CARFISHAZTAR,CARFISHAZNOT,CARFISKONTKOD," & vbCrLf &
                                    "CARFISKONTTAR,CARFISKONTNOT,CARFISONAYKOD,CARFISONAYTAR,CARFISONAYNOT,CARFISMASMER,CARFISTOPREFNO,CARFISSEVNO,CARFISISYKOD," & vbCrLf &
                                    "CARFISDOVKOD,CARFISDOVTUR,CARFISDOVKUR,CARFISKARTDOVTOP,CARFISTRNTAR,CARFISTRNREFNO,CARFISTRNTIPI)" & vbCrLf &
                                    "" & vbCrLf &
                                    "SELECT KASFISTAR,@CARREFNO KASFISREFNO,@CARFISTIP KASFISTIPI,KASFISKAYONC,KASFISOZELFIS,KASFISKAYNAK,0 KASFISKARREFNO,0 KASFISMUHREFNO," & vbCrLf &
                                    "@CARKOD KASFISCARKOD,@CARUNVAN KASFISCARUNVAN,'' KASFISCARKARSIKOD,'' KASFISCARKARSIUNVAN,KASFISOZKOD1,KASFISOZKOD2,KASFISOZKOD3," & vbCrLf &
                                    "KASFISACIKLAMA1,KASFISACIKLAMA2,KASFISACIKLAMA3,KASFISEVRAKNO1,KASFISEVRAKNO1,KASFISEVRAKNO3,KASFISDOVTAR," & vbCrLf &
                                    "(SELECT ISNULL(SUM(CASE WHEN KASHARGCFLAG=1 THEN 0 ELSE KASHARTUTAR END),0)" & Hareket & " KASFISBORCTOP,(SELECT ISNULL(SUM(CASE WHEN KASHARGCFLAG=1 THEN KASHARTUTAR ELSE 0 END),0)" & Hareket & " KASFISALACAKTOP," & vbCrLf &
                                    "(SELECT ISNULL(SUM(CASE WHEN KASHARGCFLAG=1 THEN 0 ELSE KASHARDOVTUTAR END),0)" & Hareket & " KASFISDOVBORCTOP,(SELECT ISNULL(SUM(CASE WHEN KASHARGCFLAG=1 THEN KASHARDOVTUTAR ELSE 0 END),0)" & Hareket & " KASFISDOVALACAKTOP,KASFISHAZKOD,KASFISHAZTAR,KASFISHAZNOT,KASFISKONTKOD," & vbCrLf &
                                    "KASFISKONTTAR,KASFISKONTNOT,KASFISONAYKOD,KASFISONAYTAR,KASFISONAYNOT,KASFISMASMER,@CARREFNO KASFISTOPREFNO,KASFISSEVNO,KASFISISYKOD," & vbCrLf &
                                    "KASFISDOVKOD,KASFISDOVTUR,KASFISDOVKUR,0 KASFISKARTDOVTOP,0 KASFISTRNTAR,0 KASFISTRNREFNO,0 KASFISTRNTIPI FROM " & KaynakSirket & "..KASAFIS WHERE KASFISREFNO=@KASREFNO " & vbCrLf
                Komut.ExecuteNonQuery()
                Dim gnl As New ElleVel.Obredex.Data.Eta.Genel(Komut)
                ' Logs the account-module target number for this user once the header is written.
                gnl.SetSirketLog(Obredex.Enums.Moduller.Cari, Islemler.KulKod, HedefRefNo, "", Obredex.Enums.Eta.SirlogKytTipi.Fis, Obredex.Enums.Eta.SirlogKonu.Fis)
            Catch ex As Exception
                Throw
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Converts one BANKAFIS voucher into a CARFIS header and one CARHAR line. It follows Kasa's
    ''' flow but uses only lines with BANHARKARTIP=1.
    ''' </summary>
    Public Class Banka
        Inherits Convert
        ''' <summary>
        ''' As in Kasa, these hide the inherited fields, and Cari fills them from the source voucher
        ''' and the counter.
        ''' </summary>
        Private Shadows HedefFisTipi As Integer = 0
        Private Shadows HedefRefNo As Integer = 0
        Private Komut As SqlClient.SqlCommand
        Private CarKod As String = ""
        Private CarUnvan As String = ""
        ''' <summary>
        ''' When True, Cari writes the target number into BANFISTOPCARREFNO and BANHARTOPCARREFNO of
        ''' the source voucher.
        ''' </summary>
        Private BanFisCarRefYaz As Boolean = False
        Private KartHareket As Boolean = False

        ''' <summary>
        ''' Stores the arguments only. The type and number are resolved in Cari.
        ''' </summary>
        Public Sub New(_Kmt As SqlClient.SqlCommand, _KaynakSirket As String, _KaynakRefNo As Integer, _HedefSirket As String, _HedefRefNo As Integer, _BanFisCarRefYaz As Boolean, _KartHareket As Boolean)
            Komut = _Kmt
            KaynakSirket = _KaynakSirket
            KaynakRefNo = _KaynakRefNo
            HedefSirket = _HedefSirket
            HedefRefNo = _HedefRefNo
            BanFisCarRefYaz = _BanFisCarRefYaz
            KartHareket = _KartHareket
        End Sub

        ''' <summary>
        ''' Finds the first line with BANHARKARTIP=1. If one exists, it takes the account, title and
        ''' type, reserves a number when none was given, writes the header and then the line,
        ''' optionally writes the number back, and returns KaynakRefNo.
        ''' </summary>
        Public Function Cari() As Integer
            Try
                Dim mzn As New Mizan(Komut)
                ' BANFTCARFTNO comes from BANFISTIP for the line's BANHARTIPI, or 0 if there is
                ' none. Lines whose KARTIP is not 1 are never read.
                Komut.CommandText = "select BANHARKARTIP,BANHARKARKOD,BANHARKARUNVAN," & vbCrLf &
                                    "ISNULL((SELECT BANFTCARFTNO FROM " & KaynakSirket & "..BANFISTIP WITH(NOLOCK) WHERE BANFTNO=BANHARTIPI),0) BANFTCARFTNO from " & KaynakSirket & "..BANKAHAR WITH(NOLOCK) " & vbCrLf &
                                    "WHERE BANHARKARTIP=1 AND BANHARREFNO='" & KaynakRefNo & "'"
                Dim rdr = Komut.ExecuteReader
                If rdr.Read Then
                    CarKod = rdr("BANHARKARKOD").ToString.Trim
                    CarUnvan = rdr("BANHARKARUNVAN").ToString.Trim
                    HedefFisTipi = rdr("BANFTCARFTNO").ToString.Trim
                    ' Closed before Genel and the inserts reuse Komut.
                    rdr.Close()
                    ' When no number is given, the current account counter value is used and the
                    ' counter is advanced past it (this overload stores the number after the one
                    ' given), so the next conversion gets a fresh number.
                    If HedefRefNo = 0 Then
                        Dim gnl As New Data.Eta.Genel(Komut)
                        HedefRefNo = gnl.GetEtaRefNo(Enums.Moduller.Cari)
                        gnl.SetEtaRefNo(Enums.Moduller.Cari, HedefRefNo)
                    End If
                    ' The header is written first. Both statements use the same HedefRefNo and
                    ' HedefFisTipi.
                    CariFis()
                    CariHareket()
                    If BanFisCarRefYaz = True Then
                        Komut.CommandText = "UPDATE " & KaynakSirket & "..BANKAFIS SET BANFISTOPCARREFNO='" & HedefRefNo & "' WHERE BANFISREFNO='" & KaynakRefNo & "'" & vbCrLf &
                                            "UPDATE " & KaynakSirket & "..BANKAHAR SET BANHARTOPCARREFNO='" & HedefRefNo & "' WHERE BANHARREFNO='" & KaynakRefNo & "'"
                        Komut.ExecuteNonQuery()
                    End If
                    If KartHareket = True Then
                        ' Balance refresh for the single account code read above.
                        mzn.Cari(CarKod, HedefSirket)
                    End If
                    Return KaynakRefNo
                End If
                ' Reached only when no line has KARTIP 1. The exception text includes the lookup
                ' query for diagnosis.
                rdr.Close()
                Throw New Exception("Banka Fişi Bulunamadı ..." & vbCrLf & Komut.CommandText.ToString)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Sub CariHareket()
            Try
                Komut.CommandText = "DECLARE @CARKOD VARCHAR(40),@CARUNVAN VARCHAR(80),@BANREFNO AS INT,@CARREFNO AS INT,@CARFISTIP INT" & vbCrLf &
                                    "set @CARKOD='" & CarKod.Replace("'", "''") & "'" & vbCrLf &
                                    "set @CARUNVAN='" & CarUnvan.Replace("'", "''") & "'" & vbCrLf &
                                    "set @BANREFNO='" & KaynakRefNo & "'" & vbCrLf &
                                    "set @CARREFNO='" & HedefRefNo & "'" & vbCrLf &
                                    "SET @CARFISTIP='" & HedefFisTipi & "'" & vbCrLf &
                                    "" & vbCrLf &
                                    "INSERT INTO  " & HedefSirket & "..CARHAR(CARHARTAR,CARHARREFNO,CARHARTIPI,CARHARKAYONC,CARHAROZELFIS,CARHARKAYNAK,CARHARKARREFNO,CARHARMUHREFNO,CARHARCARKOD,CARHARCARUNVAN," & vbCrLf &
                                    "CARHARCARKARSIKOD,CARHARCARKARSIUNVAN,CARHARSIRANO,CARHARISTIPNO,CARHARISTIPKOD,CARHAREVRAKNO,CARHARACIKLAMA,CARHARGCFLAG,CARHARTUTAR," & vbCrLf &
                                    "CARHARDOVKOD,CARHARDOVTUR,CARHARDOVTUTAR,CARHARVADETAR,CARHARVALORTAR,CARHAROZKOD,CARHARCSKENDI,CARHARODENDI,CARHARACIKLAMA1,CARHARACIKLAMA2,CARHARACIKLAMA3," & vbCrLf &
                                    "CARHARMUHKOD,CARHARMASMER,CARHARIADEFLAG,CARHARKDVVADESI,CARHARKDVTUTAR,CARHARTOPREFNO," & vbCrLf &
                                    "CARHARDOVKUR,CARHARODENEN,CARHARKALAN,CARHARODEREFNO,CARHARODESIRANO,CARHARDISTIP,CARHARDISKOD)" & vbCrLf &
                                    "" & vbCrLf &
                                    "SELECT TOP 1 BANHARTAR,@CARREFNO BANHARREFNO,@CARFISTIP BANHARTIPI,BANHARKAYONC,BANHAROZELFIS,39 BANHARKAYNAK,0 BANHARKARREFNO,0 BANHARMUHREFNO,@CARKOD BANHARCARKOD,@CARUNVAN BANHARCARUNVAN," & vbCrLf &
                                    "'' BANHARCARKARSIKOD,'' BANHARCARKARSIUNVAN,1 BANHARSIRANO,BANHARISTIPNO,BANHARISTIPKOD,BANHAREVRAKNO,BANHARACIKLAMA,CASE WHEN BANHARGCFLAG=1 THEN 2 ELSE 1 END BANHARGCFLAG,BANHARTUTAR," & vbCrLf &
                                    "BANHARDOVKOD,BANHARDOVTUR,BANHARDOVTUTAR,BANHARVADETAR,BANHARVALORTAR,BANHAROZKOD,0 BANHARCSKENDI,1 BANHARODENDI,BANHARACIKLAMA1,BANHARACIKLAMA2,BANHARACIKLAMA3," & vbCrLf &
                                    "'' BANHARMUHKOD,BANHARMASMER,0 BANHARIADEFLAG,0 BANHARKDVVADESI,0 BANHARKDVTUTAR,@CARREFNO BANHARTOPREFNO," & vbCrLf &
                                    "BANHARDOVKUR,BANHARTUTAR BANHARODENEN,0 BANHARKALAN,0 BANHARODEREFNO,0 BANHARODESIRANO,BANHARDISTIP,BANHARDISKOD FROM " & KaynakSirket & "..BANKAHAR WITH(NOLOCK) WHERE BANHARREFNO=@BANREFNO AND BANHARKARTIP=1"
                ' Adds the account line for the bank voucher. Because Cari runs it only after
                ' finding a KARTIP 1 line, one row is expected.
                Komut.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub

        Private Sub CariFis()
            Try
                ' The totals are those of the single account line: a bank debit is an account
                ' credit, anything else a debit. TOPREFNO is set to the target number.
                Dim Hareket As String = " FROM " & KaynakSirket & "..BANKAHAR WITH(NOLOCK) WHERE BANHARREFNO=@BANREFNO AND BANHARKARTIP=1)"
                Komut.CommandText = "DECLARE @CARKOD VARCHAR(40),@CARUNVAN VARCHAR(80),@BANREFNO AS INT,@CARREFNO AS INT,@CARFISTIP INT" & vbCrLf &
                                    "set @CARKOD='" & CarKod.Replace("'", "''") & "'" & vbCrLf &
                                    "set @CARUNVAN='" & CarUnvan.Replace("'", "''") & "'" & vbCrLf &
                                    "set @BANREFNO='" & KaynakRefNo & "'" & vbCrLf &
                                    "set @CARREFNO='" & HedefRefNo & "'" & vbCrLf &
                                    "SET @CARFISTIP='" & HedefFisTipi & "'" & vbCrLf &
                                    "" & vbCrLf &
                                    "INSERT INTO " & HedefSirket & "..CARFIS(CARFISTAR,CARFISREFNO,CARFISTIPI,CARFISKAYONC,CARFISOZELFIS,CARFISKAYNAK,CARFISKARREFNO,CARFISMUHREFNO," & vbCrLf &
                                    "CARFISCARKOD,CARFISCARUNVAN,CARFISCARKARSIKOD,CARFISCARKARSIUNVAN,CARFISOZKOD1,CARFISOZKOD2,CARFISOZKOD3," & vbCrLf &
                                    "CARFISACIKLAMA1,CARFISACIKLAMA2,CARFISACIKLAMA3,CARFISEVRAKNO1,CARFISEVRAKNO2,CARFISEVRAKNO3,CARFISDOVTAR," & vbCrLf &
                                    "CARFISBORCTOP,CARFISALACAKTOP,CARFISDOVBORCTOP,CARFISDOVALACAKTOP,CARFISHAZKOD,CARFISHAZTAR,CARFISHAZNOT,CARFISKONTKOD," & vbCrLf &
                                    "CARFISKONTTAR,CARFISKONTNOT,CARFISONAYKOD,CARFISONAYTAR,CARFISONAYNOT,CARFISMASMER,CARFISTOPREFNO,CARFISSEVNO,CARFISISYKOD," & vbCrLf &
                                    "CARFISDOVKOD,CARFISDOVTUR,CARFISDOVKUR,CARFISKARTDOVTOP,CARFISTRNTAR,CARFISTRNREFNO,CARFISTRNTIPI)" & vbCrLf &
                                    "SELECT BANFISTAR,@CARREFNO BANFISREFNO,@CARFISTIP BANFISTIPI,BANFISKAYONC,BANFISOZELFIS,39 BANFISKAYNAK,0 BANFISKARREFNO,0 BANFISMUHREFNO," & vbCrLf &
                                    "@CARKOD BANFISCARKOD,@CARUNVAN BANFISCARUNVAN,'' BANFISCARKARSIKOD,'' BANFISCARKARSIUNVAN,BANFISOZKOD1,BANFISOZKOD2,BANFISOZKOD3," & vbCrLf &
                                    "BANFISACIKLAMA1,BANFISACIKLAMA2,BANFISACIKLAMA3,BANFISEVRAKNO1,BANFISEVRAKNO1,BANFISEVRAKNO3,BANFISDOVTAR," & vbCrLf &
                                    "(SELECT TOP 1 CASE WHEN BANHARGCFLAG=1 THEN 0 ELSE BANHARTUTAR END" & Hareket & " BANFISBORCTOP,(SELECT TOP 1 CASE WHEN BANHARGCFLAG=1 THEN BANHARTUTAR ELSE 0 END" & Hareket & " BANFISALACAKTOP," & vbCrLf &
                                    "(SELECT TOP 1 CASE WHEN BANHARGCFLAG=1 THEN 0 ELSE BANHARDOVTUTAR END" & Hareket & " BANFISDOVBORCTOP,(SELECT TOP 1 CASE WHEN BANHARGCFLAG=1 THEN BANHARDOVTUTAR ELSE 0 END" & Hareket & " BANFISDOVALACAKTOP,BANFISHAZKOD,BANFISHAZTAR,BANFISHAZNOT,BANFISKONTKOD," & vbCrLf &
                                    "BANFISKONTTAR,BANFISKONTNOT,BANFISONAYKOD,BANFISONAYTAR,BANFISONAYNOT,BANFISMASMER,@CARREFNO BANFISTOPREFNO,BANFISSEVNO,BANFISISYKOD," & vbCrLf &
                                    "BANFISDOVKOD,BANFISDOVTUR,BANFISDOVKUR,0 BANFISKARTDOVTOP,0 BANFISTRNTAR,0 BANFISTRNREFNO,0 BANFISTRNTIPI FROM " & KaynakSirket & "..BANKAFIS WHERE BANFISREFNO=@BANREFNO"
                ' Inserts the header. Unlike Kasa.CariFis, no company log entry is written here.
                Komut.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Inherits Convert and stores its arguments in private fields shaped like Kasa's. Apart from
    ''' the constructor, it contains only the nested Stok class.
    ''' </summary>
    Public Class Siparis
        Inherits Convert

        Private Shadows HedefFisTipi As Integer = 0
        Private Shadows HedefRefNo As Integer = 0
        Private Komut As SqlClient.SqlCommand
        Private CarKod As String = ""
        Private CarUnvan As String = ""
        Private KasFisCarRefYaz As Boolean = False
        Private KartHareket As Boolean = False

        Public Sub New(_Kmt As SqlClient.SqlCommand, _KaynakSirket As String, _KaynakRefNo As Integer, _HedefSirket As String, _HedefRefNo As Integer, _KasFisCarRefYaz As Boolean, _KartHareket As Boolean)
            Komut = _Kmt
            KaynakSirket = _KaynakSirket
            KaynakRefNo = _KaynakRefNo
            HedefSirket = _HedefSirket
            HedefRefNo = _HedefRefNo
            KasFisCarRefYaz = _KasFisCarRefYaz
            KartHareket = _KartHareket
        End Sub

        ''' <summary>
        ''' Stok does not inherit Convert and has a parameterless constructor, so none of the values
        ''' stored by Siparis reach it.
        ''' </summary>
        Public Class Stok

            Public Sub New()

            End Sub

            Public Sub StokHareket()
                Try

                Catch ex As Exception

                End Try

            End Sub

            Public Sub StokFis()
                Try
                Catch ex As Exception

                End Try

            End Sub

        End Class

    End Class

End Class
End Namespace
