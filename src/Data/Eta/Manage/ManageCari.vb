' COMPILE-ONLY PLACEHOLDER (not for /work/main): lets the project build while ManageCari is being written.
Namespace Data.Eta.Manage
Public Class ManageCari
    Public Sub New(_Command As SqlClient.SqlCommand, _MasterName As String, _KulKod As String)
    End Sub
    Public Function BankaToCari(Banka As Models.ModelBankaGrup.BANKAFIS) As IResult
        Throw New NotImplementedException()
    End Function
    Public Sub DeleteCariTopRefFis(TopRefNo As Integer)
        Throw New NotImplementedException()
    End Sub
    Public Sub DeleteCariFis(RefNo As Integer)
        Throw New NotImplementedException()
    End Sub
    Public Function InsertCariFis(Fisler As List(Of Models.ModelCariGrup.CARFIS)) As List(Of IResult)
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
