' Fills the subject drop-down, opens a student picker, highlights a chosen student in the
' tabulation grid, validates view and SMS preconditions, and builds SMS message text from a stored
' custom format. The course, division and section combos drive SQL WHERE fragments, and several of
' their sentinel values force an always-false "1 = 2" filter so that nothing matches. ColorRow is
' shared state: SelectSearchStudent records the rows it highlights, and loadStudents restores
' their colours before the next search. startStr, endStr and strReplace are also shared:
' SMScontentChange resets them before retriveDatas appends to them, so that call order must be
' kept.
Imports System.Data.OleDb

Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds cboSubject for the current course and division. whereSlct starts as "1=1", and
    ''' whereOD is replaced by the subject sort order only when a real course or division filter
    ''' applies.
    ''' </summary>
    Private Sub fillSubject()
        Dim whereSlct As String = "1=1"
        Dim whereOD As String = "1"
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        Dim addSel As Boolean
        Dim SM As Boolean
        ' With no course, or a course of -99999, the filter becomes "1 = 2", so the list fills
        ' with no subjects and SM is passed on as True.
        If cboCourse.SelectedValue = Nothing Then
            whereSlct = " 1 = 2 "
            SM = True
        ElseIf cboCourse.SelectedValue = -99999 Then
            whereSlct = " 1 = 2 "
            SM = True
        ElseIf cboCourse.SelectedValue = -9999 Then
            whereSlct = " 1 = 2 "
            addSel = True
            If CboDivison.SelectedValue IsNot Nothing Then
                If CboDivison.SelectedValue <> -99999 And CboDivison.SelectedValue <> -9999 Then
                    whereSlct = " 1 = 1 "
                    whereSlct = whereSlct & " And PartId = 1 And Divisions.DivisionId=" & CboDivison.SelectedValue
                    whereOD = " USACourseSubject.SlOrder"
                End If
            End If
        Else
            ' Example: course 5 gives "1=1 And PartId = 1 And USACoursePart.CourseId=5", ordered
            ' by SlOrder.
            whereSlct = whereSlct & " And PartId = 1 And USACoursePart.CourseId=" & cboCourse.SelectedValue
            whereOD = " USACourseSubject.SlOrder"
            addSel = True
        End If

        ' DISTINCT is needed because joining to Divisions repeats a subject once for each division
        ' of the course.
        ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", " (USASubjectMaster INNER JOIN" & _
            " (USACoursePart INNER JOIN USACourseSubject ON" & _
            " USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON" & _
            " USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN" & _
            " Divisions ON USACoursePart.CourseId = Divisions.CourseID" & vbCrLf & _
                    "                    WHERE " & whereSlct, cboSubject, conSchool, addSel, False, SM, False, False, "2", "Asc", whereOD, Nothing)

    End Sub

    ''' <summary>
    ''' Configures the shared frmSelect picker and shows it modally, so every setting must be made
    ''' before ShowDialog. AvoidAdmnNo is a comma-separated list of admission numbers that are
    ''' placed into a NOT IN clause.
    ''' </summary>
    Private Sub showStudents(Optional AvoidAdmnNo As String = Nothing)
        With frmSelect
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students INNER JOIN Courses ON Courses.CourseId = Students.CourseId"
            .currOrderBy = "ClassNo, Name"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + dgvTrialMarkEntryRpt.Location.X + 10
            .currTop = Me.Location.Y + dgvTrialMarkEntryRpt.Location.Y + 170
            .currConn = conSchool
            .currWhere = "1=1"

            ' Section -99999 adds no section filter. Course and division work differently below:
            ' -99999 blocks all rows, -9999 adds no filter, and any other value filters by that
            ' id.
            If cboSection.SelectedValue <> -99999 Then
                .currWhere = .currWhere & " And Courses.SectionId=" & cboSection.SelectedValue
            End If
            If AvoidAdmnNo <> "" Then
                .currWhere = .currWhere & " And ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & ")) "
            End If
            If cboCourse.SelectedValue = -99999 Then
                .currWhere = .currWhere & " And 1=2"
            ElseIf cboCourse.SelectedValue <> -9999 Then
                .currWhere = .currWhere & " And Students.CourseID=" & cboCourse.SelectedValue
            End If

            If CboDivison.SelectedValue = -99999 Then
                .currWhere = .currWhere & " And 1=2"
            ElseIf CboDivison.SelectedValue <> -9999 Then
                .currWhere = .currWhere & " And Students.DivisionID=" & CboDivison.SelectedValue
            End If

            ' The picker opens 10 and 170 pixels in from the grid's position relative to the form,
            ' and shows four columns.
            .currFormHW(275, 600)
            .currCapName1 = "Name" : .currCapName2 = "Admission No." : .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0) : .currCols = 4 : .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' studId is either a single admission number or a ", "-separated list. Example: "12, 15, 20"
    ''' gives three items, so the text box shows "3 Students Selected" and no row is searched.
    ''' </summary>
    Private Sub loadStudents(studId As String)
        Dim membArr As Array = Split(studId, ", ")
        Dim cmdText As String
        ' Undoes the previous highlight by restoring alternating colours: even row indexes get
        ' white and odd ones get grey 224,224,224. Only the keys of ColorRow are used here.
        For Each rws In ColorRow 'Clearing Back Color
            If rws.key = 0 Or rws.key Mod 2 = 0 Then
                dgvTrialMarkEntryRpt.Rows(rws.key).DefaultCellStyle.BackColor = Color.White
            Else
                dgvTrialMarkEntryRpt.Rows(rws.key).DefaultCellStyle.BackColor = Color.FromArgb(224, 224, 224)
            End If
        Next
        ColorRow.Clear()
        ' The name lookup runs only when strSelCont is not empty; the grid search runs for any
        ' single id.
        If membArr.Length = 1 Then
            If strSelCont <> String.Empty Then
                cmdText = "Select Name FROM Students WHERE AdmissionNo= " & studId
                cmd = New OleDbCommand(cmdText, conSchool)
                txtStudent.Text = cmd.ExecuteScalar
            Else
                txtStudent.Text = ""
            End If
            SelectSearchStudent(studId)
        Else
            txtStudent.Text = membArr.Length & " Students Selected"
        End If
    End Sub
    ''' <summary>
    ''' Compares column 2 of each row with studId and paints every match pink. A fresh ColorRow
    ''' receives each matching index so that loadStudents can restore those rows later.
    ''' </summary>
    Private Sub SelectSearchStudent(studId As String)
        Dim itemCount As Integer
        ' 9999 marks that no match has been found yet, so only the first matching row gets
        ' selected and scrolled to.
        Dim RowInd As Integer = 9999
        ColorRow = New Hashtable
        For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
            If dgvTrialMarkEntryRpt.Item(2, i).Value = studId Then
                itemCount += 1

                ColorRow.Add(i, dgvTrialMarkEntryRpt.Rows(i).DefaultCellStyle.ForeColor)
                dgvTrialMarkEntryRpt.Rows(i).DefaultCellStyle.BackColor = Color.LightPink
                If RowInd = 9999 Then
                    RowInd = i
                End If
            End If
        Next
        ' Selects cell 5 of the first match, focuses the grid and scrolls it to the selected row.
        ' Without a match the user is only told.
        If RowInd <> 9999 Then
            dgvTrialMarkEntryRpt.ClearSelection()
            dgvTrialMarkEntryRpt.Rows(RowInd).Cells(5).Selected = True
            dgvTrialMarkEntryRpt.Focus()
            dgvTrialMarkEntryRpt.Select()
            dgvTrialMarkEntryRpt.FirstDisplayedScrollingRowIndex = dgvTrialMarkEntryRpt.SelectedRows(0).Index
        Else
            uMsgI("Selected student is not in the list")
        End If
    End Sub
    ''' <summary>
    ''' Fills the section combo first, then course, division, term and subject in that order.
    ''' fillSubject reads the course and division selections, so it must come last.
    ''' </summary>
    Private Sub initCombo(Optional wMsg As String = "")
        cboSection.DataSource = Nothing
        cboSection.Items.Clear()
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing) : fillCourse() : fillDivision() : fillTerm() : fillSubject()
    End Sub
    ''' <summary>
    ''' Checks the inputs in a fixed order; at the first failure it focuses the offending control,
    ''' shows a message and returns False. The term and assessment checks apply only when rbnAssess
    ''' or rbnPeriAssess is checked.
    ''' </summary>
    Private Function isValidView()
        If cboSection.SelectedValue = -99999 Then
            cboSection.Select() : uMsgE("Select Section") : Return False
        ElseIf cboCourse.SelectedValue = -99999 Then
            cboCourse.Select() : uMsgE("Select Course") : Return False
        ElseIf CboDivison.SelectedValue = -99999 Then
            CboDivison.Select() : uMsgE("Select Divison") : Return False
        ElseIf cboTerm.SelectedValue = -99999 And (rbnAssess.Checked Or rbnPeriAssess.Checked) Then
            cboTerm.Select() : uMsgE("Select Term") : Return False
        ElseIf CboAssessType.SelectedValue = -99999 And rbnAssess.Checked Then
            uMsgE("Select Assessment") : CboAssessType.Focus() : Return False
        ElseIf CboAssessType.SelectedValue = -99999 And rbnPeriAssess.Checked Then
            uMsgE("Select Periodic Assessment Group") : CboAssessType.Focus() : Return False
        ElseIf rbnBetween.Checked And Val(txtBWFrom.Text) <> 0 And Val(txtBWTo.Text) = 0 Then
            uMsgE("Enter Between To") : txtBWTo.Focus() : Return False
        ElseIf rbnBetween.Checked And Val(txtBWFrom.Text) = 0 And Val(txtBWTo.Text) <> 0 Then
            uMsgE("Enter Between From") : txtBWFrom.Focus() : Return False
        ElseIf rbnBetween.Checked And Val(txtBWFrom.Text) > Val(txtBWTo.Text) Then
            uMsgE("From percentage should be less than To percentage") : txtBWFrom.Focus() : Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Label picks the entry point. Execution falls through every later line, so Label 1 or any
    ''' unlisted value starts at the first line, and rbnAll.Focus runs last in every case.
    ''' </summary>
    Private Sub OptionFocus(Label As Integer)
        Select Case Label
            Case 1
            Case 2 : GoTo L0
            Case 3 : GoTo L1
            Case 4 : GoTo L2
            Case 5 : GoTo L3
            Case 6 : GoTo L4
        End Select

        If rbnCourse.Enabled = True Then rbnCourse.Focus()
L0:     If rbnDivision.Enabled = True Then rbnDivision.Focus()
L1:     If chkSubjectwise.Enabled = True Then chkSubjectwise.Focus()
L2:     If ChkStudentswise.Enabled = True Then ChkStudentswise.Focus()
' In a single-line If, both calls after Then depend on the condition.
L3:     If ChkPromotionBased.Enabled = True Then ChkPromotionBased.Focus() : ChkPromotionBased.Select()
L4:     rbnAll.Focus()

    End Sub
    ''' <summary>
    ''' Stops at the first enabled control. "Place" tries course, then division, then the subject
    ''' and student checkboxes; "Show" tries only the checkboxes; any other value goes straight to
    ''' rbnAll.
    ''' </summary>
    Private Sub FocusFrom(Optional From As String = "")
        If From = "Place" Then
            If rbnCourse.Enabled = True Then rbnCourse.Focus() : Exit Sub
            If rbnDivision.Enabled = True Then rbnDivision.Focus() : Exit Sub
        End If
        If From = "Place" Or From = "Show" Then
            If chkSubjectwise.Enabled = True Then chkSubjectwise.Focus() : Exit Sub
            If ChkStudentswise.Enabled = True Then ChkStudentswise.Focus() : Exit Sub
        End If
        rbnAll.Focus()
    End Sub

    ''' <summary>
    ''' Returns True as soon as one row has its column 0 checkbox set (True, Checked or 1) and a
    ''' non-null value in column 2.
    ''' </summary>
    Private Function isValidCheck() As Boolean

        Dim nCnt As Integer
        Dim DGVchk As DataGridViewCell

        For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1

            DGVchk = dgvTrialMarkEntryRpt.Item(0, i)
            If (DGVchk.Value = True Or DGVchk.Value = CheckState.Checked Or DGVchk.Value = 1) And dgvTrialMarkEntryRpt.Item(2, i).Value IsNot Nothing Then
                nCnt = nCnt + 1
                Exit For
            End If
        Next
        If nCnt = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The local checks run first. The network, provider and balance checks are reached only when
    ''' there is data and at least one student is checked; any failure among them returns False
    ''' without a message from this method.
    ''' </summary>
    Private Function isValidSMS() As Boolean
        If dt.Rows.Count = 0 Then
            uMsgE("No data found") : isValidSMS = False
            btnView.Focus() : Exit Function
        ElseIf isValidCheck() = False Then
            uMsgE("Select Student") : isValidSMS = False
            dgvTrialMarkEntryRpt.Focus() : Exit Function
        ElseIf Not isNetwork() Then
            Return False
        ElseIf clsSMSPack.activeProvider() = False Then
            Return False
        ElseIf Not clsSMSPack.showSMSBalance() Then
            Return False
        End If
        Return True
    End Function
    Private Function isValidSMSStud() As Boolean
        If dt.Rows.Count = 0 Then
            uMsgE("No data found") : isValidSMSStud = False
            btnView.Focus() : Exit Function
        ElseIf isValidCheck() = False Then
            uMsgE("Select Student") : isValidSMSStud = False
            dgvTrialMarkEntryRpt.Focus() : Exit Function
        End If
        Return True
    End Function
    ''' <summary>
    ''' Copies the current row count of dt into membCnt.
    ''' </summary>
    Private Sub membCount()
        membCnt = 0
        membCnt = dt.Rows.Count

    End Sub

    ''' <summary>
    ''' Looks for a ContentsId 2 row in the format selected in cmbFormat. When no row exists
    ''' ExecuteScalar gives Nothing, and CByte turns that into 0, so the function returns False.
    ''' </summary>
    Private Function isIncludeContentInFormat()
        Dim cmdText As String
        Dim cmdtemp As OleDbCommand
        cmdText = "Select 1 FROM CustomSMSFormatDet WHERE FormatId=? And ContentsId=" & 2
        cmdtemp = New OleDbCommand(cmdText, conReg)
        cmdtemp.Parameters.AddWithValue("?", cmbFormat.SelectedValue)
        If CByte(cmdtemp.ExecuteScalar) = 1 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Maps ContentsId 9 to 32 to the brace placeholder shown for each id. Any other id falls
    ''' through and returns Nothing, which concatenates as empty text.
    ''' </summary>
    Private Function SmsShowFormat(contentsId As Integer) As String
        If contentsId = 10 Then
            Return "{Name} "
        ElseIf contentsId = 9 Then
            Return "{GName}"
        ElseIf contentsId = 11 Then
            Return "{ScoreSheet}"
        ElseIf contentsId = 12 Then
            Return "{PermanentAddress}"
        ElseIf contentsId = 13 Then
            Return "{PresentAddress}"
        ElseIf contentsId = 14 Then
            Return "{Area}"
        ElseIf contentsId = 15 Then
            Return "{District}"
        ElseIf contentsId = 16 Then
            Return "{DOB}"
        ElseIf contentsId = 17 Then
            Return "{OffAddress}"
        ElseIf contentsId = 18 Then
            Return "{Designation}"
        ElseIf contentsId = 19 Then
            Return "{Qualification}"
        ElseIf contentsId = 20 Then
            Return "{BloodGroup}"
        ElseIf contentsId = 21 Then
            Return "{MobileNo}"
        ElseIf contentsId = 22 Then
            Return "{PhoneNo}"
        ElseIf contentsId = 23 Then
            Return "{OffPhNo}"
        ElseIf contentsId = 24 Then
            Return "{Religion}"
        ElseIf contentsId = 25 Then
            Return "{Caste}"
        ElseIf contentsId = 26 Then
            Return "{Email}"
        ElseIf contentsId = 27 Then
            Return "{Occupation}"
        ElseIf contentsId = 28 Then
            Return "{MemberType}"
        ElseIf contentsId = 29 Then
            Return "{Date Of joining}"
        ElseIf contentsId = 30 Then
            Return "{Division}"
        ElseIf contentsId = 31 Then
            Return "{Term}"
        ElseIf contentsId = 32 Then
            Return "{Evaluation}"
        End If
    End Function

    ''' <summary>
    ''' Reads the format's rows in SlOrder and appends to the shared strings without clearing them,
    ''' so the caller must reset them first. The function returns no value.
    ''' </summary>
    Function retriveDatas(formatId As Int64)
        Dim cmdText As String
        Dim da As New OleDbDataAdapter
        Dim cmd As New OleDbCommand
        Dim ds As New DataSet
        cmdText = "Select * FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " ORDER BY SlOrder"
        cmd = New OleDbCommand(cmdText, conReg)
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        Dim messageFlg As Integer
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' The ContentsId 2 row sets strReplace and switches all later rows from startStr to
            ' endStr. Example: ids 3, 2 and 10 give startStr " text3" and endStr " {Name} ".
            If ds.Tables(0).Rows(i)("ContentsId") = 2 Then
                strReplace = ds.Tables(0).Rows(i)("Contents")
                messageFlg = 1
            Else
                If messageFlg = 0 Then
                    ' Ids 1 to 8 (except 2) add their stored Contents text; ids of 9 and above add
                    ' a placeholder from SmsShowFormat.
                    If ds.Tables(0).Rows(i)("ContentsId") < 9 Then
                        startStr = startStr & " " & ds.Tables(0).Rows(i)("Contents")
                    End If
                    If ds.Tables(0).Rows(i)("ContentsId") > 8 Then
                        startStr = startStr & " " & SmsShowFormat(ds.Tables(0).Rows(i)("ContentsId"))
                    End If
                Else
                    If ds.Tables(0).Rows(i)("ContentsId") < 9 Then
                        endStr = endStr & " " & ds.Tables(0).Rows(i)("Contents")
                    End If
                    If ds.Tables(0).Rows(i)("ContentsId") > 8 Then
                        endStr = endStr & " " & SmsShowFormat(ds.Tables(0).Rows(i)("ContentsId"))
                    End If

                End If
            End If
        Next

    End Function

    Private Function isCustFmtDet(formatId As Integer)
        Dim cmdText As String
        Dim cmdtemp As OleDbCommand
        cmdText = "Select 1 FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " And ContentsId=" & 2
        cmdtemp = New OleDbCommand(cmdText, conReg)
        If CByte(cmdtemp.ExecuteScalar) = 1 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Resets the three shared strings, rebuilds them for formatId and returns True only if the
    ''' format contains a ContentsId 2 row. When the sender is configured for the bottom, its code
    ''' is appended after two carriage returns.
    ''' </summary>
    Private Function SMScontentChange(msgStrg As String, formatId As Int64)
        startStr = ""
        endStr = ""
        strReplace = ""
        retriveDatas(formatId)


        If isCustFmtDet(formatId) Then
            If clsDataset.IncludeSender = "1" And clsDataset.senderPosition = "Bottom" Then
                endStr &= vbCr & vbCr & clsDataset.senderCode
            End If
            Return True
        End If
        Return False
    End Function
End Class
