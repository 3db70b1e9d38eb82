' Saves warehouse request headers (TDEPTALFIS) and their lines (TDEPTALHAR), and reads one
' tracking-number setting. CreateDepoTalep inserts or updates each header, then calls
' CreateDepoTalepHar to write that header's lines; for an update it first calls
' DeleteDepoTalepHareket, so the lines are replaced. Every method except Takip runs on the one
' SqlCommand given to the constructor, replacing its CommandText and clearing its Parameters each
' time, so calls must run one after another. Each table name is prefixed with the database name
' from Islemler.SirketName.
Imports System.Data.SqlClient
Imports ElleVel.Obredex.Enums
Imports ElleVel.Obredex.Data.PrileZo.Models
Imports ElleVel.Obredex.Editors
Imports ElleVel.Obredex.Manage
Imports ElleVel.Obredex.Params
Namespace Data.PrileZo.Manage
	Public Class ManageDepoTalep
		Inherits ModelDepoTalep
#Region "Properities"
		''' <summary>
		''' The caller owns this command and its connection. Any transaction set on it covers every
		''' write made here.
		''' </summary>
		Private Command As SqlCommand
		Private KulKod As String
		Private SevNo As Integer
		''' <summary>
		''' CreateDepoTalep, DeleteDepoTalep and DeleteDepoTalepHareket pass their errors to
		''' Msg.Hata instead of rethrowing them, so callers get no exception.
		''' </summary>
		Private Msg As Messages = New Messages(Islemler.ApplicationName)
		Private Con As Convert = New Convert
#End Region
		Public Sub New(_Command As SqlCommand, _KulKod As String, _SevNo As Integer)
			Command = _Command
			KulKod = _KulKod
			SevNo = _SevNo
		End Sub
		''' <summary>
		''' Every value is sent as a string, and a Nothing result from CStr becomes "". For example,
		''' the integer 5 is sent as "5", and SQL Server converts it to the column type.
		''' </summary>
		Private Sub AddParameter(Name As String, Value As Object)
			Command.Parameters.AddWithValue(Name, If(CStr(Value), ""))
		End Sub
		''' <summary>
		''' Returns one ID per header, in input order. An empty list returns an empty list. After an
		''' error the function reaches its end without a Return, so it yields Nothing.
		''' </summary>
		Public Function CreateDepoTalep(_Fis As List(Of TDEPTALFIS)) As List(Of Integer)
			Try
				Dim idList As List(Of Integer) = New List(Of Integer)
				For Each Item As TDEPTALFIS In _Fis
					' The time is read once per header, so the two date stamps on an insert get
					' the same value.
					Dim _Now As Date = Now
					' A TALFISID of 0 marks a header that is not in the database yet.
					If Item.TALFISID = 0 Then
						' SCOPE_IDENTITY in the same batch returns the identity value that this
						' INSERT created.
						Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TDEPTALFIS(TALFISTAR,TALFISEVRNO,TALFISCARKOD,
TALFISCARUNVAN,TALFISEPOSTA,TALFISYETKILI,TALFISOZKOD1,TALFISOZKOD2,TALFISOZKOD3,TALFISCARADR1,TALFISCARADR2,
TALFISCARADR3,TALFISCARULKE,TALFISCARIL,TALFISCARILCE,TALFISCARTEL,TALFISCARTEL2,TALFISCARTEL3,TALFISILKTAR,
TALFISSONTAR,TALFISILKKULKOD,TALFISSONKULKOD,TALFISKAYNAK,TALFISSEVNO,TALFISDEPO) 
VALUES(@TALFISTAR,@TALFISEVRNO,
@TALFISCARKOD,@TALFISCARUNVAN,@TALFISEPOSTA,@TALFISYETKILI,
@TALFISOZKOD1,@TALFISOZKOD2,@TALFISOZKOD3,@TALFISCARADR1,
@TALFISCARADR2,@TALFISCARADR3,@TALFISCARULKE,@TALFISCARIL,
@TALFISCARILCE,@TALFISCARTEL,@TALFISCARTEL2,@TALFISCARTEL3,
@TALFISILKTAR,@TALFISSONTAR,@TALFISILKKULKOD,
@TALFISSONKULKOD,@TALFISKAYNAK,@TALFISSEVNO,@TALFISDEPO)
SELECT SCOPE_IDENTITY()"
						Command.Parameters.Clear()
						AddParameter("@TALFISTAR", Con.DateToSting(Item.TALFISTAR))
						AddParameter("@TALFISEVRNO", Item.TALFISEVRNO)
						AddParameter("@TALFISCARKOD", Item.TALFISCARKOD)
						AddParameter("@TALFISCARUNVAN", Item.TALFISCARUNVAN)
						AddParameter("@TALFISEPOSTA", Item.TALFISEPOSTA)
						AddParameter("@TALFISYETKILI", Item.TALFISYETKILI)
						AddParameter("@TALFISOZKOD1", Item.TALFISOZKOD1)
						AddParameter("@TALFISOZKOD2", Item.TALFISOZKOD2)
						AddParameter("@TALFISOZKOD3", Item.TALFISOZKOD3)
						AddParameter("@TALFISCARADR1", Item.TALFISCARADR1)
						AddParameter("@TALFISCARADR2", Item.TALFISCARADR2)
						AddParameter("@TALFISCARADR3", Item.TALFISCARADR3)
						AddParameter("@TALFISCARULKE", Item.TALFISCARULKE)
						AddParameter("@TALFISCARIL", Item.TALFISCARIL)
						AddParameter("@TALFISCARILCE", Item.TALFISCARILCE)
						AddParameter("@TALFISCARTEL", Item.TALFISCARTEL)
						AddParameter("@TALFISCARTEL2", Item.TALFISCARTEL2)
						AddParameter("@TALFISCARTEL3", Item.TALFISCARTEL3)
						' On insert, the first and last change date and user get the same values.
						AddParameter("@TALFISILKTAR", Con.DateToSting(_Now))
						AddParameter("@TALFISSONTAR", Con.DateToSting(_Now))
						AddParameter("@TALFISILKKULKOD", KulKod)
						AddParameter("@TALFISSONKULKOD", KulKod)
						AddParameter("@TALFISKAYNAK", CInt(Item.TALFISKAYNAK))
						AddParameter("@TALFISSEVNO", Item.TALFISSEVNO)
						AddParameter("@TALFISDEPO", Item.TALFISDEPO)
						' The new ID is written back into Item. CreateDepoTalepHar reads it from
						' there as TALHARFISID.
						Item.TALFISID = CInt(Command.ExecuteScalar)
						Command.Parameters.Clear()
						idList.Add(Item.TALFISID)
					Else
						' The first-date and first-user columns are not in this UPDATE, so the
						' creation stamp is kept.
						Command.CommandText = "UPDATE " & Islemler.SirketName & "..TDEPTALFIS set
TALFISTAR=@TALFISTAR,TALFISEVRNO=@TALFISEVRNO,TALFISCARKOD=@TALFISCARKOD,
TALFISCARUNVAN=@TALFISCARUNVAN,TALFISEPOSTA=@TALFISEPOSTA,
TALFISYETKILI=@TALFISYETKILI,TALFISOZKOD1=@TALFISOZKOD1,TALFISOZKOD2=@TALFISOZKOD2,
TALFISOZKOD3=@TALFISOZKOD3,TALFISCARADR1=@TALFISCARADR1,TALFISCARADR2=@TALFISCARADR2,
TALFISCARADR3=@TALFISCARADR3,TALFISCARULKE=@TALFISCARULKE,TALFISCARIL=@TALFISCARIL,
TALFISCARILCE=@TALFISCARILCE,TALFISCARTEL=@TALFISCARTEL,TALFISCARTEL2=@TALFISCARTEL2,
TALFISCARTEL3=@TALFISCARTEL3,TALFISSONTAR=@TALFISSONTAR,TALFISSONKULKOD=@TALFISSONKULKOD,
TALFISKAYNAK =@TALFISKAYNAK,TALFISSEVNO=@TALFISSEVNO,TALFISDEPO=@TALFISDEPO

WHERE TALFISID=@TALFISID"
						Command.Parameters.Clear()
						AddParameter("@TALFISTAR", Con.DateToSting(Item.TALFISTAR))
						AddParameter("@TALFISEVRNO", Item.TALFISEVRNO)
						AddParameter("@TALFISCARKOD", Item.TALFISCARKOD)
						AddParameter("@TALFISCARUNVAN", Item.TALFISCARUNVAN)
						AddParameter("@TALFISEPOSTA", Item.TALFISEPOSTA)
						AddParameter("@TALFISYETKILI", Item.TALFISYETKILI)
						AddParameter("@TALFISOZKOD1", Item.TALFISOZKOD1)
						AddParameter("@TALFISOZKOD2", Item.TALFISOZKOD2)
						AddParameter("@TALFISOZKOD3", Item.TALFISOZKOD3)
						AddParameter("@TALFISCARADR1", Item.TALFISCARADR1)
						AddParameter("@TALFISCARADR2", Item.TALFISCARADR2)
						AddParameter("@TALFISCARADR3", Item.TALFISCARADR3)
						AddParameter("@TALFISCARULKE", Item.TALFISCARULKE)
						AddParameter("@TALFISCARIL", Item.TALFISCARIL)
						AddParameter("@TALFISCARILCE", Item.TALFISCARILCE)
						AddParameter("@TALFISCARTEL", Item.TALFISCARTEL)
						AddParameter("@TALFISCARTEL2", Item.TALFISCARTEL2)
						AddParameter("@TALFISCARTEL3", Item.TALFISCARTEL3)
						AddParameter("@TALFISSONTAR", Con.DateToSting(_Now))
						AddParameter("@TALFISSONKULKOD", KulKod)
						AddParameter("@TALFISKAYNAK", CInt(Item.TALFISKAYNAK))
						AddParameter("@TALFISSEVNO", Item.TALFISSEVNO)
						AddParameter("@TALFISDEPO", Item.TALFISDEPO)
						AddParameter("@TALFISID", Item.TALFISID)
						Command.ExecuteNonQuery()
						Command.Parameters.Clear()
						DeleteDepoTalepHareket(Item.TALFISID)
						idList.Add(Item.TALFISID)
					End If
					' Runs for new and updated headers alike, after TALFISID is known.
					CreateDepoTalepHar(Item)
				Next
				Return idList
			Catch ex As Exception
				Msg.Hata(ex)
			End Try
		End Function
		''' <summary>
		''' A failing line stops the remaining lines. The error is passed on, so CreateDepoTalep
		''' shows it and returns Nothing.
		''' </summary>
		Public Sub CreateDepoTalepHar(_Hareket As TDEPTALFIS)
			Try
				' If HAREKET is empty, no lines are inserted.
				For Each Item As TDEPTALHAR In _Hareket.HAREKET
					Dim evrakNo As String = Item.TALHARTAKIPNO
					' An empty tracking number gets a fresh one from GetEtaEvrakNo, which is given
					' the shared command. It is called before CommandText is set, so any use it
					' makes of the command cannot disturb this insert.
					If evrakNo = "" Then evrakNo = Eta.Genel.GetEtaEvrakNo(Moduller.Depo, ParamList.Depo.GDepoTalepTakipNo, Command)
					Command.CommandText = "INSERT INTO " & Islemler.SirketName & "..TDEPTALHAR(TALHARFISID,TALHARTAKIPNO,TALHARSTKKOD,TALHARSTKCINS,TALHARSTKBRM,TALHARSTKMIKTAR,
TALHARACIKLAMA,TALHARTALTAR,TALHARKAYNAK,TALHARKAYNAKREF,TALHARDEPO,TALHARONDEPO) 
VALUES(@TALHARFISID,@TALHARTAKIPNO,@TALHARSTKKOD,@TALHARSTKCINS,@TALHARSTKBRM,
@TALHARSTKMIKTAR,@TALHARACIKLAMA,@TALHARTALTAR,@TALHARKAYNAK,@TALHARKAYNAKREF,@TALHARDEPO,@TALHARONDEPO)"
					Command.Parameters.Clear()
					AddParameter("@TALHARFISID", _Hareket.TALFISID)
					AddParameter("@TALHARTAKIPNO", evrakNo)
					AddParameter("@TALHARSTKKOD", Item.TALHARSTKKOD)
					AddParameter("@TALHARSTKCINS", Item.TALHARSTKCINS)
					AddParameter("@TALHARSTKBRM", Item.TALHARSTKBRM)
					' The quantity goes through Con.DecimalToSting, like the dates go through
					' DateToSting.
					AddParameter("@TALHARSTKMIKTAR", Con.DecimalToSting(Item.TALHARSTKMIKTAR))
					AddParameter("@TALHARACIKLAMA", Item.TALHARACIKLAMA)
					' The date and source are taken from the header, not from the line, so all
					' lines of one header share them.
					AddParameter("@TALHARTALTAR", Con.DateToSting(_Hareket.TALFISTAR))
					AddParameter("@TALHARKAYNAK", CInt(_Hareket.TALFISKAYNAK))
					AddParameter("@TALHARKAYNAKREF", Item.TALHARKAYNAKREF)
					AddParameter("@TALHARDEPO", Item.TALHARDEPO)
					AddParameter("@TALHARONDEPO", Item.TALHARONDEPO)
					Command.ExecuteNonQuery()
					Command.Parameters.Clear()
				Next
			Catch ex As Exception
				' A bare Throw keeps the original exception and its stack trace for the caller.
				Throw
			End Try
		End Sub
		''' <summary>
		''' The header row is deleted first. If that fails, the lines are left as they are, because
		''' the catch skips the second delete.
		''' </summary>
		Public Sub DeleteDepoTalep(Id As Integer)
			Try
				Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TDEPTALFIS where TALFISID=@TALFISID"
				Command.Parameters.Clear()
				AddParameter("@TALFISID", Id)
				Command.ExecuteNonQuery()
				Command.Parameters.Clear()
				DeleteDepoTalepHareket(Id)
			Catch ex As Exception
				Msg.Hata(ex)
			End Try
		End Sub
		''' <summary>
		''' Removes every line with this header ID. Finding no rows is not an error.
		''' </summary>
		Public Sub DeleteDepoTalepHareket(FisId As Integer)
			Try
				Command.CommandText = "DELETE FROM " & Islemler.SirketName & "..TDEPTALHAR where TALHARFISID=@TALHARFISID"
				Command.Parameters.Clear()
				AddParameter("@TALHARFISID", FisId)
				Command.ExecuteNonQuery()
				Command.Parameters.Clear()
			Catch ex As Exception
				Msg.Hata(ex)
			End Try
		End Sub
		''' <summary>
		''' Uses the command passed in, not the Command field. It opens a closed connection and
		''' leaves it open. It reads SABITLER first and falls back to TSABITLER. It returns 0 when
		''' neither table has a matching row.
		''' </summary>
		Public Function Takip(command As SqlCommand) As Integer
			Dim dr As SqlDataReader = Nothing
			Try
				Dim result As Integer = 0
				If command.Connection.State = ConnectionState.Closed Then command.Connection.Open()
				command.CommandText = "select TOP 1 SABITINT from " & Islemler.SirketName & "..SABITLER WITH(NOLOCK) 
WHERE SABITMODUL='" & ElleVel.Obredex.Enums.Moduller.Depo & "' AND SABITKONU='" & ElleVel.Obredex.Enums.Params.ParamKonu.Depo.GDepoTalepTakipNo & "'"
				dr = command.ExecuteReader
				If dr.Read Then
					' The value is read through its string form and converted to Integer when
					' assigned.
					result = dr("SABITINT").ToString
				Else
					' The first reader must be closed before a second ExecuteReader can run on the
					' same connection.
					dr.Close()
					command.CommandText = "select TOP 1 SABITINT from " & Islemler.SirketName & "..TSABITLER WITH(NOLOCK) 
WHERE SABITMODUL='" & ElleVel.Obredex.Enums.Moduller.Depo & "' AND SABITKONU='" & ElleVel.Obredex.Enums.Params.ParamKonu.Depo.GDepoTalepTakipNo & "'"
					dr = command.ExecuteReader
					If dr.Read Then
						result = dr("SABITINT").ToString
					End If
				End If
				dr.Close()
				Return result
			Catch ex As Exception
				' The reader is closed here too, so an error does not leave the connection busy.
				If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
				' The error is rethrown as a plain Exception whose message holds the original
				' message and stack trace. The original exception type is not kept.
				Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
			End Try
		End Function
	End Class
End Namespace
