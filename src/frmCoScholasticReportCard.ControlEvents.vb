' Drives the co-scholastic report card form: the Excel page setup, handlers that switch logo
' fields and start printing or export, and a custom picker for the term combo. Choosing the entry
' with value -9998 fills the checkbox list lstCustom from the combo, ticks any Ids saved earlier
' and shows pnlCustom. OK then stores the checked Ids in dsCustom as a row holding the Name, an
' IN(...) condition and the comma-joined Ids. contentDelete, customAdd, listCheck and the Cancel
' handler all read dsCustom.Tables(0), which customok builds. The field chkLod stops the
' select-all box from re-ticking the whole list when the list itself changes the box, and the
' combo handlers act only when their combo is the active control.
Imports Microsoft.Office.Interop
Imports eSSOnline
Imports VB = Microsoft.VisualBasic

Partial Public Class frmCoScholasticReportCard
    Inherits System.Windows.Forms.Form

    ' Function to set the page setup part of the worksheet
    Private Sub pageSetUpSection(shXL As Excel.Worksheet)

        ' Zoom takes the track bar value as a percentage of normal size, the same number
        ' trackBar_Scroll shows in its label, so the label and the printed scale agree.
        With shXL.PageSetup
            .RightMargin = 0                                    ' Set the right margin to zero
            .LeftMargin = 0                                     ' Set the left margin to zero
            .TopMargin = 0.5                                    ' Set the top margin
            .BottomMargin = 0.5                                 ' Set the bottom margin
            .CenterHorizontally = True                          ' Center the worksheet data horizontally
            .CenterVertically = True                            ' Center the worksheet data vertically

            If Me.chkA4.Checked Then                '14-08-2023
                .PaperSize = Excel.XlPaperSize.xlPaperA4            ' Set the page size to A4
            Else
                .PaperSize = Excel.XlPaperSize.xlPaperA5            ' Set the page size to A5
            End If

            .Orientation = Excel.XlPageOrientation.xlLandscape  ' Set the orientation of the page to landscape
            .PrintGridlines = False
            .Zoom = Me.trackBar.Value
        End With

    End Sub

#Region "Course Lisiting through Checkbox"

    ''' <summary>
    ''' Ticks or clears every list item to match the select-all box, except while chkLod is 1, which
    ''' lstCustom_ItemCheck sets when it changes this box from code. chkLod is set back to 0
    ''' afterwards either way.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged

        Try
            'For loading data only no event occur
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For col As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(col).Checked = True
                    Next
                Else
                    For col As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(col).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's Checked changes, so the item being changed is judged by
    ''' e.NewValue and every other item by its current Checked. The first unchecked item found
    ''' clears the select-all box and returns; if there is none, the box is ticked. Example: with
    ''' three items, 0 and 2 ticked, ticking item 1 counts all three as ticked and ticks the box.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck

        Try
            For col As Integer = 0 To lstCustom.Items.Count - 1
                If col = e.Index Then
                    If e.NewValue <> CheckState.Unchecked Then
                    Else
                        ' With chkLod = 1, chkCustomSelectAll_CheckedChanged skips its loop, so
                        ' clearing the box here does not uncheck the rest of the list.
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If lstCustom.Items(col).Checked = True Then

                    Else
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next

            ' All the items are checked
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' customOKk leaves the checked Ids in strarray and their count in index. When some Ids are
    ''' checked and the open picker is the term one, the saved term row in dsCustom is replaced by a
    ''' new one. When none are checked, the combo is set to -9999 and the saved term row is removed.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click

        Try
            customOKk()                                                                                 '30.03.2017
            If index > 0 Then
                If cmbString = clscustomarray.Term Then                                                                     '30.03.2017
                    contentDelete(clscustomarray.Term)                                                              '30.03.2017
                    ' Clearing the box here also runs chkCustomSelectAll_CheckedChanged with
                    ' chkLod at 0, which unchecks every list item. The Ids are already copied into
                    ' strarray, so customAdd still gets them.
                    chkCustomSelectAll.Checked = False                                                                  '30.03.2017
                    customAdd(clscustomarray.Term, strarray)
                End If                                                                                      '30.03.2017
            Else
                ctrl.SelectedValue = -9999
                contentDelete(clscustomarray.Term)                                                              '30.03.2017
                chkCustomSelectAll.Checked = False
            End If
            ' Setting SelectedValue raises the combo's SelectedIndexChanged, but the term handler
            ' acts only when the combo is the active control, and ctrl.Focus() comes only after
            ' this. So the picker is not reopened.
            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
            End If
            ctrl.Focus()
            uEnableControls(True, cboCourse, cboDivision, btnSelStudents, cbocoScholasticTerm, btnPrint, btnExport, chkShowTools)
            pnlCustom.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub                                                                                             '13.12.2016
    ''' <summary>
    ''' Closes the picker without saving. bln becomes 1 when dsCustom already holds a row whose
    ''' first column, Name, equals cmbString, and that earlier selection is then kept. With an empty
    ''' table, the term combo is reset to -9999. With no saved row, a course picker whose combo has
    ''' no selection also drops its course row.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click

        pnlCustom.Visible = False                                                                           '02.03.2017
        Dim bln As Integer                                                                                              '10.7.2017
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1                                                   '10.7.2017
                If dsCustom.Tables(0).Rows(i)(0) = cmbString Then                                                       '10.7.2017
                    bln = 1
                End If
            Next
        Else                                                                                                            '10.7.2017
            cbocoScholasticTerm.SelectedValue = -9999
        End If
        If bln = 0 Then                                                                                                 '10.7.2017
            ctrl.Focus()                                                                                                    '24.6.2017 Check SelectedIndex
            If cmbString = clscustomarray.Course Then                                                                    '27.12.2016
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Course)                                                                    '13.03.2017
                    chkCustomSelectAll.Checked = False
                End If
            End If                                                                                                    '03.12.2016
        End If
        ' Unchecking the box also unchecks every list item through
        ' chkCustomSelectAll_CheckedChanged, since chkLod is 0; dsCustom is not touched by this.
        chkCustomSelectAll.Checked = False
        uEnableControls(True, cboCourse, cboDivision, btnSelStudents, cbocoScholasticTerm, btnPrint, btnExport, chkShowTools)

    End Sub
    ''' <summary>
    ''' The ActiveControl name check lets only a user's pick through, so values set from code, as in
    ''' btnCustomOK_Click, change nothing here. The value -9998 fills and opens the term picker and
    ''' disables the other controls until OK or Cancel. Any other value hides the panel and drops
    ''' the saved term selection.
    ''' </summary>
    Private Sub cbocoScholasticTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbocoScholasticTerm.SelectedIndexChanged

        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cbocoScholasticTerm" Then   '24.6.2017
                    If cbocoScholasticTerm.SelectedValue <> Nothing Then    '22.7.2017
                        ' For -9998 and -99999 the select-all box keeps its state; any other value
                        ' clears it.
                        If cbocoScholasticTerm.SelectedValue <> -9998L AndAlso cbocoScholasticTerm.SelectedValue <> -99999L Then
                            chkCustomSelectAll.Checked = False
                        End If
                        ' ctrl records which combo opened the picker; btnCustomOK_Click and
                        ' btnCustomCancel_Click later set its value and return focus to it.
                        ctrl = cbocoScholasticTerm
                        If cbocoScholasticTerm.SelectedValue = -9998L Then
                            listCheck(clscustomarray.Term, cbocoScholasticTerm)                                                 '04.01.2017
                            showSelectCustom(cbocoScholasticTerm)                                                               '04.01.2017
                            cmbString = clscustomarray.Term                                                                     '30.03.2017
                            uEnableControls(False, cboCourse, cboDivision, btnSelStudents, cbocoScholasticTerm, btnPrint, btnExport, chkShowTools)            '26.02.2017
                            cbocoScholasticTerm.Focus()
                        Else                                                                                                    '01.03.2017
                            ' Array.Clear empties the Ids left from the last picker but keeps the
                            ' array's length.
                            If IsNothing(arrayId) = False Then                                                                  '17.8.2017 Clear the array
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If
                            pnlCustom.Visible = False                                                                           '04.01.2017
                            contentDelete(clscustomarray.Term)                                                                  '30.03.2017
                            chkCustomSelectAll.Checked = False
                            cbocoScholasticTerm.Focus()
                        End If
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' The Ids come from SubItems(1), the zero-width Id column set up in listLoad. CInt throws on
    ''' text that is not a number, and the caller's Try catches it. Example: items with Ids 5, 8 and
    ''' 11, with only 5 and 11 checked, give strarray(0)=5, strarray(1)=11 and index=2. When the
    ''' list is shorter than strarray, the extra slots stay 0 after Array.Clear.
    ''' </summary>
    Private Sub customOKk()                                                                                 '18.11.2016

        ' strarray is grown first to hold every item, so the write below has a slot for each
        ' checked one. After the loop, index holds the count of checked items.
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then
                strarray(index) = CInt(lstCustom.Items(i).SubItems(1).Text)
                index = index + 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Empties dsCustom and adds the table that the other picker methods read as Tables(0).
    ''' Columns.Add with only a name makes Name, Condition and Id String columns.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()                                                                                                '16.04.2017 From OK button
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")                                                                            '2.9.2017
    End Sub
    ''' <summary>
    ''' Marks every row whose Name matches; AcceptChanges then commits the deletions, so those rows
    ''' leave the table before customAdd or listCheck read it. With no rows, nothing happens.
    ''' </summary>
    Private Sub contentDelete(Name As String)

        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next
            dsCustom.AcceptChanges()                                                                                    '17.02.2017
        End If
    End Sub
    ''' <summary>
    ''' Joins only the first index entries of value, not value.Length, so stale slots past the
    ''' checked count are ignored. Example: value {3, 7, 9, 0} with index 3 gives customCourseId
    ''' "3,7,9" and Condition Name &amp; " IN(3,7,9) ".
    ''' </summary>
    Private Sub customAdd(Name As String, value As Integer())                                           '11.12.2016          '28.01.2017

        ' Commits earlier edits, so the row appended below is the table's only pending change.
        dsCustom.AcceptChanges()

        For intI = 0 To index - 1
            If intI = 0 Then
                customCourseId = value(intI)
            Else
                customCourseId = customCourseId & "," & value(intI)
            End If
        Next

        Dim CustomCondition As String
        CustomCondition = Name & " " & "IN(" & customCourseId & ") "

        Dim RowIndex As Integer
        ' RowIndex is the row count before Rows.Add, which is the index the appended row receives.
        RowIndex = dsCustom.Tables(0).Rows.Count

        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(RowIndex)("Name") = Name
        dsCustom.Tables(0).Rows(RowIndex)("Condition") = CustomCondition
        dsCustom.Tables(0).Rows(RowIndex)("Id") = customCourseId                                                '2.9.2017

    End Sub
    ''' <summary>
    ''' Rebuilds lstCustom from the combo's items from index 2 onward, so the first two entries are
    ''' never listed. Each item gets an empty first cell, then column 0 of the combo row as Id and
    ''' column 1 as Name, matching listLoad's columns. The Ids saved for Name in dsCustom are split
    ''' on commas, and each list item whose Id text equals one part is ticked. Example: saved "4,12"
    ''' ticks the items with Id 4 and 12.
    ''' </summary>
    Private Sub listCheck(Name As String, cbo As ComboBox)                                          ' 03.01.2017

        If IsNothing(arrayId) = False Then                                                              '23.02.2017 Clear the array before assiging New data
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()                                                                         '28.12.2016
        If cbo.Name = cboCourse.Name Then                                                                           '05.01.2017
            For j = 2 To cbo.Items.Count - 1                                                                        '28.12.2016
                'Select 0th element and 1st element
                Dim lstCus = New ListViewItem                                                                       '28.12.2016
                lstCus.SubItems.Add(cbo.Items(j)(0))                                                                '28.12.2016 '0 For Id column
                lstCus.SubItems.Add(cbo.Items(j)(1))                                                                '28.12.2016 '1 for Name column
                'End : Select 0th element and 1st element
                lstCustom.Items.Add(lstCus)                                                                         '28.12.2016
            Next                                                                                                    '28.12.2016
        Else                                                                                                        '05.01.2017
            For j = 2 To cbo.Items.Count - 1                                                                        '05.01.2017
                'Select 0th element and 1st element                                                                 '05.01.2017
                Dim lstCus = New ListViewItem                                                                       '05.01.2017
                lstCus.SubItems.Add(cbo.Items(j)(0))                                                                '30.03.2017
                lstCus.SubItems.Add(cbo.Items(j)(1))                                                                '30.03.2017
                'End : Select 0th element and 1st element                                                           '05.01.2017
                lstCustom.Items.Add(lstCus)                                                                         '05.01.2017
            Next                                                                                                    '05.01.2017
        End If

        ' If several rows share this Name, the last one's Ids win. If none does, arrayId keeps
        ' only the empty slots left by Array.Clear.
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1                                                              ' Check the datas in grid dsource
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next

        If IsNothing(arrayId) = False Then                                                              '23.02.2017
            For k = 0 To arrayId.Length - 1
                For col As Integer = 0 To lstCustom.Items.Count - 1                                                 ' Check the data in ListView
                    ' This is a text comparison, so an Id is matched only when its text is exactly
                    ' the same as the saved part.
                    If arrayId(k) = lstCustom.Items(col).SubItems(1).Text Then
                        ' Ticking an item raises lstCustom_ItemCheck, which keeps the select-all
                        ' box in step with the list.
                        lstCustom.Items(col).Checked = True
                    End If
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' The combo's Left and Top are relative to grpCo_Scholastic, so adding the group's offsets
    ''' places the panel right under the combo in the group's parent. Example: a group at (10, 20)
    ''' and a combo at (100, 30) with height 21 give (110, 71).
    ''' </summary>
    Private Sub showSelectCustom(cbo As ComboBox)                                                       '03.01.2017
        pnlCustom.Visible = True
        pnlCustom.Focus()
        pnlCustom.Location = New Point((cbo.Left + grpCo_Scholastic.Left), (cbo.Top + cbo.Height + grpCo_Scholastic.Top))
        pnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' Sets up three columns: an 18-wide one that shows the checkbox, a zero-width Id column read
    ''' as SubItems(1) by customOKk and listCheck, and the visible Name. With headers hidden, only
    ''' the checkbox and the name show.
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub

#End Region

    ''' <summary>
    ''' Any failure in init is reported through errorTrap instead of escaping the Load event.
    ''' </summary>
    Private Sub frmCoScholasticReportCard_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            init()                                                                      ' Call the init() procedure
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Acts only when the user changed the course. Divisions and terms are refilled, and the saved
    ''' term selection is dropped because the term list has just been reloaded.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged

        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then     '24.6.2017
                    If cboCourse.SelectedValue <> Nothing Then  '2.3.2017
                        fillDivision()                                                          ' Call the fillDivision() procedure
                        fillco_Scholastic_Term()                                                ' Call the fillco_Scholastic_Term()
                        contentDelete(clscustomarray.Term)                                                      '02.03.2017
                        chkCustomSelectAll.Checked = False
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Runs clearStdents on every change, with no active-control check, so it also runs when the
    ''' division is set from code.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged

        Try
            clearStdents()                                                              ' Call the clearStdents() Procedure
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub chkCBSELogo_CheckedChanged(sender As Object, e As EventArgs) Handles chkCBSELogo.CheckedChanged

        ' Enable the CBSE logo related text boxes
        Try
            If chkCBSELogo.Checked = True Then
                txtCbseLogoHeight.Enabled = True
                txtCbseLogoLeft.Enabled = True
                txtCbseLogoTop.Enabled = True
                txtCbseLogoWidth.Enabled = True
            Else
                txtCbseLogoHeight.Enabled = False
                txtCbseLogoLeft.Enabled = False
                txtCbseLogoTop.Enabled = False
                txtCbseLogoWidth.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try

    End Sub

    Private Sub chkLogo_CheckedChanged(sender As Object, e As EventArgs) Handles chkLogo.CheckedChanged

        ' Enable the logo related text boxes
        If chkLogo.Checked = True Then
            txtLogoHeight.Enabled = True
            txtLogoWidth.Enabled = True
            txtLogoLeft.Enabled = True
            txtLogoTop.Enabled = True
        Else
            txtLogoHeight.Enabled = False
            txtLogoWidth.Enabled = False
            txtLogoLeft.Enabled = False
            txtLogoTop.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Brings forward the selection panel on frmSelectPanel1 and runs showStudents. loadStudents
    ''' runs again only when gSelectStringId differs from the cached strSelCont, so reopening with
    ''' the same selection does not reload. The cursor is also reset in the Catch, so an error does
    ''' not leave the wait cursor showing.
    ''' </summary>
    Private Sub btnSelStudents_Click(sender As Object, e As EventArgs) Handles btnSelStudents.Click

        Try
            Me.Cursor = Cursors.WaitCursor
            My.Forms.frmSelectPanel1.BringToFront()          '22.07.2014
            My.Forms.frmSelectPanel1.pnlSms.Visible = True   '22.07.2014
            showStudents()                      ' Call the showStudents() procedure

            ' Call the loadStudents() only if the students have changed
            If strSelCont <> gSelectStringId Then
                strSelCont = gSelectStringId            ' Set the searchString
                loadStudents(strSelCont)            ' Call the loadStudents() procedure
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' The same value becomes the sheet's Zoom in pageSetUpSection.
    ''' </summary>
    Private Sub trackBar_Scroll(sender As Object, e As EventArgs) Handles trackBar.Scroll

        ' Update the trackBar label with the current trackBar value
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"

    End Sub

    ''' <summary>
    ''' ExportOrPrint gets "P" here and "E" from btnExport_Click. Afterwards the progress label,
    ''' student count and progress bar are hidden, and the label text is set to "100%".
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

        Try
            Me.Cursor = Cursors.WaitCursor
            ExportOrPrint("P")                              ' Call the Export or Print procedure
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as btnPrint_Click, with "E" as the mode.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click

        Try
            Me.Cursor = Cursors.WaitCursor
            ExportOrPrint("E")                              ' Call the Export or Print procedure
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click

        ' Clear and load the tables and the form controls
        refreshForm()

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        ' Close the form
        Me.Close()

    End Sub

    ''' <summary>
    ''' With the CBSE logo, the main logo starts at 2.1 and narrows to 16, so it ends where the
    ''' plain logo does: 2.1 + 16 = 18.1. The placeholder is set to 2 only when either logo is
    ''' ticked, and the CBSE logo boxes are always reset. The numbers are turned into text when
    ''' assigned.
    ''' </summary>
    Private Sub btnDefaultValues_Click(sender As Object, e As EventArgs) Handles btnDefaultValues.Click

        If chkCBSELogo.Checked = False Then
            txtLogoTop.Text = 0
            txtLogoLeft.Text = 0
            txtLogoHeight.Text = 2
            txtLogoWidth.Text = 18.1
        Else
            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2.1
            txtLogoHeight.Text = 2
            txtLogoWidth.Text = 16
        End If
        If chkCBSELogo.Checked = True Or chkLogo.Checked = True Then
            txtLogoPlaceHolder.Text = 2
        End If
        txtCbseLogoTop.Text = 0
        txtCbseLogoLeft.Text = 0
        txtCbseLogoHeight.Text = 2
        txtCbseLogoWidth.Text = 2.2

    End Sub

End Class
