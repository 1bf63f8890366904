' Fills the upload grid with active students of the chosen course and division, and checks the
' section, course, division, assessment, term and trial combo boxes before a view or upload.
' viewReport builds the student query from the combo values, keeps the result in the form field
' dtStud and passes it to fillGrid, which copies it into dgvUploadToWeb by position. The checkbox
' click handler counts ticked rows to keep chkSelectAll in step with the grid. getAssementId and
' getTrialId turn a combo selection into an id list stored in that combo's Tag, and fillTrial
' calls getAssementId first because its query reads cboAssessment.Tag. The values -99999, -9999
' and -9998 are compared throughout as special selections, with -99999 treated as nothing chosen.
Partial Public Class frmUploadToWeb
    Inherits System.Windows.Forms.Form

    Private Sub fillTrial()
        ' The DataSource is cleared first because a ComboBox does not allow its Items collection
        ' to be changed while a DataSource is bound.
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' This must run before the queries below, since the all/custom branch puts
        ' cboAssessment.Tag into the IN clause.
        getAssementId()
        If cboTerm.SelectedValue = -99999 Then
            ' With no term chosen, the condition 1=2 matches no rows, so the trial list gets no
            ' trials from the database.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, , , "2", "Asc")
        Else
            ' For -9999 or -9998 the Tag holds a comma-separated list, so a Tag of "3, 5, 7"
            ' becomes AssessmentId in (3, 5, 7).
            If cboAssessment.SelectedValue = -9998 Or cboAssessment.SelectedValue = -9999 Then
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE (USACoursePart.CourseId=" & cboCourse.SelectedValue & ") AND (USACoursePart.PartId = " & gcnstPart1Id & ") And USACourseSubjectAssessment.AssessmentId in  (" & cboAssessment.Tag & ") And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, , , "2", "Asc", "USACourseSubjectTrial.TrialOrder")
            Else
                ' A single assessment puts its SelectedValue straight into the IN clause, which is
                ' then a list of one id.
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE (USACoursePart.CourseId=" & cboCourse.SelectedValue & ") AND (USACoursePart.PartId = " & gcnstPart1Id & ") And USACourseSubjectAssessment.AssessmentId in  (" & cboAssessment.SelectedValue & ") And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, False, , , "2", "Asc", "USACourseSubjectTrial.TrialOrder")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks run in order section, course, division; the first one still at -99999 gets focus and
    ''' a message, and False is returned.
    ''' </summary>
    Private Function isValidView()
        If cboSection.SelectedValue = -99999 Then
            cboSection.Select()
            uMsgE("Select Section")
            Return False
        End If

        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        End If

        If cboDivision.SelectedValue = -99999 Then
            cboDivision.Select()
            uMsgE("Select Division")
            Return False
        End If

        Return True
    End Function

    Private Sub viewReport()
        Dim studQuery As String
        ' The default "1=1" keeps the WHERE clause valid when -9999 is selected, so every division
        ' of the course is included.
        Dim divWhereCondition As String = "1=1"
        'Student filter 
        If cboDivision.SelectedValue <> -9999 Then
            divWhereCondition = " Students.DivisionID=" & cboDivision.SelectedValue
        End If
        ' Only students with IsInsertedESSOnline set and TerminationStatus false are listed, and
        ' the serial numbers in the grid follow the division, class number, name ordering.
        studQuery = "SELECT  Students.AdmissionNoActual,Students.AdmissionNo, Students.ClassNo, Students.Name, Students.CourseID, Students.DivisionID, Divisions.Description
                    FROM Students INNER JOIN Divisions ON Students.DivisionID = Divisions.DivisionID
                    WHERE (Students.CourseID = " & cboCourse.SelectedValue & ") " & " and Students.IsInsertedESSOnline IS NOT NULL and  Students.TerminationStatus= false AND " & divWhereCondition & " 
                    ORDER by Students.DivisionID,Students.ClassNo, Students.Name"
        ' dtStud is a form-level field that isValidUploadStud later reads for its row count.
        dtStud = getDataTable(studQuery, conSchool)

        If dtStud.Rows.Count > 0 Then 'data found , fill Grid for data entery
            fillGrid(dtStud)
        Else
            uMsgE("No Data For Specified Condition")
        End If
    End Sub

    Private Sub fillGrid(dtStud As DataTable)
        ' Rows are cleared first, so the check below adds exactly one grid row for each data row,
        ' and serial numbers start at 1.
        dgvUploadToWeb.Columns(cxCheckBox).Visible = True
        With dgvUploadToWeb
            .Rows.Clear()
            For intRow As Integer = 0 To dtStud.Rows.Count - 1
                If intRow >= .Rows.Count Then
                    .Rows.Add()
                End If
                .Rows(intRow).Cells(cxSlNo).Value = intRow + 1
                .Rows(intRow).Cells(cxAdmissionNo).Value = dtStud.Rows(intRow).Item("AdmissionNoActual")
                ' The actual admission number is displayed in cxAdmissionNo, while the AdmissionNo
                ' column is kept alongside it in cxAdmissionNoOri.
                .Rows(intRow).Cells(cxAdmissionNoOri).Value = dtStud.Rows(intRow).Item("AdmissionNo")
                .Rows(intRow).Cells(cxClassNo).Value = dtStud.Rows(intRow).Item("ClassNo")
                .Rows(intRow).Cells(cxName).Value = dtStud.Rows(intRow).Item("Name")
                .Rows(intRow).Cells(cxDivision).Value = dtStud.Rows(intRow).Item("Description")
            Next
            dtStud.Dispose()
        End With
        ' The checkbox column and cxAdmissionNoOri are not in this read-only list, so those cells
        ' stay editable.
        dgvUploadToWeb.Columns(cxSlNo).ReadOnly = True
        dgvUploadToWeb.Columns(cxAdmissionNo).ReadOnly = True
        dgvUploadToWeb.Columns(cxClassNo).ReadOnly = True
        dgvUploadToWeb.Columns(cxName).ReadOnly = True
        dgvUploadToWeb.Columns(cxDivision).ReadOnly = True
    End Sub

    Private Sub dgvUploadToWeb_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvUploadToWeb.CellContentClick

        ' Clicks outside a checkbox column are ignored.
        If Not TypeOf (dgvUploadToWeb.CurrentCell.OwningColumn) Is DataGridViewCheckBoxColumn Then
            Exit Sub
        End If
        Dim cellView As DataGridViewCheckBoxCell
        cellView = dgvUploadToWeb.CurrentCell
        Dim Count As Long
        ' This count reads each cell's stored Value, accepting True, CheckState.Checked or 1 as
        ' ticked; the clicked cell's pending toggle is read separately below.
        For iRow As Integer = 0 To dgvUploadToWeb.Rows.Count - 1
            With dgvUploadToWeb.Item(cellView.ColumnIndex, iRow)
                If .Value = True Or .Value = CheckState.Checked Or .Value = 1 Then
                    Count += 1
                End If
            End With
        Next
        ' The new state comes from EditingCellFormattedValue, and Count is adjusted by one to
        ' match it; with 5 rows and 4 already ticked, ticking the fifth gives Count 5, which
        ' equals Rows.Count and checks chkSelectAll.
        If cellView.EditingCellValueChanged Then
            If cellView.EditingCellFormattedValue = False Then
                chkSelectAll.Checked = False
                Count -= 1
                If Count = dgvUploadToWeb.Rows.Count Then
                    chkSelectAll.Checked = True
                End If
            Else
                Count += 1
                If Count = dgvUploadToWeb.Rows.Count Then
                    chkSelectAll.Checked = True
                Else
                    chkSelectAll.Checked = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Relies on viewReport having assigned dtStud, then requires at least one row and at least one
    ''' ticked student.
    ''' </summary>
    Private Function isValidUploadStud() As Boolean
        If dtStud.Rows.Count = 0 Then
            uMsgE("No data found")
            btnView.Focus()
            Return False
        Else
            If Not isValidCheck() Then
                uMsgE("Select Student")
                dgvUploadToWeb.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    Private Function isValidCheck() As Boolean
        Dim iCounter As Integer
        For iRow As Integer = 0 To dgvUploadToWeb.Rows.Count - 1
            ' Only column 0 is scanned, so the checkbox column is expected there; the loop stops
            ' at the first ticked row.
            With dgvUploadToWeb.Item(0, iRow)
                If .Value = True Or .Value = CheckState.Checked Or .Value = 1 Then
                    iCounter += 1
                    Exit For
                End If
            End With
        Next
        If iCounter = 0 Then
            Return False
        End If
        Return True
    End Function


#Region "trial value Set"
    ''' <summary>
    ''' For -9999 the Ids of items from index 1 onward are joined with ", ", so items with Ids 4 and
    ''' 9 at indexes 1 and 2 give a Tag of "4, 9"; each item must be a DataRowView with an Id
    ''' column.
    ''' </summary>
    Private Sub getTrialId()
        cboTrial.Tag = ""
        If cboTrial.SelectedValue = -9999 Then ' All
            For itm As Integer = 1 To cboTrial.Items.Count - 1
                If itm = 1 Then
                    Dim drv As DataRowView = cboTrial.Items(itm)
                    cboTrial.Tag = drv("Id").ToString
                Else
                    Dim drv As DataRowView = cboTrial.Items(itm)
                    cboTrial.Tag += ", " & drv("Id").ToString
                End If
            Next
        ElseIf cboTrial.SelectedValue = -9998 Then
            ' For -9998 the Tag takes the form's customCourseId value instead of an item list.
            cboTrial.Tag = customCourseId
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If
    End Sub
#End Region
#Region "assessment tag set"
    ''' <summary>
    ''' Same scheme as getTrialId, applied to the assessment combo; fillTrial uses the resulting Tag
    ''' in its IN clause.
    ''' </summary>
    Private Sub getAssementId()
        cboAssessment.Tag = ""
        If cboAssessment.SelectedValue = -9999 Then
            For itm As Integer = 1 To cboAssessment.Items.Count - 1
                If itm = 1 Then
                    Dim drv As DataRowView = cboAssessment.Items(itm)
                    cboAssessment.Tag = drv("Id").ToString
                Else
                    Dim drv As DataRowView = cboAssessment.Items(itm)
                    cboAssessment.Tag += ", " & drv("Id").ToString
                End If
            Next
        ElseIf cboAssessment.SelectedValue = -9998 Then
            cboAssessment.Tag = customCourseId
        Else
            cboAssessment.Tag = cboAssessment.SelectedValue
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Checks run in order assessment, term, trial; the "Select Assessment" message belongs to the
    ''' trial combo, and the first failing check focuses its combo and returns False.
    ''' </summary>
    Private Function isValidUpload()
        If cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")

            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        End If

        Return True
    End Function

End Class
