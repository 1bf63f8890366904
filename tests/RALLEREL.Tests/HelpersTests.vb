Imports Xunit
Imports RALLEREL

' The shared helpers as the screens call them.
Public Class HelpersTests

    ' Types one key into a box the way the keyboard does, through the box's KeyPress handlers.
    Private Function typeKey(txt As TextBox, key As Char) As Boolean
        Dim e As New KeyPressEventArgs(key)
        ' Control.OnKeyPress is protected, so reflection calls it on the box. It raises KeyPress
        ' and every attached handler runs as it would for a typed key. A handler refuses a key by
        ' setting Handled, so True means the key would go into the box.
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(txt, New Object() {e})
        Return Not e.Handled
    End Function

    <Fact>
    Public Sub DecimalBoxRefusesSecondPointAndExtraDecimals()
        StartBehindLicenceCheck()
        Dim f As New frmAttendance   ' txtMaxMark: decimalTextBox(sender, False, e, 1, False)
        f.txtMaxMark.Text = "12"
        ' The caret goes after "12", where a typed point would land.
        f.txtMaxMark.SelectionStart = 2
        Assert.True(typeKey(f.txtMaxMark, "."c))
        Assert.False(typeKey(f.txtMaxMark, "a"c))
        f.txtMaxMark.Text = "12.5"
        f.txtMaxMark.SelectionStart = 4
        ' With a point and one decimal already in "12.5", a second point and a further decimal
        ' digit at the end are both refused.
        Assert.False(typeKey(f.txtMaxMark, "."c))
        Assert.False(typeKey(f.txtMaxMark, "3"c))
        ' At the start the same digit is accepted, giving "312.5", so the decimal limit applies
        ' only to digits typed after the point.
        f.txtMaxMark.SelectionStart = 0
        Assert.True(typeKey(f.txtMaxMark, "3"c))
    End Sub

    <Fact>
    Public Sub PaddingHelpersPadOrdinaryText()
        StartBehindLicenceCheck()
        ' As frmPatch's DeleteRelation puts a table name into its problems message.
        Assert.Equal("USATrialRemarks ", la("USATrialRemarksEntry", 15, 1))
        ' Each result is padded to the width and followed by one space, as these seven-character
        ' results for width 6 show.
        Assert.Equal("  Name ", ra("Name", 6))
        Assert.Equal(" Name  ", ca("Name", 6))
        Assert.Equal("  12.5 ", rav("12.5", 6))
    End Sub

    <Fact>
    Public Sub PickerReturnsTheTickedRows()
        StartBehindLicenceCheck()
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo) VALUES (1, 'A1', 'Anu', 1)")
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo) VALUES (2, 'A2', 'Binu', 2)")
        With Global.RALLEREL.My.MyProject.Forms.frmSelectPanel1
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True
            .currConn = conSchool
            .currWhere = "1=1"
            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currColWidth(3, 1, 1, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            .currCheck = ""
            .Show()
            ' The expected ids are read from the grid's first column in row order, so the check
            ' holds whatever the ClassNo,Name sort put first.
            Dim first As String = CStr(.dgdSelect.Rows(0).Cells(0).Value)
            Dim second As String = CStr(.dgdSelect.Rows(1).Cells(0).Value)
            .dgdSelect.Rows(0).Cells("colCheck").Value = True
            .dgdSelect.Rows(1).Cells("colCheck").Value = True
            .btnOK.PerformClick()
            Assert.Equal(first & "," & second, gSelectStringId)
        End With
    End Sub
End Class
