' Runs single-table SQL against the company database named by Islemler.SirketName, plus one insert
' into the master database named at construction. Every method reuses the one SqlCommand that the
' constructor prepares and opens, clearing its parameters around each statement. OzelKodKontrol
' reports whether a special code exists, InsertAciklama and InsertSirket write lists of rows
' through numbered parameters, and GetStokOzellikler reads rows into a typed list. Failures are
' passed on to the caller.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.Eta.Models.ModelAciklamalarGrup
Imports ElleVel.Obredex.Data.Eta.Models.ModelYardimciAraclarGrup

Namespace Data.Eta.Manage
Public Class ManageIslemler


    ''' <summary>
    ''' This shared command is reused by every method, which is why each one clears Parameters
    ''' before binding its own.
    ''' </summary>
    Dim Command As SqlClient.SqlCommand
    Dim MasterName As String
    Dim KulKod As String
    Dim Msg As New Obredex.Editors.Messages
    Dim General As Genel
    Dim Con As New Obredex.Convert

    Public Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String)
        Hazirla(_Command, _MasterName, _KulKod)
    End Sub

    ''' <summary>
    ''' Takes the company name first and stores it in Islemler.SirketName, which every method except
    ''' InsertSirket uses as the database prefix.
    ''' </summary>
    Public Sub New(_Sirketname As String, _Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String)
        Hazirla(_Command, _MasterName, _KulKod)
        Islemler.SirketName = _Sirketname
    End Sub

    ''' <summary>
    ''' Throws if the connection string is empty, and opens the connection only when it is not
    ''' already open; it stays open for later calls.
    ''' </summary>
    Private Sub Hazirla(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String)
        With Me
            .Command = _Command
            If .Command.Connection.ConnectionString = "" Then
                Throw New Exception("Sql Connection String Özelliği Başlatılmamış ...")
            Else
                If .Command.Connection.State = ConnectionState.Open Then
                Else
                    .Command.Connection.Open()
                End If
            End If
            .MasterName = _MasterName
            .KulKod = _KulKod
        End With
    End Sub

    Public Function OzelKodKontrol(modul As Obredex.Enums.Moduller, konu As Integer, deger As String) As Boolean
        Try
            ' The module and topic values are written directly into the SQL text; only the code
            ' value is passed as a parameter.
            Command.CommandText = "SELECT TOP 1 * FROM " & Islemler.SirketName & "..OZELKOD WITH(NOLOCK)
WHERE OZKODMODUL='" & modul & "' AND OZKODKONU='" & konu & "' AND OZKODKODU=@OZKODKODU"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@OZKODKODU", If(deger, ""))
            ' ExecuteScalar returns the first column of the first row, or Nothing when no row
            ' matches; Nothing converts to 0, so an unknown code yields 0 and the method returns
            ' False.
            Dim _Ms1 As Integer = Command.ExecuteScalar
            Command.Parameters.Clear()
            If _Ms1 = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' Any error while checking is passed on to the caller.
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Function
    Public Sub InsertAciklama(_AcikKart As List(Of ACIKLAMALAR), refno As Integer)
        Try
            For Each xCari As ACIKLAMALAR In _AcikKart
                ' Seven values, bound as @p0 to @p6 in INSERT column order; the refno argument is
                ' used for every row in the list.
                Dim Degerler As String() = {CStr(xCari.ACIKMODUL), CStr(xCari.ACIKKONU), CStr(xCari.ACIKTIP), xCari.ACIKKOD,
                    CStr(refno), CStr(xCari.ACIKITEMNO), xCari.ACIKDETAY}
                Dim Isimler As New List(Of String)
                Command.Parameters.Clear()
                For i As Integer = 0 To Degerler.Length - 1
                    Command.Parameters.AddWithValue("@p" & i, If(Degerler(i), ""))
                    Isimler.Add("@p" & i)
                Next
                Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..ACIKLAMALAR(ACIKMODUL,ACIKKONU,ACIKTIP,ACIKKOD,ACIKREFNO,ACIKITEMNO,ACIKDETAY) 
                    VALUES(" & String.Join(",", Isimler) & ")"
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
            Next
        Catch ex As Exception
            ' Wraps the failure in a plain Exception whose message holds the original message and
            ' stack trace text; rows inserted before the failure remain.
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Public Sub InsertSirket(_Sirket As List(Of SIRKET))
        Try
            For Each xCari As SIRKET In _Sirket
                Dim Degerler As String() = {xCari.SIRKOD, CStr(xCari.SIRDONEM), xCari.SIRKISAADI, xCari.SIRUZUNADI1,
                    xCari.SIRUZUNADI2, xCari.SIRYASALADI, xCari.SIRADRES1, xCari.SIRADRES2,
                    xCari.SIRADRES3, xCari.SIRACIKLAMA1, xCari.SIRACIKLAMA2, xCari.SIRACIKLAMA3,
                    xCari.SIROZELKOD1, xCari.SIROZELKOD2, xCari.SIROZELKOD3, xCari.SIRPATH,
                    xCari.SIRDBSERVER, xCari.SIRDBNAME, xCari.SIRDBALIAS, xCari.SIRDBLOCATION,
                    xCari.SIRPROGRAM, xCari.SIRABAGFIRKOD, Con.DateToSting(xCari.SIRDONBASTAR),
                    Con.DateToSting(xCari.SIRDONSONTAR), xCari.SIRILKISYERI, xCari.SIRVKNTCKN,
                    CStr(xCari.SIRCALFLAG), xCari.SIREKCHAR1, xCari.SIREKCHAR2, CStr(xCari.SIREKINT1),
                    CStr(xCari.SIREKINT2), Con.DateToSting(xCari.SIREKDATE1), Con.DateToSting(xCari.SIREKDATE2),
                    Con.DecimalToSting(xCari.SIREKDBL1), Con.DecimalToSting(xCari.SIREKDBL2)}
                Dim Isimler As New List(Of String)
                Command.Parameters.Clear()
                For i As Integer = 0 To Degerler.Length - 1
                    Command.Parameters.AddWithValue("@p" & i, If(Degerler(i), ""))
                    Isimler.Add("@p" & i)
                Next
                Command.CommandText = "INSERT INTO " & MasterName & "..SIRKET(SIRKOD,SIRDONEM,SIRKISAADI,SIRUZUNADI1,SIRUZUNADI2,SIRYASALADI,
                    SIRADRES1,SIRADRES2,SIRADRES3,SIRACIKLAMA1,SIRACIKLAMA2,SIRACIKLAMA3,SIROZELKOD1,SIROZELKOD2,SIROZELKOD3,
                    SIRPATH,SIRDBSERVER,SIRDBNAME,SIRDBALIAS,SIRDBLOCATION,SIRPROGRAM,SIRABAGFIRKOD,SIRDONBASTAR,SIRDONSONTAR,
                    SIRILKISYERI,SIRVKNTCKN,SIRCALFLAG,SIREKCHAR1,SIREKCHAR2,SIREKINT1,SIREKINT2,SIREKDATE1,SIREKDATE2,SIREKDBL1,SIREKDBL2)
                    VALUES(" & String.Join(",", Isimler) & ")"
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' RefNo and Modul go into the SQL text and the stock code is a parameter; the SqlDataAdapter
    ''' runs the shared command on the already open connection, and HelperList.DataTableToList turns
    ''' the filled table into TSTKHAROZELLIK objects.
    ''' </summary>
    Public Function GetStokOzellikler(Modul As Obredex.Enums.Moduller, Stkkod As String, RefNo As Integer) As List(Of ModelSiparisGrup.TSTKHAROZELLIK)
        Dim Ds As DataTable
        Try
            Command.CommandText = "SELECT * FROM " & Islemler.SirketName & "..TSTKHAROZELLIK WHERE STKFISID='" & RefNo & "' AND STKMODUL='" & Modul & "' AND STKHAROZSTKKOD=@STKHAROZSTKKOD"
            Command.Parameters.Clear()
            Command.Parameters.AddWithValue("@STKHAROZSTKKOD", If(Stkkod, ""))
            Ds = New DataTable
            Dim Da As New SqlClient.SqlDataAdapter(Command)
            Da.Fill(Ds)
            Command.Parameters.Clear()
            Return HelperList.DataTableToList(Of ModelSiparisGrup.TSTKHAROZELLIK)(Ds)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
End Namespace
