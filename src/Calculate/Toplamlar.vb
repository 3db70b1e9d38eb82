' Computes the totals of one invoice or order line: gross amount, up to five cascading line
' discounts, a general discount, VAT and net figures. It works in local currency, or, when a
' positive exchange rate is given, first in foreign currency and then converts. Calculate takes a
' Values object and builds the gross through CalTutar or CalDovTutar. It then walks the five
' discounts in order, so each one works on the base left by the ones before, applies the general
' discount and VAT, and fills an IResult, writing derived discount percentages back into the
' Values it was given. CalculateDoviz separately groups a list of foreign-currency lines into a
' DataTable with one row per currency code and rate pair, using column names supplied by the
' caller.
Imports System.Math


Namespace Calculate
Public Class Toplamlar

    ''' <summary>
    ''' Set to the argument at the start of each Calculate call and read throughout it; it keeps
    ''' pointing at the caller's object afterwards, and every later call on the same instance
    ''' replaces it.
    ''' </summary>
    Private Value As Values

    ''' <summary>
    ''' Local-currency gross is quantity times unit price, e.g. 10 × 5 = 50. The Try block only
    ''' rethrows, so any exception reaches the caller unchanged.
    ''' </summary>
    Public Function CalTutar(ByVal _Value As Values) As Decimal
        Try


            Return _Value.Miktar * _Value.Fiyat


        Catch ex As Exception

            Throw

        End Try
    End Function
    ''' <summary>
    ''' Foreign-currency gross is quantity times the foreign unit price; Calculate converts it with
    ''' DovKur itself, so Fiyat is not used on this path.
    ''' </summary>
    Public Function CalDovTutar(ByVal _Value As Values) As Decimal
        Try


            Return _Value.Miktar * _Value.DovFiyat


        Catch ex As Exception

            Throw

        End Try
    End Function

    ''' <summary>
    ''' A DovKur above zero switches every step to foreign-currency arithmetic followed by
    ''' conversion; zero or negative means local currency only. Because Values is a class, the
    ''' IskYuz1–5 values recomputed from fixed discount amounts land in the caller's object as well
    ''' as in the result.
    ''' </summary>
    Public Function Calculate(ByVal _Value As Values) As IResult
        Try

            Value = _Value

            Dim Tutar As Decimal = 0
            Dim DovTutar As Decimal = 0


            ' Foreign example: Miktar 2, DovFiyat 10, DovKur 30 give DovTutar 20 and Tutar 600.
            If (Value.DovKur > 0) Then
                DovTutar = CalDovTutar(Value)
                Tutar = DovTutar * Value.DovKur
            Else
                Tutar = CalTutar(Value)
            End If

            ' KdvMatrahi is the running local base that each discount reduces. DovKdvMatrahi is
            ' its foreign counterpart and stays 0 on the local path, where the DSIskTut values
            ' also stay 0, so the foreign subtractions below change nothing there.
            Dim KdvMatrahi As Decimal = Tutar
            Dim DovKdvMatrahi As Decimal = If(Value.DovKur > 0, DovTutar, 0)

            ' SIskTut1–5 hold each line discount in local currency and DSIskTut1–5 the same
            ' discount in foreign currency; a slot that is not set keeps 0 in both.
            Dim SIskTut1 As Decimal = 0
            Dim SIskTut2 As Decimal = 0
            Dim SIskTut3 As Decimal = 0
            Dim SIskTut4 As Decimal = 0
            Dim SIskTut5 As Decimal = 0

            Dim DIskTut1 As Decimal = 0
            Dim DIskTut2 As Decimal = 0
            Dim DIskTut3 As Decimal = 0
            Dim DIskTut4 As Decimal = 0
            Dim DIskTut5 As Decimal = 0

            Dim DSIskTut1 As Decimal = 0
            Dim DSIskTut2 As Decimal = 0
            Dim DSIskTut3 As Decimal = 0
            Dim DSIskTut4 As Decimal = 0
            Dim DSIskTut5 As Decimal = 0

            ' Discounts are only applied when the gross is positive; otherwise all five amounts
            ' stay 0 and the result simply carries the percentages already in Values.
            If Tutar > 0 Or DovTutar > 0 Then

                ' In each slot a fixed amount takes precedence over a percentage: when IskTut1 is
                ' positive, IskYuz1 is recomputed from it (rounded to five decimals) and
                ' overwritten. Local example: Tutar 50 and IskTut1 5 give IskYuz1 10 and a base of
                ' 45.
                If (Value.IskTut1 > 0) Then
                    If (Value.DovKur > 0) Then 'DÖVİZLİ
                        ' On this path the fixed amount is read as foreign currency and converted
                        ' at DovKur.
                        DSIskTut1 = Value.IskTut1
                        SIskTut1 = DSIskTut1 * Value.DovKur

                        Value.IskYuz1 = Round((DSIskTut1 * 100) / DovKdvMatrahi, 5) ' HESAPLANIYOR

                    Else 'TL
                        SIskTut1 = Value.IskTut1
                        Value.IskYuz1 = Round((SIskTut1 * 100) / KdvMatrahi, 5) ' HESAPLANIYOR

                    End If

                    ' Reducing both bases after each slot makes the discounts cascade: slot 2
                    ' works on what slot 1 left, and so on.
                    KdvMatrahi = KdvMatrahi - SIskTut1
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut1

                ElseIf (Value.IskYuz1 > 0) Then 'İSKONTO TL İLE
                    ' Percentage path. Local: base 50 at 10 % gives SIskTut1 5. Foreign:
                    ' DovKdvMatrahi 20 at 10 % gives DSIskTut1 2, converted at rate 30 to SIskTut1
                    ' 60.
                    If (Value.DovKur > 0) Then


                        ' İSKONTO DÖVİZLİ HESAPLANIYOR
                        DSIskTut1 = (DovKdvMatrahi * Value.IskYuz1) / 100
                        SIskTut1 = DSIskTut1 * Value.DovKur


                    Else


                        SIskTut1 = (KdvMatrahi * Value.IskYuz1) / 100

                    End If

                    KdvMatrahi = KdvMatrahi - SIskTut1
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut1

                End If

                ' Slot 2 follows slot 1's rules on the reduced base. Continuing the local example,
                ' base 45 with IskYuz2 10 gives SIskTut2 4.5 and a base of 40.5.
                If (Value.IskTut2 > 0) Then
                    If (Value.DovKur > 0) Then 'DÖVİZLİ
                        DSIskTut2 = Value.IskTut2
                        SIskTut2 = DSIskTut2 * Value.DovKur


                        ' The recomputed percentage is relative to the base left after slot 1, not
                        ' to the gross.
                        Value.IskYuz2 = Round(((DSIskTut2 * 100) / DovKdvMatrahi), 5)

                    Else 'TL
                        SIskTut2 = Value.IskTut2



                        Value.IskYuz2 = Round(((SIskTut2 * 100) / KdvMatrahi), 5)

                    End If

                    KdvMatrahi = KdvMatrahi - SIskTut2
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut2

                ElseIf (Value.IskYuz2 > 0) Then 'İSKONTO TL İLE

                    If (Value.DovKur > 0) Then

                        ' İSKONTO DÖVİZLİ HESAPLANIYOR
                        DSIskTut2 = (DovKdvMatrahi * Value.IskYuz2) / 100
                        SIskTut2 = DSIskTut2 * Value.DovKur

                    Else


                        SIskTut2 = (KdvMatrahi * Value.IskYuz2) / 100

                    End If

                    KdvMatrahi = KdvMatrahi - SIskTut2
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut2

                End If

                ' Slot 3 uses the same precedence and cascade rules on the base left after slots 1
                ' and 2.
                If (Value.IskTut3 > 0) Then
                    If (Value.DovKur > 0) Then 'DÖVİZLİ
                        DSIskTut3 = Value.IskTut3
                        SIskTut3 = DSIskTut3 * Value.DovKur

                        Value.IskYuz3 = Round((DSIskTut3 * 100) / DovKdvMatrahi, 5)
                    Else 'TL
                        SIskTut3 = Value.IskTut3

                        Value.IskYuz3 = Round((SIskTut3 * 100) / KdvMatrahi, 5)
                    End If

                    KdvMatrahi = KdvMatrahi - SIskTut3
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut3

                ElseIf (Value.IskYuz3 > 0) Then 'İSKONTO TL İLE

                    If (Value.DovKur > 0) Then

                        ' İSKONTO DÖVİZLİ HESAPLANIYOR
                        DSIskTut3 = (DovKdvMatrahi * Value.IskYuz3) / 100
                        SIskTut3 = DSIskTut3 * Value.DovKur

                    Else


                        SIskTut3 = (KdvMatrahi * Value.IskYuz3) / 100

                    End If

                    KdvMatrahi = KdvMatrahi - SIskTut3
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut3

                End If

                ' Slot 4 works on the base left after slots 1 to 3.
                If (Value.IskTut4 > 0) Then
                    If (Value.DovKur > 0) Then 'DÖVİZLİ
                        DSIskTut4 = Value.IskTut4
                        SIskTut4 = DSIskTut4 * Value.DovKur

                        Value.IskYuz4 = Round((DSIskTut4 * 100) / DovKdvMatrahi, 5)

                    Else 'TL
                        SIskTut4 = Value.IskTut4

                        Value.IskYuz4 = Round((SIskTut4 * 100) / KdvMatrahi, 5)

                    End If

                    KdvMatrahi = KdvMatrahi - SIskTut4
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut4

                ElseIf (Value.IskYuz4 > 0) Then 'İSKONTO TL İLE

                    If (Value.DovKur > 0) Then

                        ' İSKONTO DÖVİZLİ HESAPLANIYOR
                        DSIskTut4 = (DovKdvMatrahi * Value.IskYuz4) / 100
                        SIskTut4 = DSIskTut4 * Value.DovKur

                    Else

                        SIskTut4 = (KdvMatrahi * Value.IskYuz4) / 100

                    End If


                    KdvMatrahi = KdvMatrahi - SIskTut4
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut4

                End If

                ' Slot 5 is the last line discount; the base it leaves is what the general
                ' discount and VAT work from.
                If (Value.IskTut5 > 0) Then
                    If (Value.DovKur > 0) Then 'DÖVİZLİ
                        DSIskTut5 = Value.IskTut5
                        SIskTut5 = DSIskTut5 * Value.DovKur

                        Value.IskYuz5 = Round((DSIskTut5 * 100) / DovKdvMatrahi, 5)
                    Else 'TL
                        SIskTut5 = Value.IskTut5

                        Value.IskYuz5 = Round((SIskTut5 * 100) / KdvMatrahi, 5)
                    End If

                    KdvMatrahi = KdvMatrahi - SIskTut5
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut5

                ElseIf (Value.IskYuz5 > 0) Then 'İSKONTO TL İLE

                    If (Value.DovKur > 0) Then

                        ' İSKONTO DÖVİZLİ HESAPLANIYOR
                        DSIskTut5 = (DovKdvMatrahi * Value.IskYuz5) / 100
                        SIskTut5 = DSIskTut5 * Value.DovKur

                    Else

                        SIskTut5 = (KdvMatrahi * Value.IskYuz5) / 100

                    End If


                    KdvMatrahi = KdvMatrahi - SIskTut5
                    DovKdvMatrahi = DovKdvMatrahi - DSIskTut5

                End If


            End If

            Dim IResult As New IResult

            ' The per-slot amounts in the result are in the line's own currency: foreign when
            ' DovKur is positive, local otherwise.
            If Value.DovKur > 0 Then

                IResult.IskontoTutari1 = DSIskTut1
                IResult.IskontoTutari2 = DSIskTut2
                IResult.IskontoTutari3 = DSIskTut3
                IResult.IskontoTutari4 = DSIskTut4
                IResult.IskontoTutari5 = DSIskTut5
            Else

                IResult.IskontoTutari1 = SIskTut1
                IResult.IskontoTutari2 = SIskTut2
                IResult.IskontoTutari3 = SIskTut3
                IResult.IskontoTutari4 = SIskTut4
                IResult.IskontoTutari5 = SIskTut5

            End If

            ' These percentages are read back from Values, so they include both the ones the
            ' caller set and any recomputed from fixed amounts.
            IResult.IskontoYuz1 = Value.IskYuz1
            IResult.IskontoYuz2 = Value.IskYuz2
            IResult.IskontoYuz3 = Value.IskYuz3
            IResult.IskontoYuz4 = Value.IskYuz4
            IResult.IskontoYuz5 = Value.IskYuz5
            ' The KdvMatrahi written to the result is always local currency, taken after the five
            ' line discounts.
            IResult.KdvMatrahi = KdvMatrahi


            Dim GenelIskTutari1 As Decimal = 0
            Dim SGenIskYuzTut As Decimal = 0

            ' The general discount applies once, after all line discounts, as a percentage of the
            ' remaining base. The check is for nonzero, so a negative percentage is applied too
            ' and raises the base. Local example: base 40.5 at 10 % gives 4.05.
            If (Value.GenIskYuz1 <> 0) Then

                'Genel İskonto
                If (Value.DovKur > 0) Then

                    ' The percentage is taken of the foreign base, and the amount is then
                    ' converted at DovKur.
                    SGenIskYuzTut = (DovKdvMatrahi * Value.GenIskYuz1) / 100
                    GenelIskTutari1 = SGenIskYuzTut * Value.DovKur

                Else

                    GenelIskTutari1 = (KdvMatrahi * Value.GenIskYuz1) / 100

                End If


                ' The general discount is taken from IResult.KdvMatrahi and from the local
                ' KdvMatrahi and DovKdvMatrahi used for VAT below.
                IResult.KdvMatrahi = IResult.KdvMatrahi - GenelIskTutari1
                KdvMatrahi = KdvMatrahi - GenelIskTutari1
                DovKdvMatrahi = DovKdvMatrahi - SGenIskYuzTut

            End If

            Dim KdvTutari As Decimal = 0
            Dim SKdvTutari As Decimal = 0

            ' The VAT rate is a percentage of the base left after the general discount. With no
            ' general discount, the local example's base 40.5 at 20 % gives 8.1.
            If (Value.KdvYuz <> 0) Then

                'KDV
                If (Value.DovKur > 0) Then

                    ' VAT is taken on the base after line discounts and the general discount.
                    SKdvTutari = (DovKdvMatrahi * Value.KdvYuz) / 100
                    ' VAT uses the same rate as every other step, so local VAT equals foreign VAT
                    ' × DovKur.
                    KdvTutari = SKdvTutari * Value.DovKur

                Else

                    KdvTutari = (KdvMatrahi * Value.KdvYuz) / 100

                End If

            End If

            IResult.KdvTutari = KdvTutari


            ' Sums of the five line discounts, local and foreign.
            Dim SToplamIskTut = SIskTut1 + SIskTut2 + SIskTut3 + SIskTut4 + SIskTut5
            Dim TskToplamIskTut = DSIskTut1 + DSIskTut2 + DSIskTut3 + DSIskTut4 + DSIskTut5

            ' ToplamIskonto and NetTutar are local and include the general discount. In the
            ' running example, 5 + 4.5 = 9.5 and the net is 50 − 9.5 = 40.5.
            IResult.ToplamIskonto = SToplamIskTut + GenelIskTutari1
            IResult.Tutar = Tutar

            Dim NetTutar As Decimal = Tutar - (SToplamIskTut + GenelIskTutari1)
            Dim DovNettutar As Decimal = DovTutar - (TskToplamIskTut + SGenIskYuzTut)

            ' Unit net price. With a quantity of zero the net total is returned as is rather than
            ' divided. Example: 40.5 / 10 = 4.05.
            Dim NetFiyat As Decimal = If(Value.Miktar = 0, NetTutar, (NetTutar / Value.Miktar))
            Dim DovNetFiyat As Decimal = If(Value.Miktar = 0, DovNettutar, (DovNettutar / Value.Miktar))

            IResult.NetFiyat = NetFiyat
            IResult.NetTutar = NetTutar

            IResult.GenelIskTutari1 = GenelIskTutari1


            ' This adds VAT to the local KdvMatrahi, after the general discount.
            IResult.ToplamTutar = KdvTutari + KdvMatrahi

            ' OtvMatrahi is the gross minus the five line discounts only, so unlike KdvMatrahi it
            ' is not reduced by the general discount.
            IResult.OtvMatrahi = Tutar - SToplamIskTut

            Return IResult

        Catch ex As Exception

            Throw

        End Try
    End Function
    ''' <summary>
    ''' Groups foreign-currency lines by the pair of currency code and rate, summing DovFiyat ×
    ''' Miktar per pair, and skips lines with an empty code. Example: (EUR, 30, 2 × 10), (EUR, 30, 1
    ''' × 5) and (EUR, 31, 1 × 1) give two rows, EUR/30/25 and EUR/31/1. The three field names
    ''' become column names and are also used to look up cells, so they must differ from each other.
    ''' </summary>
    Public Function CalculateDoviz(ByVal _Value As List(Of DovValues), _fieldnames As DovFieldName) As DataTable

        Try

            Dim dtDoviz = New DataTable
            dtDoviz.Columns.Add(_fieldnames.DovKodFielName, GetType(String))
            dtDoviz.Columns.Add(_fieldnames.DovKurFielName, GetType(Decimal))
            dtDoviz.Columns.Add(_fieldnames.DovTutarFielName, GetType(Decimal))

            For Each item As DovValues In _Value
                If Not item.DovKod = "" Then
                    ' Holds the index of the matching row, or -1 while no row has matched.
                    Dim islemYapildi As Integer = -1

                    ' The first line with a code always starts a new row; later lines scan the
                    ' existing rows in order.
                    If dtDoviz.Rows.Count = 0 Then
                        dtDoviz.Rows.Add(item.DovKod, item.DovKur, item.DovFiyat * item.Miktar)
                    Else

                        Dim sira As Integer = 0
                        For Each satir As DataRow In dtDoviz.Rows
                            ' Both rate and code must match; the same code at a different rate
                            ' gets its own row.
                            If satir(_fieldnames.DovKurFielName) = item.DovKur And satir(_fieldnames.DovKodFielName) = item.DovKod Then

                                islemYapildi = sira
                                Exit For

                            End If
                            ' For Each over Rows gives no index, so sira tracks the position of
                            ' satir.
                            sira = sira + 1
                        Next

                        If islemYapildi = -1 Then
                            dtDoviz.Rows.Add(item.DovKod, item.DovKur, item.DovFiyat * item.Miktar)
                        Else
                            ' Adds this line's amount to the matching row's running total in
                            ' place.
                            dtDoviz.Rows(islemYapildi).Item(_fieldnames.DovTutarFielName) += item.Miktar * item.DovFiyat
                        End If
                    End If

                End If

            Next


            Return dtDoviz


        Catch ex As Exception

            Throw ex

        End Try
    End Function


    Private Class DovizHesap
        Public Property Tutar As Decimal
        Public Property Kur As Decimal
        Public Property Kod As Decimal
    End Class
    ''' <summary>
    ''' One foreign-currency line given to CalculateDoviz; its amount in that currency is DovFiyat ×
    ''' Miktar.
    ''' </summary>
    Public Class DovValues
        Public Property Miktar As Decimal = 0
        Public Property DovFiyat As Decimal = 0
        Public Property DovKur As Decimal = 0
        Public Property DovKod As String = ""

    End Class
    ''' <summary>
    ''' Column names for the table built by CalculateDoviz, one each for code, rate and summed
    ''' amount.
    ''' </summary>
    Public Class DovFieldName
        Public Property DovKodFielName As String = ""
        Public Property DovKurFielName As String = ""
        Public Property DovTutarFielName As String = ""
    End Class
    ''' <summary>
    ''' Input to Calculate. A value of 0 leaves a discount slot, the general discount or VAT
    ''' unapplied. IskYuz1–5 are also outputs, overwritten whenever the matching IskTut is positive
    ''' and the gross is above zero.
    ''' </summary>
    Public Class Values
        Public Property Miktar As Decimal = 0
        Public Property Fiyat As Decimal = 0
        Public Property DovFiyat As Decimal = 0
        Public Property KdvYuz As Decimal = 0
        Public Property GenIskYuz1 As Decimal = 0
        Public Property IskYuz1 As Decimal = 0
        Public Property IskYuz2 As Decimal = 0
        Public Property IskYuz3 As Decimal = 0
        Public Property IskYuz4 As Decimal = 0
        Public Property IskYuz5 As Decimal = 0
        Public Property IskTut1 As Decimal = 0
        Public Property IskTut2 As Decimal = 0
        Public Property IskTut3 As Decimal = 0
        Public Property IskTut4 As Decimal = 0
        Public Property IskTut5 As Decimal = 0
        Public Property OtvYuz As Decimal = 0
        Public Property TevkifatYuz As Decimal = 0
        Public Property KdvDahil As Boolean = False
        Public Property DovKur As Decimal = 0
    End Class
    ''' <summary>
    ''' Output of Calculate. IskontoTutari1–5 are in the line's own currency, while Tutar, NetTutar,
    ''' NetFiyat, KdvMatrahi, KdvTutari, GenelIskTutari1, ToplamIskonto, ToplamTutar and OtvMatrahi
    ''' are in local currency.
    ''' </summary>
    Public Class IResult

        Public Property NetFiyat As Decimal = 0
        Public Property NetTutar As Decimal = 0
        Public Property Tutar As Decimal = 0
        Public Property ToplamTutar As Decimal = 0
        Public Property KdvMatrahi As Decimal = 0
        Public Property KdvTutari As Decimal = 0
        Public Property GenelIskTutari1 As Decimal = 0
        Public Property IskontoTutari1 As Decimal = 0
        Public Property IskontoTutari2 As Decimal = 0
        Public Property IskontoTutari3 As Decimal = 0
        Public Property IskontoTutari4 As Decimal = 0
        Public Property IskontoTutari5 As Decimal = 0
        Public Property IskontoYuz1 As Decimal = 0
        Public Property IskontoYuz2 As Decimal = 0
        Public Property IskontoYuz3 As Decimal = 0
        Public Property IskontoYuz4 As Decimal = 0
        Public Property IskontoYuz5 As Decimal = 0
        Public Property ToplamIskonto As Decimal = 0

        Public Property OtvMatrahi As Decimal = 0
        Public Property OtvTutari As Decimal = 0

    End Class

End Class
End Namespace
