' Writes service cards (HIZMET rows) into the database named by Islemler.SirketName, replacing any
' row that already has the same HIZKOD. The constructor prepares one shared SqlCommand and opens
' its connection. For each item, InsertHizmet reuses that command to check whether the code
' exists, calls DeleteHizmet if it does, runs the parameterised INSERT and writes a log entry
' through Genel. The whole batch runs between Genel's GetLockTable and SetLockTable calls for the
' Fatura2 module, and the lock is released on both success and failure.
Imports ElleVel.Obredex.Data.Eta.Models
Imports ElleVel.Obredex.Data.Eta.Models.ModelHizmetGrup
Namespace Data.Eta.Manage
Public Class ManageHizmet
    Inherits ModelHizmetGrup

    ''' <summary>
    ''' One command serves every method, so each statement resets CommandText and clears Parameters
    ''' first; otherwise parameters left by an earlier call or an aborted loop would be sent with
    ''' the next statement.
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
    ''' Also assigns Islemler.SirketName, the database name that InsertHizmet and its delete put in
    ''' front of every HIZMET table reference.
    ''' </summary>
    Public Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String, _SirketName As String)
        Hazirla(_Command, _MasterName, _KulKod)
        Islemler.SirketName = _SirketName
    End Sub
    ''' <summary>
    ''' Throws if the connection string is empty, and opens the connection only when it is not
    ''' already open, so callers may pass either state; the connection is left open afterwards.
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
    Public Sub InsertHizmet(_HizKart As List(Of HIZMET))
        Dim _General As New Genel(Command)
        _General.GetLockTable(Obredex.Enums.Moduller.Fatura2)
        Try
            Dim Dr As SqlClient.SqlDataReader = Nothing
            Dim _VarMi As Boolean = False
            Dim _Convert As New Obredex.Convert
            For Each xCari As HIZMET In _HizKart
                ' In VB a Nothing string compares equal to String.Empty, so a missing code also
                ' throws; items written earlier in the list stay written.
                If xCari.HIZKOD = String.Empty Then
                    Throw New Exception("Lütfen Hizmet Kodu Belirtiniz ...")
                Else
                    Command.CommandText = "select top 1 HIZKOD FROM " & Islemler.SirketName & "..HIZMET WITH(NOLOCK) WHERE HIZKOD=@HIZKOD"
                    Command.Parameters.Clear()
                    Command.Parameters.AddWithValue("@HIZKOD", xCari.HIZKOD)
                    Dr = Command.ExecuteReader()
                    ' TOP 1 yields at most one row, so a successful Read means the code exists;
                    ' the reader is closed in both branches before the command is reused, because
                    ' an open reader blocks further commands on the same connection.
                    If Dr.Read = True Then
                        Dr.Close()
                        _VarMi = True
                    Else
                        Dr.Close()
                        _VarMi = False
                    End If
                    Command.Parameters.Clear()
                    If _VarMi = True Then
                        ' Delete followed by insert makes this a replace: an existing card is
                        ' fully overwritten by the new values, not merged.
                        Me.DeleteHizmet(xCari.HIZKOD, Islemler.SirketName, Command)
                    End If
                    ' The order of this array must match the INSERT column list position for
                    ' position, because the value at index i is bound to parameter @p plus i; its
                    ' 46 values become @p0 to @p45, and numbers and dates are sent as strings.
                    Dim Degerler As String() = {xCari.HIZKOD, xCari.HIZADI, xCari.HIZGRUPKOD, xCari.HIZBIRIM, _Convert.DecimalToSting(xCari.HIZKATSAYI), _Convert.DecimalToSting(xCari.HIZBRMFIYAT), _Convert.DecimalToSting(xCari.HIZFIYTUTAR),
                                                xCari.HIZFIYDOVKOD, xCari.HIZFIYDOVTUR, xCari.HIZOZKOD1, xCari.HIZOZKOD2,
                                                xCari.HIZOZKOD3, xCari.HIZOZKOD4, xCari.HIZOZKOD5, xCari.HIZACIK1,
                                                xCari.HIZACIK2, xCari.HIZACIK3, xCari.HIZACIK4, xCari.HIZACIK5, xCari.HIZBARKOD, xCari.HIZMUHKOD,
                                                CStr(xCari.HIZGENKDVNO), CStr(xCari.HIZGENKDVFLAG), _Convert.DecimalToSting(xCari.HIZGENISK1),
                                                _Convert.DecimalToSting(xCari.HIZGENISK2), _Convert.DecimalToSting(xCari.HIZGENISK3), _Convert.DecimalToSting(xCari.HIZGENISK4),
                                                _Convert.DecimalToSting(xCari.HIZGENISK5), CStr(xCari.HIZSIPTEMGUN), xCari.HIZMALMUHKOD, xCari.HIZYANMUHKOD,
                                                _Convert.DecimalToSting(xCari.HIZOTVORAN), _Convert.DecimalToSting(xCari.HIZOTVTUTAR), xCari.HIZOTVVERGIKOD, xCari.HIZEKVERGIKOD,
                                                xCari.HIZEKCHAR1, xCari.HIZEKCHAR2, CStr(xCari.HIZEKINT1), CStr(xCari.HIZEKINT2), _Convert.DateToSting(xCari.HIZEKDATE1), _Convert.DateToSting(xCari.HIZEKDATE2),
                                                _Convert.DecimalToSting(xCari.HIZEKDBL1), _Convert.DecimalToSting(xCari.HIZEKDBL2), xCari.HIZALSTEVKOD, xCari.HIZSATTEVKOD, xCari.HIZTEVMUHKOD}
                    Dim Isimler As New List(Of String)
                    For i As Integer = 0 To Degerler.Length - 1
                        ' A null value is sent as an empty string, not as DBNull.
                        Command.Parameters.AddWithValue("@p" & i, If(Degerler(i), ""))
                        Isimler.Add("@p" & i)
                    Next
                    Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..HIZMET(HIZKOD,HIZADI,HIZGRUPKOD,HIZBIRIM,HIZKATSAYI,HIZBRMFIYAT,HIZFIYTUTAR,HIZFIYDOVKOD,HIZFIYDOVTUR,HIZOZKOD1,HIZOZKOD2,HIZOZKOD3,HIZOZKOD4,HIZOZKOD5,HIZACIK1,HIZACIK2,HIZACIK3,HIZACIK4,HIZACIK5,HIZBARKOD,HIZMUHKOD,HIZGENKDVNO,HIZGENKDVFLAG,HIZGENISK1,HIZGENISK2,HIZGENISK3,HIZGENISK4,HIZGENISK5,HIZSIPTEMGUN,HIZMALMUHKOD,HIZYANMUHKOD,HIZOTVORAN,HIZOTVTUTAR,HIZOTVVERGIKOD,HIZEKVERGIKOD,HIZEKCHAR1,HIZEKCHAR2,HIZEKINT1,HIZEKINT2,HIZEKDATE1,HIZEKDATE2,HIZEKDBL1,HIZEKDBL2,HIZALSTEVKOD,HIZSATTEVKOD,HIZTEVMUHKOD) VALUES(" & String.Join(",", Isimler) & ")"
                    Command.ExecuteNonQuery()
                    Command.Parameters.Clear()
                    ' One log entry is written per card, keyed by its HIZKOD and the user code
                    ' given to the constructor.
                    _General.SetSirketLog(Obredex.Enums.Moduller.Fatura2, KulKod, 0, xCari.HIZKOD, Obredex.Enums.Eta.SirlogKytTipi.Kart, Obredex.Enums.Eta.SirlogKonu.Kart)
                End If
            Next
            _General.SetLockTable(Obredex.Enums.Moduller.Fatura2)
        Catch ex As Exception
            ' Releases the module lock before rethrowing, so a failed batch does not leave Fatura2
            ' locked.
            _General.SetLockTable(Obredex.Enums.Moduller.Fatura2)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Works on the command and database name passed in, and clears the parameters afterwards, so
    ''' InsertHizmet can call it mid-loop; returns True whenever the delete runs, even when no row
    ''' matched.
    ''' </summary>
    Public Function DeleteHizmet(_HizKod As String, sirket As String, command As SqlClient.SqlCommand) As Boolean
        Try
            command.CommandText = "delete from " & sirket & "..HIZMET WHERE HIZKOD=@HIZKOD"
            command.Parameters.Clear()
            command.Parameters.AddWithValue("@HIZKOD", If(_HizKod, ""))
            command.ExecuteNonQuery()
            command.Parameters.Clear()
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
