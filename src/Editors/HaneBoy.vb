' Applies a single numeric format string to DevExpress calculator and button editors, using it
' together as display format, edit format and input mask. The HaneBoy constructor configures a
' repository item for grid columns, optionally with a calculator glyph button. Column adjusts an
' existing RepositoryItemButtonEdit. CalcEdit configures a standalone CalcEdit control: it always
' adds the button, re-assigns a zero value through the format, and derives Precision from formats
' such as n2. Each routine rethrows any exception to its caller.
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraEditors.Repository

Namespace Editors
Public Class HaneBoy
    Inherits RepositoryItemCalcEdit
    Public Sub New(ByVal Format As String, ByVal _ButtonType As ButtonType)
        Try
            ' Buttons are cleared first so the default calc-edit button is removed; with
            ' ButtonType.Normal the item ends up with no buttons at all.
            Buttons.Clear()
            ' The four appearance objects fill the EditorButton's normal, hovered, pressed and
            ' disabled appearance arguments and are left at their defaults.
            Dim Butt As New DevExpress.Utils.SerializableAppearanceObject
            Dim Butt1 As New DevExpress.Utils.SerializableAppearanceObject
            Dim Butt2 As New DevExpress.Utils.SerializableAppearanceObject
            Dim Butt3 As New DevExpress.Utils.SerializableAppearanceObject
            Dim button As New DevExpress.XtraEditors.Controls.EditorButtonImageOptions
            MyBase.AutoHeight = False
            If _ButtonType = ButtonType.Calculate Then
                button.Image = My.Resources.Resources.calculator16
                ' Width -1 lets the glyph button size itself. The button is enabled, visible and
                ' placed on the right (isLeft False), with no shortcut or tooltip.
                Buttons.AddRange(
            {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "",
            -1, True, True, False, button, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), Butt, Butt1,
         Butt2, Butt3, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
            End If

            DisplayFormat.FormatString = Format
            DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            EditFormat.FormatString = Format
            EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            ' The same format string also serves as the mask, so format and mask cannot differ.
            ' The name is fixed at CalcEditN2 whatever Format is.
            MaskSettings.Set("mask", Format)
            Me.Name = "CalcEditN2"
            UseMaskAsDisplayFormat = True
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Calculate adds the calculator glyph button; Normal leaves the cleared button list empty.
    ''' </summary>
    Enum ButtonType
        Calculate
        Normal
    End Enum

    ''' <summary>
    ''' Leaves the editor's buttons untouched, and sets the mask through the typed Numeric mask
    ''' settings rather than the constructor's string key.
    ''' </summary>
    Public Shared Sub Column(ByVal RepositoryItemButtonEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit, ByVal Format As String)
        Try
            RepositoryItemButtonEdit.DisplayFormat.FormatString = Format
            RepositoryItemButtonEdit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            RepositoryItemButtonEdit.EditFormat.FormatString = Format
            RepositoryItemButtonEdit.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            RepositoryItemButtonEdit.MaskSettings.Configure(Of DevExpress.Data.Mask.Internal.MaskSettings.Numeric)(Sub(settings) settings.MaskExpression = Format)
            RepositoryItemButtonEdit.Name = "CalcEditN2"
            RepositoryItemButtonEdit.UseMaskAsDisplayFormat = True
        Catch ax As Exception
            Throw ax
        End Try
    End Sub

    ''' <summary>
    ''' For a standalone control, this uses the Properties.Mask API with MaskType.Numeric and always
    ''' adds the calculator button.
    ''' </summary>
    Public Shared Sub CalcEdit(ByVal CalcEdit As DevExpress.XtraEditors.CalcEdit, ByVal Format As String)
        Try
            CalcEdit.Properties.Buttons.Clear()
            Dim Butt As New DevExpress.Utils.SerializableAppearanceObject
            Dim Butt1 As New DevExpress.Utils.SerializableAppearanceObject
            Dim Butt2 As New DevExpress.Utils.SerializableAppearanceObject
            Dim Butt3 As New DevExpress.Utils.SerializableAppearanceObject
            Dim button As New DevExpress.XtraEditors.Controls.EditorButtonImageOptions
            button.Image = My.Resources.Resources.calculator16
            CalcEdit.Properties.Buttons.AddRange(
            {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "",
            -1, True, True, False, button, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), Butt, Butt1,
         Butt2, Butt3, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})

            CalcEdit.Properties.DisplayFormat.FormatString = Format
            CalcEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            CalcEdit.Properties.EditFormat.FormatString = Format
            CalcEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            CalcEdit.Properties.Mask.EditMask = Format
            CalcEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
            CalcEdit.Properties.Mask.UseMaskAsDisplayFormat = True
            ' Worked case with Format n2: 0D.ToString("n2") yields a culture-formatted string such
            ' as "0.00". VB's implicit conversion, allowed with Option Strict off, turns it back
            ' into Decimal zero when it is assigned to Value.
            If CalcEdit.Value = 0 Then
                CalcEdit.Value = 0D.ToString(Format)
            End If
            ' Replace is case-sensitive. For n2 the result is "2", IsNumeric passes and Precision
            ' becomes 2. For N2 or #,##0.00 the result stays non-numeric, so Precision keeps its
            ' existing value.
            If IsNumeric(Format.Replace("n", "")) Then
                CalcEdit.Properties.Precision = Format.Replace("n", "")
            End If
        Catch dx As Exception
            Throw dx
        End Try
    End Sub
End Class
End Namespace
