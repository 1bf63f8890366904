''' <summary>
''' Enables the given controls only while a box is fully Checked, so Indeterminate counts as off,
''' and sets each given box's CheckState from a value converted by CInt.
''' </summary>
Module mdlCheckbox
    Public Sub uChkControlSet(ByVal chkbx As CheckBox, ByVal ParamArray controls() As Control)
        For Each control As Object In controls
            control.Enabled = chkbx.CheckState = CheckState.Checked
        Next
    End Sub

    Public Sub uChkSetValue(ByVal chkVal As Object, ByVal ParamArray chks() As CheckBox)
        For Each chk As CheckBox In chks
            chk.CheckState = CInt(chkVal)
        Next
    End Sub

End Module
