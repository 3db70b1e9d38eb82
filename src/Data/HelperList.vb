Imports System.Reflection

Namespace Data
    ''' <summary>
    ''' Turns table rows into model objects: each column goes into the public field or property of
    ''' the same name (case ignored), converted to its type. NULL values and columns with no such
    ''' member leave the member at its default.
    ''' </summary>
    Public Class HelperList
        Public Shared Function DataTableToList(Of T As New)(ByVal Tablo As DataTable) As List(Of T)
            Try
                Dim Liste As New List(Of T)
                For Each Satir As DataRow In Tablo.Rows
                    Liste.Add(SatirdanNesne(Of T)(Satir))
                Next
                Return Liste
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The first row as an object; an empty table gives an object with its defaults.
        ''' </summary>
        Public Shared Function DataTableToClass(Of T As New)(ByVal Tablo As DataTable) As T
            Try
                If Tablo.Rows.Count = 0 Then Return New T
                Return SatirdanNesne(Of T)(Tablo.Rows(0))
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Shared Function SatirdanNesne(Of T As New)(ByVal Satir As DataRow) As T
            Dim Nesne As New T
            Dim Bayrak = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
            For Each Sutun As DataColumn In Satir.Table.Columns
                Dim Deger = Satir(Sutun)
                If IsDBNull(Deger) Then Continue For
                Dim Alan = GetType(T).GetField(Sutun.ColumnName, Bayrak)
                Dim Ozellik = GetType(T).GetProperty(Sutun.ColumnName, Bayrak)
                If Alan IsNot Nothing Then
                    Alan.SetValue(Nesne, Donustur(Deger, Alan.FieldType))
                ElseIf Ozellik IsNot Nothing AndAlso Ozellik.CanWrite Then
                    Ozellik.SetValue(Nesne, Donustur(Deger, Ozellik.PropertyType), Nothing)
                End If
            Next
            Return Nesne
        End Function

        Private Shared Function Donustur(ByVal Deger As Object, ByVal Tip As Type) As Object
            Dim Hedef = If(Nullable.GetUnderlyingType(Tip), Tip)
            If Hedef.IsInstanceOfType(Deger) Then Return Deger
            If Hedef.IsEnum Then Return [Enum].ToObject(Hedef, Deger)
            Return System.Convert.ChangeType(Deger, Hedef)
        End Function
    End Class
End Namespace
