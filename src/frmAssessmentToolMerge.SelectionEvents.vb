' Handles selection changes on the assessment tool merge form and keeps a custom multi-select
' filter in dsCustom. Changing the course, division, term or subject refills the dependent lists
' and clears the max mark and tool-entry state. Choosing the subject value -9998 instead opens
' pnlCustom, where listCheck loads the combo's items and re-checks ids saved earlier. customOKk
' collects the checked ids into strarray and index, customAdd turns them into a Name/Condition/Id
' row, and contentDelete removes such rows. customok must build dsCustom's first table before any
' of these run. deleteConversion removes existing converted final records inside the caller's
' transaction, deleting children before parents.
Imports System.Data.OleDb
Partial Public Class frmAssessmentToolMerge
    Inherits Form

    ''' <summary>
    ''' Deletes the stored finals for the selected course and term through tranObj, so the deletes
    ''' run inside the caller's transaction. The periodic block runs only when PexistConvert is set
    ''' and the term block only when TexistConvert is set.
    ''' </summary>
    Private Sub deleteConversion(ByVal tranObj As OleDbTransaction)
        Dim cmdTemp As OleDbCommand = New OleDbCommand
        Dim dr As DataRow()
        Dim dtDelAssessDeta As DataTable = New DataTable
        Dim dtDelAssessMark As DataTable = New DataTable
        Dim dtDelAssess As DataTable = New DataTable
        Dim dtFinalAssDatas As DataTable = New DataTable
        Dim dtFinalDatas As DataTable = New DataTable
        If PexistConvert Then
            dtDelAssessDeta = New DataTable
            dtDelAssessMark = New DataTable
            dtDelAssess = New DataTable
            ' Returns one row per detail record, joined up through mark, final, subject,
            ' assessment and trial. The rows are limited to the selected course, the selected term
            ' and the periodic assessment ids listed in PValues. Final and mark ids repeat across
            ' rows.
            dtFinalDatas = getDataTable("Select USAPeriodicAssessmentFinal.PAFinalId, USAPeriodicAssessmentFinalMark.PAFinalMarkId, USAPeriodicAssessmentFinalMarkDet.PAFinalMarkDetId " & _
                "FROM ((((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal On USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinalMark On USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet On USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On (USACourseSubjectTrial.TermId = USAPeriodicAssessmentFinal.TermId) And (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")))", conSchool, tranObj)
            ' ToTable(True, column) keeps only distinct values, so each id is deleted once even
            ' though the join repeats it.
            dtDelAssessDeta = dtFinalDatas.DefaultView.ToTable(True, "PAFinalMarkDetId")
            dtDelAssessMark = dtFinalDatas.DefaultView.ToTable(True, "PAFinalMarkId")
            dtDelAssess = dtFinalDatas.DefaultView.ToTable(True, "PAFinalId")
            ' Detail rows go first, then marks, then finals, so no child row is left pointing at a
            ' deleted parent.
            For p As Integer = 0 To dtDelAssessDeta.Rows.Count - 1
                deleteRecords("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkDetId=" & dtDelAssessDeta.Rows(p)("PAFinalMarkDetId"), conSchool, tranObj)
            Next
            For p As Integer = 0 To dtDelAssessMark.Rows.Count - 1
                deleteRecords("USAPeriodicAssessmentFinalMark", "PAFinalMarkId=" & dtDelAssessMark.Rows(p)("PAFinalMarkId"), conSchool, tranObj)
            Next
            For p As Integer = 0 To dtDelAssess.Rows.Count - 1
                deleteRecords("USAPeriodicAssessmentFinal", "PAFinalId=" & dtDelAssess.Rows(p)("PAFinalId"), conSchool, tranObj)
            Next
        End If
        If TexistConvert Then
            ' Resets the tables so that ids left over from the periodic block are not fed to the
            ' term deletes below. When no row matches the term, the loops see empty tables and
            ' delete nothing.
            dtDelAssessDeta = New DataTable
            dtDelAssessMark = New DataTable
            dtDelAssess = New DataTable
            ' Fetches every final, term and assessment row for the course across all terms. The
            ' term filter is applied in memory so that the full set is still available for the
            ' overall-row check further down.
            dtFinalDatas = getDataTable("Select USACourseFinalOverAll.FinalId, USACourseFinalTerm.FinalTermId, USACourseFinalAssessment.FinalAssessmentId," & _
                                        "USACourseFinalTerm.TermId From USACoursePart INNER Join (USACourseSubject INNER Join ((USACourseFinalOverAll INNER Join USACourseFinalTerm " & _
                                        "On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER Join USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = " & _
                                        "USACourseFinalAssessment.FinalTermId) On USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) " & _
                                        "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where (((USACoursePart.CourseId) =" & cboCourse.SelectedValue & ")) ", conSchool, tranObj)
            ' Keeps only the rows of the selected term.
            dr = dtFinalDatas.Select("TermId=" & cboTerm.SelectedValue)
            If dr.Count > 0 Then
                dtFinalAssDatas = dr.CopyToDataTable
                dtDelAssessDeta = dtFinalAssDatas.DefaultView.ToTable(True, "FinalAssessmentId")
                dtDelAssessMark = dtFinalAssDatas.DefaultView.ToTable(True, "FinalTermId")
                dtDelAssess = dtFinalAssDatas.DefaultView.ToTable(True, "FinalId")
            End If
            ' Deletes assessment rows, then term rows, then overall rows, so children go before
            ' parents.
            For p As Integer = 0 To dtDelAssessDeta.Rows.Count - 1
                deleteRecords("USACourseFinalAssessment", "FinalAssessmentId=" & dtDelAssessDeta.Rows(p)("FinalAssessmentId"), conSchool, tranObj)
            Next
            For p As Integer = 0 To dtDelAssessMark.Rows.Count - 1
                deleteRecords("USACourseFinalTerm", "FinalTermId=" & dtDelAssessMark.Rows(p)("FinalTermId"), conSchool, tranObj)
            Next
            For p As Integer = 0 To dtDelAssess.Rows.Count - 1
                ' dtFinalDatas still holds the snapshot taken before the deletes, so this finds
                ' rows with the same FinalId under other terms. For example, FinalId 7 with terms
                ' 1 and 2 and term 1 selected returns the term-2 row, so the overall record stays.
                ' If 7 exists only under term 1, nothing is returned and the overall record is
                ' deleted.
                dr = dtFinalDatas.Select("FinalId=" & dtDelAssess.Rows(p)("FinalId") & " And TermId <>" & cboTerm.SelectedValue)
                If dr.Count = 0 Then
                    deleteRecords("USACourseFinalOverAll", "FinalId=" & dtDelAssess.Rows(p)("FinalId"), conSchool, tranObj)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the form to a blank entry state after a save while keeping the course, subject and
    ''' term selections; the trial combo is refilled through tranObj.
    ''' </summary>
    Private Sub refreshAfterSave(ByVal tranObj As OleDbTransaction)
        txtMaxMark.Enabled = False
        txtMaxMark.Text = ""
        MaxMark = 0
        Count = 0
        dtpDate.Value = gTranDate
        fillTrialsInCmbo(tranObj)
        ' Unchecking raises chklbTrial_ItemCheck for each item whose state changes, which
        ' recomputes Count and the aggregation options.
        For i As Integer = 0 To chklbTrial.Items.Count - 1
            chklbTrial.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub
    ''' <summary>
    ''' Builds the table at index 0 of dsCustom that contentDelete, customAdd and listCheck read.
    ''' Each saved selection is one row, with the key in Name, a ready condition string in Condition
    ''' and the comma-separated ids in Id.
    ''' </summary>
    Private Sub customok()
        'ds table
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    ''' <summary>
    ''' Copies the ids of the checked items from the hidden Id column into strarray. index ends as
    ''' the number of ids stored; strarray is first grown to hold every item.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        ' Growing the array needs no Preserve because it was just cleared. It never shrinks, so
        ' slots at index and beyond stay zero.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then
                ' CInt throws if the Id column holds non-numeric text.
                strarray(index) = CInt(lstCustom.Items(i).SubItems(1).Text)
                index = index + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes every saved selection row whose Name equals the key. AcceptChanges then commits the
    ''' deletions so that later Rows.Count and index lookups see only the remaining rows.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next
            dsCustom.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' Appends a saved selection built from the first index entries of value; index is the
    ''' form-level count set by customOKk, not value.Length. For example, value {4, 9, 12} with
    ''' index 3 gives customSubjectId "4,9,12" and a Condition of the key followed by " IN(4,9,12)
    ''' ". With index 0 the loop adds nothing and customSubjectId keeps its earlier content.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        ' Commits earlier changes so that existing rows are unchanged before the new one is
        ' appended.
        dsCustom.AcceptChanges()
        For i As Integer = 0 To index - 1
            If i = 0 Then
                customSubjectId = CInt(value(i))
            Else
                customSubjectId = customSubjectId & "," & CInt(value(i))
            End If
        Next
        Dim strBcom1 As String = Name & " IN(" & customSubjectId & ") "
        ' The count taken before Rows.Add equals the new row's index.
        Dim RecordCount1 As Integer = dsCustom.Tables(0).Rows.Count()
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(RecordCount1)("Name") = Name
        dsCustom.Tables(0).Rows(RecordCount1)("Condition") = strBcom1
        dsCustom.Tables(0).Rows(RecordCount1)("Id") = customSubjectId
    End Sub
    ''' <summary>
    ''' Sets up lstCustom as a checkbox list with no header. SubItems(1) is the zero-width Id column
    ''' read by customOKk and listCheck, and SubItems(2) is the visible name.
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
    ''' <summary>
    ''' Fills lstCustom from the combo and re-checks the ids saved under Name, so reopening the
    ''' panel shows the earlier choice.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        ' Empties the previous ids while keeping the array's length.
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            ' Starts at index 2, so the first two combo entries never appear in the list. Each
            ' item's (0) goes to the Id column and (1) to the name.
            For j As Integer = 2 To cbo.Items.Count - 1
                Dim lstitem As New ListViewItem
                lstitem.SubItems.Add(cbo.Items(j)(0))
                lstitem.SubItems.Add(cbo.Items(j)(1))
                lstCustom.Items.Add(lstitem)
            Next
        Else
            For j As Integer = 2 To cbo.Items.Count - 1
                Dim lstitem As New ListViewItem
                lstitem.SubItems.Add(cbo.Items(j)(0))
                lstitem.SubItems.Add(cbo.Items(j)(1))
                lstCustom.Items.Add(lstitem)
            Next
        End If

        ' If several rows share Name, the last one wins.
        For j As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(j)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(j)("Id"), ",")
            End If
        Next
        ' For example, a saved Id of "4,9" splits to {"4", "9"} and checks the items whose Id
        ' column reads 4 or 9. The comparison is on text.
        If Not IsNothing(arrayId) Then
            For k As Integer = 0 To arrayId.Length - 1
                For g As Integer = 0 To lstCustom.Items.Count - 1
                    If arrayId(k) = lstCustom.Items(g).SubItems(1).Text Then
                        lstCustom.Items(g).Checked = True
                    End If
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' Opens the custom panel and disables the main controls, so the panel is the only way to
    ''' continue.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        uEnableControls(False, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
        pnlCustom.Focus()
        ' Converts the combo's position inside GroupBox1 to form coordinates and places the panel
        ' just below it. For example, a combo at Left 100, Top 40 and Height 21 in a group at (12,
        ' 80) puts the panel at (112, 141).
        pnlCustom.Location = New Point(cbo.Left + Me.GroupBox1.Left, cbo.Top + cbo.Height + GroupBox1.Top)
        pnlCustom.BringToFront()
    End Sub
    Private Sub frmAssessmentToolMerge_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Initialization
            init()
            ' Generate is enabled only when the user may perform the save action for this form.
            Me.btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' The ActiveControl test limits the refresh to changes made while this combo has
            ' focus, and a selected course is also required. Because And evaluates both sides,
            ' both are checked whenever ActiveControl exists.
            If Not IsNothing(Me.ActiveControl) AndAlso (Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing) Then
                fillDivision()
                fillSubject()
                fillTerm()
                fillAssessNotPromo()
                fillTool(Nothing)
                fillAssessPromo()
                fillTrialsInList()
                fillOptionSubject()
                RefreshRbBrn()
                RefreshRbBrn()
                fillTrialsInCmbo(Nothing)
                ' Clears the max mark and tool-entry state, which no longer apply to the new
                ' course.
                txtMaxMark.Text = ""
                MaxMark = 0
                ToolEntryDone = 0
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivison_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDivison.SelectedIndexChanged
        Try
            ' Guarded like the course handler, but the value test is on cboCourse, so a division
            ' change is ignored while no course is selected.
            If Not IsNothing(Me.ActiveControl) AndAlso (Me.ActiveControl.Name = "cboDivison" And cboCourse.SelectedValue <> Nothing) Then
                fillAssessNotPromo()
                fillTool(Nothing)
                fillAssessPromo()
                fillTrialsInList()
                RefreshRbBrn()
                fillTrialsInCmbo(Nothing)
                txtMaxMark.Text = ""
                MaxMark = 0
                ToolEntryDone = 0
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            ' The same guard as for division: the term change needs focus on cboTerm and a
            ' selected course.
            If Not IsNothing(Me.ActiveControl) AndAlso (Me.ActiveControl.Name = "cboTerm" And cboCourse.SelectedValue <> Nothing) Then
                fillAssessNotPromo()
                fillTool(Nothing)
                fillAssessPromo()
                fillTrialsInList()
                RefreshRbBrn()
                fillTrialsInCmbo(Nothing)
                txtMaxMark.Text = ""
                MaxMark = 0
                ToolEntryDone = 0
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso (Me.ActiveControl.Name = "cboSubject" And cboSubject.SelectedValue <> Nothing) Then
                ctrl = cboSubject
                ' -9998 is the combo entry that opens the custom multi-subject panel. ctrl and
                ' cmbString record the combo and the key being customized.
                If cboSubject.SelectedValue = -9998L Then
                    listCheck(clscustomarray.Subject, cboSubject)
                    showSelectCustom(cboSubject)
                    cmbString = clscustomarray.Subject
                    cboSubject.Focus()
                Else
                    ' A normal subject discards any custom subject selection: the ids, the panel
                    ' and the saved dsCustom row.
                    If Not IsNothing(arrayId) Then
                        Array.Clear(arrayId, 0, arrayId.Length)
                    End If
                    pnlCustom.Visible = False
                    uEnableControls(True, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
                    ' Re-applied after uEnableControls(True, ...) so that Generate still follows
                    ' the save permission.
                    btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    contentDelete(clscustomarray.Subject)
                    cboSubject.Focus()
                    fillAssessNotPromo()
                    fillAssessPromo()
                    fillTool(Nothing)
                    fillTrialsInList()
                    fillTrialsInCmbo(Nothing)
                    fillOptionSubject()
                    RefreshRbBrn()
                    txtMaxMark.Text = ""
                    MaxMark = 0
                    ToolEntryDone = 0
                    SelectedSubjectsIds()
                    ' When countSub is above 1, the max mark field and its label are hidden;
                    ' otherwise both are shown.
                    If countSub > 1 Then
                        txtMaxMark.Visible = False
                        LaMaxMark.Visible = False
                    Else
                        txtMaxMark.Visible = True
                        LaMaxMark.Visible = True
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOption.SelectedIndexChanged
        Try
            ' A new option clears the max mark.
            If Not IsNothing(Me.ActiveControl) AndAlso (Me.ActiveControl.Name = "cboOption" And cboOption.SelectedValue <> Nothing) Then
                txtMaxMark.Text = ""
                MaxMark = 0
                cboOption.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            ' Changing the assessment refills tools and trials and resets the aggregation options
            ' to unchecked with regular fonts. rbBest and rbtAverage stay disabled until trial
            ' checks enable them again.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessment" Then
                fillTool(Nothing)
                fillTrialsInList()
                ToolEntryDone = 0
                RefreshRbBrn()
                rbBest.Checked = False
                rbtAverage.Checked = False
                rbtAvgofBest.Checked = False
                rbBest.Enabled = False
                rbtAverage.Enabled = False
                rbtAvgofBest.Checked = False
                lblAvgBest.Enabled = False

                Me.rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                Me.rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                Me.rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so CheckedItems.Count is the old count and
    ''' is corrected using NewValue. For example, with two items checked and a third being checked,
    ''' Count becomes 2 + 1 = 3.
    ''' </summary>
    Private Sub chklbTrial_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklbTrial.ItemCheck
        Try
            Count = chklbTrial.CheckedItems.Count
            If e.NewValue = CheckState.Checked Then
                Count += 1
            ElseIf e.NewValue = CheckState.Unchecked Then
                Count -= 1
            End If

            ' With two or more trials, all three options are enabled and the current choice is
            ' shown in bold; if none is chosen, Average is selected.
            If Count > 1 Then
                If rbtAverage.Checked Then
                    rbtAverage.Checked = True
                    rbtAvgofBest.Enabled = False
                    lblAvgBest.Enabled = False
                    Me.rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    Me.rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    Me.rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)

                ElseIf rbBest.Checked Then
                    rbBest.Checked = True
                    rbtAvgofBest.Enabled = False
                    lblAvgBest.Enabled = False
                    Me.rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)

                    Me.rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    Me.rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                ElseIf rbtAvgofBest.Checked Then
                    rbtAvgofBest.Checked = True
                    rbtAvgofBest.Enabled = True
                    lblAvgBest.Enabled = True
                    Me.rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    Me.rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    Me.rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                Else
                    ' Checking rbtAverage also raises rbtAverage_CheckedChanged, which clears the
                    ' average-of-best box.
                    rbtAverage.Checked = True
                    Me.rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    Me.rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    Me.rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                End If
                ' Runs after every branch, so the earlier Enabled = False on rbtAvgofBest does not
                ' last.
                rbBest.Enabled = True : rbtAverage.Enabled = True : rbtAvgofBest.Enabled = True
            Else
                ' With one or no trials checked, RefreshRbBrn sets the options instead.
                RefreshRbBrn()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reacts only when Average becomes selected: it shows Average in bold and clears and disables
    ''' the average-of-best entry. Unchecking does nothing here.
    ''' </summary>
    Private Sub rbtAverage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAverage.CheckedChanged
        Try
            If rbtAverage.Checked = True Then
                Me.rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                Me.rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                Me.rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                txtAvgBest.Enabled = False
                txtAvgBest.Text = ""
                lblAvgBest.Visible = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


End Class
