' Computes production cost for a stock item and reverses a production operation closure, both
' through the shared command of the partial ManageUretim class. MaliyetHesapla either prices the
' item directly from MaliyetGetir or walks its recipe rows, adding material prices, subcontracted
' operation prices and machine time costs into one MaliyetToplam. OperasyonGeriAl reads the
' closure rows and linked serial numbers first, then deletes the slip's records, releases serials
' that no stock movement still references, removes machine activity and writes a log entry. Every
' statement runs on the caller's command, so both methods take part in whatever connection and
' transaction it carries.
Imports System.Data.SqlClient
Imports ObredexTemel.DB
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Data.Eta
Imports ElleVel.Obredex.Data.PrileZo.Models.UretimFisi
Imports Newtonsoft.Json
Imports ElleVel.Obredex.Data.Uretim

Namespace Data.PrileZo.Manage
Partial Public Class ManageUretim
    Inherits ModelUretimGrup
    ''' <summary>
    ''' Returns a MaliyetToplam whose ToplamMaliyet is the sum of material, subcontract, labour and
    ''' overhead costs for miktar units of stkkod. The SatinalmaMaliyet, IscilikMaliyet,
    ''' GenelUretimMaliyet and ToplamSure fields show parts of that sum. When OprSiraNo is not zero,
    ''' only the operation at that one-based position in each recipe row is costed.
    ''' </summary>
    Public Function MaliyetHesapla(AltSatirlariHesapla As Boolean, stkkod As String, miktar As Decimal, komut As SqlCommand, MdlSartGcFlag As Integer, MdlSartFisTipi As String, MdlSartKaynak As String, MdlSartOperasyon As String, OprSiraNo As Integer) As MaliyetToplam
        Try
            Dim msg As New MaliyetToplam
            Dim MaliyetToplamiAna As Decimal = 0
            Dim DrMlyt As DataRow
            Dim UreticiSayisi As Integer = 0
            ' When the recipe module is off, UreticiSayisi stays 0 and the item is always priced
            ' as a purchased item.
            If Islemler.Config(0).MdlUretimRecete = True Then
                komut.CommandText = "SELECT COUNT(*) FROM " & Islemler.SirketName & "..TURTRECKART WHERE URTRECKOD='" & stkkod.Replace("'", "''") & "' AND URTRECCALFLAG=1 "
                UreticiSayisi = komut.ExecuteScalar
            End If
            ' A zero count means there is no active recipe header, so the price comes from the
            ' first MaliyetGetir row and is multiplied by the requested quantity.
            If UreticiSayisi = 0 Then
                Dim dtMaliyet As DataTable = MaliyetGetir(komut, stkkod, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak, MdlSartOperasyon)
                If dtMaliyet.Rows.Count > 0 Then
                    DrMlyt = dtMaliyet(0)
                    MaliyetToplamiAna += DrMlyt("STKHARFIYAT") * miktar
                    msg.SatinalmaMaliyet = MaliyetToplamiAna
                End If
            Else
                ' With sub-rows, the whole recipe tree is expanded and the quantities along each
                ' path are summed per component and operation. Without them, only the item's own detail rows are read,
                ' and their quantity is replaced by miktar.
                If AltSatirlariHesapla = True Then
                    komut.CommandText = "SELECT URTRECSATIRTIP,URTRECSTKKOD,URTRECSTKCINS,
                                    SUM(URTRECTOPMIKTAR) URTRECMIKTAR,URTRECOPR,URTRECOPRSURE,URTRECSETUPSURE,URTRECISTASYON 
                             FROM " & Islemler.SirketName & "..TRECETEIZLE('" & stkkod.Replace("'", "''") & "') TBL 
                             GROUP BY URTRECSTKKOD,URTRECSTKCINS,URTRECSATIRTIP,URTRECOPR,URTRECOPRSURE,URTRECSETUPSURE,URTRECISTASYON
                             ORDER BY URTRECSATIRTIP"
                Else
                    komut.CommandText = "SELECT * FROM " & Islemler.SirketName & "..TURTRECDETAY 
                   WHERE URTRECSTKKOD='" & stkkod.Replace("'", "''") & "' AND URTRECKOD='" & stkkod.Replace("'", "''") & "'"
                End If
                Dim dt As New DataTable
                Dim dad As New SqlDataAdapter(komut)
                dad.Fill(dt)
                ' Each row is either a material line (URTRECSATIRTIP 1 with a different stock
                ' code) or a line with semicolon-separated operations. A row with neither adds
                ' nothing.
                For i = 0 To dt.Rows.Count - 1
                    Dim urtrecsatirtip As Integer = dt(i)("URTRECSATIRTIP")
                    Dim urtrecstkkod As String = dt(i)("URTRECSTKKOD").ToString
                    Dim urtrecopr As String = dt(i)("URTRECOPR").ToString
                    Dim urtrecoprsure As String = dt(i)("URTRECOPRSURE").ToString
                    Dim urtrecsetupsure As String = dt(i)("URTRECSETUPSURE").ToString
                    Dim urtrecistasyon As String = dt(i)("URTRECISTASYON").ToString
                    ' The value is read through its string form and converted to Decimal. In
                    ' detail-row mode the next line discards it in favour of miktar.
                    Dim urtrecmiktar As Decimal = dt(i)("URTRECMIKTAR").ToString
                    If AltSatirlariHesapla = False Then urtrecmiktar = miktar

                    ' A material row priced here adds only to the running total. SatinalmaMaliyet
                    ' is not updated here, and the row's own stock code falls through to the
                    ' operation branch.
                    If urtrecsatirtip = 1 And urtrecstkkod <> stkkod And AltSatirlariHesapla = True Then
                        Dim dtMaliyet As DataTable = MaliyetGetir(komut, urtrecstkkod, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak)
                        If dtMaliyet.Rows.Count > 0 Then
                            DrMlyt = dtMaliyet(0)
                            Dim MaliyetToplamiAlt As Decimal = DrMlyt("STKHARFIYAT") * urtrecmiktar
                            MaliyetToplamiAna += DrMlyt("STKHARFIYAT") * urtrecmiktar
                        End If
                    ElseIf Not String.IsNullOrEmpty(urtrecopr) Then
                        ' The four strings are parallel lists, where position j describes one
                        ' operation, its run time, setup time and workstation.
                        Dim urtrecOprArr As String() = urtrecopr.Split(";")
                        Dim urtrecOprSureArr As String() = urtrecoprsure.Split(";")
                        Dim urtrecOprSetupSureArr As String() = urtrecsetupsure.Split(";")
                        Dim urtrecIstasyonArr As String() = urtrecistasyon.Split(";")
                        ' Operation, station and run-time lists must have equal lengths. Otherwise
                        ' the method returns msg as built so far, and ToplamMaliyet has not been
                        ' assigned. The setup list may be shorter and is guarded per index below.
                        If urtrecOprArr.Count <> urtrecIstasyonArr.Count Or urtrecOprArr.Count <> urtrecOprSureArr.Count Then
                            Return msg
                        Else
                            For j As Integer = 0 To urtrecOprArr.Count - 1
                                If Not String.IsNullOrWhiteSpace(urtrecOprArr(j)) Then
                                    ' The route's short code is needed both for the OprSiraNo
                                    ' filter and as the operation argument to MaliyetGetir for
                                    ' subcontracted work.
                                    komut.CommandText = "SELECT TOP 1 URTROTAKISAKOD FROM " & Islemler.SirketName & "..TURTROTA WITH (NOLOCK) WHERE URTROTAKOD = '" & urtrecOprArr(j).ToString.Trim.Replace("'", "''") & "'"
                                    Dim TOprKisaKod As String = komut.ExecuteScalar
                                    ' With OprSiraNo 2, only j = 1 is costed. In detail-row mode
                                    ' the route short code must also equal MdlSartOperasyon.
                                    If OprSiraNo <> 0 Then
                                        If (MdlSartOperasyon <> TOprKisaKod And AltSatirlariHesapla = False) Or j + 1 <> OprSiraNo Then
                                            Continue For
                                        End If
                                    End If
                                    ' Returns 1 only when the route's process type is 'FASON
                                    ' İMALAT'. Any other type is costed by machine time.
                                    komut.CommandText = "SELECT CASE WHEN URTROTAISLCINS='FASON İMALAT' THEN 1 ELSE 0 END AS SAY FROM " & Islemler.SirketName & "..TURTROTA WHERE URTROTAKOD='" & urtrecOprArr(j).ToString.Trim.Replace("'", "''") & "'"
                                    Dim Fason As Integer = komut.ExecuteScalar
                                    If Fason = 1 Then
                                        ' Subcontracted work is priced per unit from MaliyetGetir
                                        ' filtered by this operation's short code.
                                        ' SatinalmaMaliyet is then set to the whole running total,
                                        ' which includes earlier material and machine costs.
                                        Dim dtMaliyet As DataTable = MaliyetGetir(komut, urtrecstkkod, MdlSartGcFlag, MdlSartFisTipi, MdlSartKaynak, TOprKisaKod)
                                        If dtMaliyet.Rows.Count > 0 Then
                                            DrMlyt = dtMaliyet(0)
                                            Dim MaliyetToplamiAlt As Decimal = CDec(DrMlyt("STKHARFIYAT")) * urtrecmiktar
                                            MaliyetToplamiAna += CDec(DrMlyt("STKHARFIYAT")) * urtrecmiktar
                                            msg.SatinalmaMaliyet = MaliyetToplamiAna
                                        End If
                                    Else
                                        Dim urtrecoprsureislem As Decimal = (CDec(If(urtrecOprSureArr(j) <> "" And urtrecOprSureArr(j) <> "0", urtrecOprSureArr(j), 0)) * (If(Fason = 1, 1, urtrecmiktar))) + CDec(If(j < urtrecOprSetupSureArr.Length AndAlso urtrecOprSetupSureArr(j) <> "" AndAlso urtrecOprSetupSureArr(j) <> "0", urtrecOprSetupSureArr(j), 0))
                                        komut.CommandText = "SELECT MAKISCILIKMALIYET,MAKGENELURTMALIYET FROM " & Islemler.SirketName & "..TMAKINE WHERE MAKKOD='" & urtrecIstasyonArr(j).ToString.Trim.Replace("'", "''") & "'"
                                        Dim dtOpr As New DataTable
                                        Dim dadOpr As New SqlDataAdapter(komut)
                                        dadOpr.Fill(dtOpr)
                                        If dtOpr.Rows.Count > 0 Then
                                            ' Both machine rates are multiplied by the operation's
                                            ' time, so they are treated as cost per time unit.
                                            Dim makiscilikmaliyet As Decimal = dtOpr(0)("MAKISCILIKMALIYET")
                                            Dim makgenelurtmaliyet As Decimal = dtOpr(0)("MAKGENELURTMALIYET")

                                            ' A missing or empty entry counts as zero run time.
                                            ' The same rule applies to the setup time on the next
                                            ' line.
                                            Dim urtrecoprsureVal As Decimal = CDec(If(j > urtrecOprSureArr.Length - 1 OrElse urtrecOprSureArr(j) = "", 0, urtrecOprSureArr(j)))

                                            Dim urtrecoprsetupsureVal As Decimal = CDec(If(j > urtrecOprSetupSureArr.Length - 1 OrElse urtrecOprSetupSureArr(j) = "", 0, urtrecOprSetupSureArr(j)))

                                            ' Run time scales with quantity, while setup time is
                                            ' added once per operation. For example, run "2",
                                            ' quantity 5 and setup "10" give Sure 20. With rates 3
                                            ' and 1.5 this adds 60 labour and 30 overhead, so 90
                                            ' goes to the total.
                                            Dim Sure As Decimal = (urtrecoprsureVal * urtrecmiktar) + urtrecoprsetupsureVal
                                            Dim IscilikToplam As Decimal = Sure * makiscilikmaliyet
                                            Dim GenelToplam As Decimal = Sure * makgenelurtmaliyet

                                            msg.IscilikMaliyet += IscilikToplam
                                            msg.GenelUretimMaliyet += GenelToplam
                                            msg.ToplamSure += Sure
                                            MaliyetToplamiAna += (IscilikToplam + GenelToplam)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            ' The total is assigned only on the normal exit path.
            msg.ToplamMaliyet = MaliyetToplamiAna
            Return msg
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Undoes the closure of one operation on closing slip KapamaFisiId. When Duzeltme is True the
    ''' TURTISFIS header is kept and only its lines and stock records are removed. The dates bound
    ''' which machine activity rows for the operation are deleted.
    ''' </summary>
    Public Sub OperasyonGeriAl(KapamaFisiId As Integer, OperasyonId As Integer, IsEmriKapamaBasTar As String, IsEmriKapamaBitTar As String, Duzeltme As Boolean)
        Try
            ' Mizan is built on the same Command, so its later stock call runs on the same
            ' connection as the deletes.
            Dim Mizan As New Mizan(Command)
            Command.CommandText = "SELECT * FROM " & Islemler.SirketName & "..TURTISHAR WHERE URTISHAROPRID=" & OperasyonId & " AND URTISHARFISID=" & KapamaFisiId
            Dim dt As New DataTable
            Dim dad As New SqlDataAdapter(Command)
            dad.Fill(dt)

            ' Throwing here leaves every table untouched, because no delete has run yet.
            If dt.Rows.Count = 0 Then
                Throw New InvalidOperationException("Geri alinacak operasyon kapama kaydi bulunamadi.")
            End If

            ' The serial numbers have to be collected before the STKHAR rows are deleted, since
            ' the join depends on them. The UPDLOCK and HOLDLOCK hints keep the matched rows
            ' locked until the transaction ends.
            Command.CommandText = "SELECT DISTINCT S.URTEMRID,S.SERINO FROM " & Islemler.SirketName & "..TURTEMRSERINO S WITH(UPDLOCK,HOLDLOCK) 
            INNER JOIN " & Islemler.SirketName & "..STKHAR H WITH(UPDLOCK,HOLDLOCK) ON H.STKHARPARTINO=S.SERINO 
            WHERE H.STKHARREFNO2=" & KapamaFisiId & " AND H.STKHARKAYNAK=" & Kaynak.UretimIsEmri
            Dim dtSerino As New DataTable
            ' The adapter reuses Command, so this Fill runs the serial query that was just
            ' assigned.
            dad.Fill(dtSerino)

            If Duzeltme = False Then
                Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TURTISFIS WHERE URTISID=" & KapamaFisiId
                Command.ExecuteNonQuery()
            End If

            ' All TURTISHAR lines of the slip are removed, not only those for OperasyonId.
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TURTISHAR WHERE URTISHARFISID=" & KapamaFisiId
            Command.ExecuteNonQuery()

            ' Stock movement lines and their headers are matched by the slip id in REFNO2 and the
            ' production order source.
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..STKHAR WHERE STKHARREFNO2=" & KapamaFisiId & " AND STKHARKAYNAK=" & Kaynak.UretimIsEmri
            Command.ExecuteNonQuery()

            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..STKFIS WHERE STKFISREFNO2=" & KapamaFisiId & " AND STKFISKAYNAK=" & Kaynak.UretimIsEmri
            Command.ExecuteNonQuery()

            ' A serial is marked unused again only if no STKHAR row still carries it as a lot
            ' number. A serial also consumed by another slip therefore stays used.
            For Each row As DataRow In dtSerino.Rows
                Command.CommandText = "UPDATE S SET KULLANILDI=0 FROM " & Islemler.SirketName & "..TURTEMRSERINO S WITH(UPDLOCK,HOLDLOCK) 
                WHERE S.URTEMRID=" & CInt(row("URTEMRID")) & " AND S.SERINO='" & row("SERINO").ToString.Replace("'", "''") & "' AND S.KULLANILDI=1 
                AND NOT EXISTS (SELECT 1 FROM " & Islemler.SirketName & "..STKHAR H WITH(UPDLOCK,HOLDLOCK) WHERE H.STKHARPARTINO=S.SERINO)"
                Command.ExecuteNonQuery()
            Next

            ' Machine activity is removed for this operation only within the closure period. The
            ' bounds come from the caller as strings converted by Con.DateToSting.
            Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TMAKINEAKT WHERE MAKAKTOPRID=" & OperasyonId & " AND MAKAKTTAR>='" & Con.DateToSting(IsEmriKapamaBasTar, True) & "' AND MAKAKTTAR<='" & Con.DateToSting(IsEmriKapamaBitTar, True) & "'"
            Command.ExecuteNonQuery()

            ' The log takes its stock code, order id and tracking number from the first closure
            ' row, which was read before the deletes.
            InsertUrtLog(Now, UrtLogKonu.UretimEmriOperasyonKapamaGeriAlindi, dt(0)("URTISHARSTKKOD"), "", dt(0)("URTISHARURTEMRID"), KapamaFisiId, Islemler.KulKod, dt(0)("URTISHAROPRTAKIPNO") & " Takip Numarali Operasyonun Kapamasi Geri Alindi.", "", "", "", "", 0, 0, 0, 0, 0, dt(0)("URTISHAROPRTAKIPNO"))

            ' Mizan.Stok is called last, after every delete has run on the command.
            Mizan.Stok("", Islemler.SirketName, True)

        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
End Namespace
