''' <summary>
''' Helpers that clear or enable several controls at once, select a box's whole text, and filter key
''' presses in numeric boxes. The filters judge each key against the text as it would stand once the
''' key replaces the selection. They mark refused keys Handled and return True for keys let through.
''' PercentageTextBox adds a cap of 100 and then hands over to decimalTextBox.
''' </summary>
Module mdlTextbox
    Public Sub uTxtClear(ByVal ParamArray txts() As Control)
        For Each txt As Control In txts
            txt.Text = ""
        Next
    End Sub

    Public Sub uTxtBoxEnable(ByVal tEnable As Boolean, ByVal ParamArray txts() As Control)
        For Each txt As Control In txts
            txt.Enabled = tEnable
        Next
    End Sub

    Public Sub textBoxSelectAll(ByVal txt As TextBox)
        txt.SelectionStart = 0
        txt.SelectionLength = txt.Text.Length
    End Sub

    ' Key-press filter of a numeric box: digits, control keys, one point (none in an integer box)
    ' with at most decimalPlace digits after it, and a leading minus sign where NetgativeSign.
    Public Function decimalTextBox(ByVal txt As TextBox, ByVal IntegerTextBox As Boolean, ByVal e As KeyPressEventArgs, Optional ByVal decimalPlace As Integer = 2, Optional ByVal NetgativeSign As Boolean = False) As Boolean
        ' A typed key replaces the selection, so the checks use the text without it: "12.34" with
        ' "34" selected leaves "12.", with the point at index 2.
        Dim kept As String = txt.Text.Remove(txt.SelectionStart, txt.SelectionLength)
        Dim pointAt As Integer = kept.IndexOf(".")
        If Char.IsControl(e.KeyChar) Then
        ElseIf Char.IsDigit(e.KeyChar) Then
            ' In "1.25" with the caret at the end, 4 - 1 - 1 = 2 digits already follow the point,
            ' so with two places a third digit is refused.
            If pointAt >= 0 AndAlso txt.SelectionStart > pointAt AndAlso kept.Length - pointAt - 1 >= decimalPlace Then e.Handled = True
        ElseIf e.KeyChar = "." Then
            If IntegerTextBox OrElse decimalPlace <= 0 OrElse pointAt >= 0 OrElse kept.Length - txt.SelectionStart > decimalPlace Then e.Handled = True
        ElseIf e.KeyChar = "-" Then
            If Not NetgativeSign OrElse txt.SelectionStart <> 0 OrElse kept.StartsWith("-") Then e.Handled = True
        Else
            e.Handled = True
        End If
        Return Not e.Handled
    End Function

    Public Function PercentageTextBox(ByVal txt As TextBox, ByVal IntegerTextBox As Boolean, ByVal e As KeyPressEventArgs, Optional ByVal decimalPlace As Integer = 2, Optional ByVal NetgativeSign As Boolean = False) As Boolean
        If IsNumeric(e.KeyChar) AndAlso Val(txt.Text + e.KeyChar) > 100 Then
            e.Handled = True
            Return False
        End If
        Return decimalTextBox(txt, IntegerTextBox, e, decimalPlace, NetgativeSign)
    End Function
End Module
