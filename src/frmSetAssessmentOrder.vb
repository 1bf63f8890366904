' Lets the user pick a section, course, part, assessment type, term and assessment through
' cascading combo boxes, then writes one order number into TrialOrder on every matching
' USACourseSubjectTrial row inside a single OleDb transaction. Each combo's SelectedIndexChanged
' handler refills only the combos below it, and cboCourse.Tag carries the comma-separated course
' id list that the part, assessment, term, trial and save queries put into their IN clauses. A
' side panel with a checked list lets several courses be chosen at once; that choice is kept as a
' row in dsCustom and its ids are copied into customCourseId. The grid lists each
' assessment/assessment-trial pair of one course and term with its order, and double-clicking a
' row loads it back into the inputs so only the order can be changed.
Imports System.Data.OleDb

Public Class frmSetAssessmentOrder
#Region "variable declaration"
    ''' <summary>
    ''' Reset to -1 by refreshForm and saveRefresh; isValidSave refuses to save while it holds a
    ''' value of 100 or less other than -1.
    ''' </summary>
    Private courseSubjectTrialId As Long
    ''' <summary>
    ''' Holds the result of changeMode: true after a grid row is loaded for editing, false after a
    ''' refresh or a save.
    ''' </summary>
    Private editmode As Boolean

    ''' <summary>
    ''' Captured at the end of save and read by saveRefresh to find and select the grid row of the
    ''' pair just saved, because saveRefresh clears cboTrial before the grid is refilled; -1 after a
    ''' refresh.
    ''' </summary>
    Private SelectedTrialId As Integer
    Private SelectedAssId As Integer

    ''' <summary>
    ''' Besides the title, this text is the key passed to changeMode and to isActionAvailable each
    ''' time the Save button's enabled state is set.
    ''' </summary>
    Private cnstFormCaption As String = "Set Assessment Order"

#Region "Grid Column Index"
    ''' <summary>
    ''' Column positions must match the header order given to udgdfillHeader in initGrid.
    ''' CellPainting and CellFormatting use the raw numbers 0, 1 and 4.
    ''' </summary>
    Private Const cxSlNo As Byte = 0
    Private Const cxAssessment As Byte = 1
    Private Const cxAssessmentId As Byte = 2
    Private Const cxTrialId As Byte = 3
    ''' <summary>
    ''' Holds the assessment (trial) name; the Order column next to it shows an empty cell when the
    ''' stored order is 0.
    ''' </summary>
    Private Const cxTrial As Byte = 4
    Private Const cxTrialOrder As Byte = 5

    ''' <summary>
    ''' Blank rows added to an empty grid so it always shows at least this many rows; fillgrid adds
    ''' further rows one at a time only when there are more than 15 pairs.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 15
#End Region
#Region "Custom variables"
    ''' <summary>
    ''' Filled by customOKk with the Id of each checked course; only the first index entries are
    ''' meaningful and the rest are left zero.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl As Integer
    Dim cntCont As Integer
    Dim membCnt As Integer
    Dim rowchecknum As Integer
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    ''' <summary>
    ''' Holds one table with Name, Condition and Id columns, one row per stored custom selection
    ''' keyed by Name; fillPart reads Condition and listCheck reads Id for the row whose Name is
    ''' clscustomarray.Course.
    ''' </summary>
    Dim dsCustom As New DataSet
    ''' <summary>
    ''' Comma list built by customAdd, e.g. "4,7" after courses 4 and 7 are checked;
    ''' getCustomCourseId copies it into cboCourse.Tag when the course combo holds -9998.
    ''' </summary>
    Dim customCourseId As String
    ''' <summary>
    ''' Ids split from a stored custom row so listCheck can tick the matching list items again when
    ''' the panel is reopened.
    ''' </summary>
    Dim arrayId As Array
    ''' <summary>
    ''' The combo whose custom panel is open; it is only assigned in cboCourse_SelectedIndexChanged,
    ''' so showSelectCustom and the panel's OK and Cancel handlers rely on a course change having
    ''' happened first.
    ''' </summary>
    Private ctrl As ComboBox
    ''' <summary>
    ''' While this is 1, chkCustomSelectAll_CheckedChanged leaves the list items alone, so
    ''' lstCustom_ItemCheck can untick the select-all box without clearing every other tick.
    ''' </summary>
    Dim chkLod As Integer
    ''' <summary>
    ''' Set to clscustomarray.Course when the course panel opens; the OK and Cancel handlers compare
    ''' against it to decide which stored selection to touch.
    ''' </summary>
    Dim cmbString, cmbsubString As String
    Dim clscustomarray As New clsCustomArray
#End Region
#End Region

#Region " User defined functions "
#Region "Form subroutines"

    ''' <summary>
    ''' Form Initialisation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub init()
        ' customok must run before anything reads dsCustom.Tables(0), and listLoad before
        ' listCheck adds items, so this order matters; refreshForm then fills every combo and the
        ' grid.
        initForm()
        customok()
        listLoad()
        refreshForm()

    End Sub
    ''' <summary>
    ''' Set the form controls to initial status
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initForm()
        showTitleIcon(Me)

    End Sub

    ''' <summary>
    ''' Revert the Form to Initial status
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub refreshForm()
        ' Returns every input to its starting state: order text cleared, remembered selection set
        ' to -1, all inputs enabled and the custom panel hidden.
        uTxtClear(txtOrder)
        SelectedTrialId = -1
        SelectedAssId = -1
        uEnableControls(True, cboSection, cboCourse, cboPart, cboTerm, cboAssessment, cboTrial, txtOrder, btnSave)


        courseSubjectTrialId = -1

        pnlCustom.Visible = False
        chkCustomSelectAll.Checked = False

        ' Drops any stored custom course selection so a fresh start cannot reuse the old course
        ' ids in fillPart.
        contentDelete(clscustomarray.Course)

        ' The combos are filled before the grid is rebuilt, and with no section chosen the cascade
        ' leaves the lower combos without real rows, so the grid starts blank.
        fillCombo()
        initGrid()

        editmode = changeMode(Me, cnstFormCaption, False)

        ' Save is enabled only when isActionAvailable allows the save action for this form,
        ' whatever the previous state was.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)

        cboSection.Select()
    End Sub

    Private Sub getNinethTenthCourse()
        ' Starts with the part combo enabled; getEnablePart may then lock it again.
        uEnableControls(True, cboPart)

        Dim LowerCourse As String
        Dim CourseOneId = CStr(getCourseId(conSchool, gcnstCourseONE))
        Dim CourseTwoId = CStr(getCourseId(conSchool, gcnstCourseTwo))
        Dim CourseThreeId = CStr(getCourseId(conSchool, gcnstCourseThree))
        Dim CourseFourId = CStr(getCourseId(conSchool, gcnstCourseFour))
        Dim CourseFiveId = CStr(getCourseId(conSchool, gcnstCourseFive))
        Dim CourseNineId = CStr(getCourseId(conSchool, gcnstCourseNine))
        Dim CourseTenId = CStr(getCourseId(conSchool, gcnstCourseTen))

        ' Seven course ids joined in a fixed order; the comparison below is plain string equality,
        ' so a Tag holding the same ids in another order or with ", " separators does not match.
        LowerCourse = CourseNineId & "," & CourseTenId & "," & CourseOneId & "," & CourseTwoId & "," & CourseThreeId & "," & CourseFourId & "," & CourseFiveId

        Dim CoursIdWithComma() As String = Split(cboCourse.Tag, ",")
        Dim CourseId As String = cboCourse.Tag

        ' For a multi-id Tag, the loop body exits on its first pass either way: a Tag that differs
        ' from LowerCourse calls getEnablePart, an equal one leaves cboPart enabled. E.g. Tag
        ' "3,5" differs, so getEnablePart runs.
        If CoursIdWithComma.Length > 1 Then
            For Lc = 0 To CourseId.Length - 1
                If LowerCourse <> CourseId Then
                    getEnablePart()
                    Exit For
                Else
                    Exit Sub
                End If
            Next

        Else
            ' A single course id that is one of the seven keeps cboPart enabled; any other single
            ' id goes through getEnablePart.
            If CourseNineId = CourseId Or CourseTenId = CourseId Or CourseOneId = CourseId Then
                uEnableControls(True, cboPart)
            ElseIf CourseTwoId = CourseId Or CourseThreeId = CourseId Then
                uEnableControls(True, cboPart)
            ElseIf CourseFourId = CourseId Or CourseFiveId = CourseId Then
                uEnableControls(True, cboPart)
            Else
                getEnablePart()
            End If

        End If

    End Sub

    Private Sub getEnablePart()
        ' With more than one item, Part1 is selected when its text is found (otherwise the
        ' placeholder) and the combo is locked; with one item or none, the placeholder is set and
        ' the combo stays enabled so the user sees the empty choice.
        If cboPart.Items.Count > 1 Then
            If cboPart.FindString(gcnstPart1) <> -1 Then
                cboPart.SelectedValue = CInt(gcnstPart1Id)
                uEnableControls(False, cboPart)
            Else
                cboPart.SelectedValue = -99999
                uEnableControls(False, cboPart)
            End If
            Exit Sub
        End If

        cboPart.SelectedValue = -99999
        uEnableControls(True, cboPart)
    End Sub

    ''' <summary>
    ''' Validating the form values before saving 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isValidSave() As Boolean
        ' Checks run top to bottom and stop at the first failure, which shows one message and
        ' moves focus to the control to fix, so the user meets one problem at a time.
        If cboSection.SelectedValue = -99999L Then
            uMsgE(" Select Section")
            cboSection.Focus()
            Return (False)
        ElseIf validPartSave() Then
            uMsgE(" Select Part")
            cboSection.Focus()
            Return (False)
        ElseIf cboPart.SelectedValue = -99999L Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return (False)
        ElseIf cboAssessment.SelectedValue = -99999L Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return (False)
        ElseIf cboTerm.SelectedValue = -99999L Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return (False)
        ElseIf cboTrial.SelectedValue = -99999L Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return (False)
        ElseIf String.IsNullOrWhiteSpace(txtOrder.Text) Then
            uMsgE(" Enter Order")
            txtOrder.Focus()
            Return (False)
        ElseIf courseSubjectTrialId <= 100 And courseSubjectTrialId <> -1 Then
            uMsgE("Modification is not possible for predefined Course Subject Assessment")
            Return (False)
        End If
        Return (True)
    End Function

    Private Function validPartSave() As Boolean
        ' E.g. Items.Count = 1 with SelectedValue -99999 gives True; two items with the
        ' placeholder selected gives False and is caught by the next check in isValidSave instead.
        If cboPart.Items.Count = 1 And cboPart.SelectedValue = -99999L Then
            Return (True)
        End If
        Return (False)
    End Function

    ''' <summary>
    ''' Save the trial information based on the selected trial number
    ''' </summary>
    ''' <param name="tranObj"></param>
    ''' <remarks></remarks>
    Private Sub save(ByVal tranObj As OleDbTransaction)

        Dim dt As New DataTable
        Dim slOrder As New Hashtable
        Dim SqlQry As String

        ' cboCourse.Tag is written straight into IN(...), so it must hold at least one numeric id
        ' by the time Save is pressed; fillPart sets it through getCustomCourseId.
        SqlQry = "SELECT USACourseSubjectTrial.*
                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                    WHERE (((USACoursePart.CourseId) IN(" & cboCourse.Tag & ") ) AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "));"

        ' tranObj is passed on because an OleDb command on a connection with an open transaction
        ' must be enlisted in that transaction.
        dt = getDataTable(SqlQry, conSchool, tranObj)

        Dim cmdObj As OleDbCommand

        ' With no matching rows nothing is updated and only a message is shown; the caller still
        ' commits and refreshes the form.
        If dt.Rows.Count > 0 Then
            For i = 0 To dt.Rows.Count - 1
                SqlQry = "Update USACourseSubjectTrial SET USACourseSubjectTrial.TrialOrder = ?
                                WHERE(((USACourseSubjectTrial.CourseSubjectTrialId) = ?));"
                cmdObj = New OleDbCommand(SqlQry, conSchool, tranObj)
                ' OleDb binds ? placeholders by position, not by name, so these two parameters
                ' must be added in the same order as the ? marks in the statement.
                cmdObj.Parameters.AddWithValue("@TrialOrder", txtOrder.Text)
                cmdObj.Parameters.AddWithValue("@CourseSubjectTrialId", dt.Rows(i)("CourseSubjectTrialId"))
                cmdObj.ExecuteNonQuery()

                Dim savedTrialId As Long = CLng(dt.Rows(0)("CourseSubjectTrialId"))
            Next

        Else
            uMsgE("Assessment is not set for selected criteria")
        End If

        ' Remembered so saveRefresh, which clears cboTrial, can still find and select the saved
        ' pair in the grid.
        SelectedTrialId = cboTrial.SelectedValue
        SelectedAssId = cboAssessment.SelectedValue

    End Sub

    ''' <summary>
    ''' Save the Trial Information and Refresh the screen for new saving
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub saveRefresh()

        ' Clears the assessment and order so the next save starts from the term; section, course,
        ' part, assessment type and term are kept.
        cboTrial.SelectedValue = -99999

        uTxtClear(txtOrder)
        cboTerm.Focus()


        ' The grid is refilled only for a single real course; for -9998, -9999 or the placeholder
        ' it is left as it is, the same rule fillgrid applies.
        If cboCourse.SelectedValue <> -9998L And cboCourse.SelectedValue <> -9999L And cboCourse.SelectedValue <> -99999L Then
            fillgrid()
            getFocusonTrialId(SelectedTrialId, SelectedAssId)
        End If

        ' Leaves edit mode and reopens the combos that loadCourseSubjectTrialList locked; cboPart
        ' is not in the list, so it keeps the state fillPart gave it.
        editmode = changeMode(Me, cnstFormCaption, False)
        uEnableControls(True, cboSection, cboCourse, cboAssessment, cboTerm, cboTrial)


        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)

        courseSubjectTrialId = -1
    End Sub

#Region "Load data in ComboBox"
    ''' <summary>
    ''' Fill Section Combo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillCombo()
        ' Sections are sorted by SlOrder; the five fills after it run in dependency order because
        ' each one reads the selected value of the combo above it.
        cboSection.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        fillCourse()
        fillPart()
        fillAssessment()
        fillTerm()
        fillTrial()
    End Sub

    ''' <summary>
    ''' Fill Course Combo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        If cboSection.SelectedValue = -99999L Or cboSection.SelectedValue = Nothing Then
            ' The "1=2" condition returns no rows, so the course list holds no real courses while
            ' no section is chosen.
            ucboFillBySort("CourseID", "Description", "Courses where 1=2", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' fillPart treats a list of exactly two items as having no courses, and
            ' getCustomCourseId and listCheck read courses from index 2, so this fill is expected
            ' to place two leading entries before the courses.
            ucboFillBySort("Distinct Courses.CourseID", "Courses.Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, True, True, False, False, False, "2", "Asc", "Courses.CourseOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Fill Part combo f72  
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()

        ' Two items means the section has no courses, so the part list is emptied and left
        ' enabled.
        If cboCourse.Items.Count = 2 Then
            ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboPart.Enabled = True
        Else
            ' Sets cboCourse.Tag before it is used in the queries below and by every later fill
            ' and the save.
            getCustomCourseId()
            If cboCourse.SelectedValue = -9999L Then
                ' For -9999, parts are looked up across every course in the list, limited to
                ' gcnstPart1Id.
                ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And  USACoursePart.CourseId In (" & cboCourse.Tag & ")", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            ElseIf cboCourse.SelectedValue = -9998L Then
                ' For -9998 the WHERE clause is finished with the stored Condition, e.g. with ids
                ' 4 and 7 it ends in "<clscustomarray.Course> IN(4,7) ", so the text of
                ' clscustomarray.Course is used as the column name; dr(0) needs customAdd to have
                ' stored a row under that name.
                Dim dr As DataRow() = dsCustom.Tables(0).Select("Name=" & strSQL(clscustomarray.Course))
                ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And  " & dr(0)("Condition"), cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            Else
                ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And CourseId =" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            End If

            ' E.g. items [placeholder, Part1]: FindString returns 1, which is not 0, so Part1 is
            ' selected and the combo locked; with one item or none the placeholder is set and the
            ' combo stays enabled.
            If cboPart.Items.Count > 1 Then
                If cboPart.FindString(gcnstPart1) <> 0 Then
                    cboPart.SelectedValue = CInt(gcnstPart1Id)
                    uEnableControls(False, cboPart)
                Else
                    cboPart.SelectedValue = -99999
                    uEnableControls(False, cboPart)
                End If
            Else
                cboPart.SelectedValue = -99999
                uEnableControls(True, cboPart)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fill Assessment combo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()

        ' In VB, comparing with Nothing compares with the type's default value, so a SelectedValue
        ' of Nothing or 0 both count as no part chosen and the "1=2" branch empties the list.
        If cboPart.SelectedValue <> -99999L And cboPart.SelectedValue <> Nothing Then
            ' Lists each assessment type that has a subject assessment under any course in the Tag
            ' for the chosen part.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId In(" & cboCourse.Tag & ") And ((USACoursePart.PartId)=" & cboPart.SelectedValue & ")", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Fill Term combo
    ''' </summary>
    ''' <remarks></remarks>
    Sub fillTerm()
        ' Lists the terms that have trial rows for the chosen assessment type, part and courses,
        ' ordered by TermOrder; otherwise it runs a query that returns nothing.
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        If cboAssessment.SelectedValue <> -99999L And cboAssessment.SelectedValue <> Nothing And cboAssessment.SelectedValue <> -99999L Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & "  And ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") And USACoursePart.CourseId In (" & cboCourse.Tag & ") ", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Fill Trial combo
    ''' </summary>
    ''' <remarks></remarks>
    Sub fillTrial()
        ' Lists the assessments (trials) that exist for the full chain of course, part, assessment
        ' type and term; with no term chosen the list is emptied.
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()

        If cboTerm.SelectedValue <> -99999L And cboTerm.SelectedValue <> Nothing Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId In (" & cboCourse.Tag & ")  And ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, False, False, 2, "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
#End Region

#Region "Fill Grid"

    ''' <summary>
    ''' Rebuilds columns and rows from scratch, so any earlier data, selection and column state is
    ''' dropped.
    ''' </summary>
    Private Sub initGrid()
        gvCourseSubTrial.Rows.Clear()
        gvCourseSubTrial.Columns.Clear()
        udgdfillHeader(gvCourseSubTrial, "Sl.No.", "Assessment Type", "AssessmentId", "TrialId", "Assessment", "Order")

        uDgdSetColumnWidthAuto(gvCourseSubTrial, 0, 2, 0, 0, 3, 1)
        udgdColumnAlign(gvCourseSubTrial, DataGridViewContentAlignment.MiddleLeft, cxAssessmentId, cxAssessment, cxTrialId, cxTrial)
        udgdColumnAlign(gvCourseSubTrial, DataGridViewContentAlignment.MiddleCenter, cxSlNo, cxTrialOrder)
        ' Every column is read-only and not sortable: order changes go through txtOrder and the
        ' Save button, and the row order from fillgrid is what CellPainting relies on to merge
        ' equal values.
        udgdColumnNotSortable(gvCourseSubTrial, cxSlNo, cxAssessmentId, cxAssessment, cxTrialId, cxTrial, cxTrialOrder)

        With gvCourseSubTrial
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False

            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            .Columns(cxSlNo).ReadOnly = True
            .Columns(cxAssessmentId).ReadOnly = True
            .Columns(cxAssessment).ReadOnly = True
            .Columns(cxTrialId).ReadOnly = True
            .Columns(cxTrial).ReadOnly = True
            .Columns(cxTrialOrder).ReadOnly = True
        End With

        initGridColor()
    End Sub

    ''' <summary>
    ''' Adds the minimum blank rows with alternating row colours, then clears the selection so no
    ''' row starts as current; CellFormatting sets each cell's own back colour when it is shown.
    ''' </summary>
    Private Sub initGridColor()
        With gvCourseSubTrial
            .Rows.Add(cnstGridMinRows)
            For i = 0 To .Rows.Count - 1
                If i Mod 2 = 0 Then
                    .Rows(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
                Else
                    .Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
                End If
            Next
            .ClearSelection()
            .CurrentCell() = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Assign the Reader to the Selected Grid
    ''' </summary>
    ''' <remarks></remarks>
    Sub fillgrid()
        If cboCourse.SelectedValue <> -9998L And cboCourse.SelectedValue <> -9999L And cboCourse.SelectedValue <> -99999L Then
            Dim dtGridFill, dt As New DataTable

            dtGridFill = getDataTable("SELECT DISTINCT  Courses.CourseID, USAPartMaster.PartId, USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort AS AssessmentName,USACourseSubjectAssessment.AssessmentOrder, USATrialMaster.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.TrialOrder
                        FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN ((((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                        WHERE (((Courses.CourseID)=" & cboCourse.SelectedValue & ") AND ((USAPartMaster.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))", conSchool, Nothing)

            ' One pair can come back as several rows when its subjects hold different orders,
            ' since DISTINCT only merges identical rows. A pair seen once keeps its order; a pair
            ' seen more than once keeps one row with order 0. E.g. (A2,T5,3) and (A2,T5,4) become
            ' one row with order 0, shown blank.
            If dtGridFill.Rows.Count > 0 Then
                ' dt keeps every row for counting while dtGridFill is emptied; Rows.Clear keeps
                ' the columns, so ImportRow can copy rows back in.
                dt = dtGridFill.Copy
                dtGridFill.Rows.Clear()

                For i = 0 To dt.Rows.Count - 1
                    If i = 0 Then
                        If dt.Select("AssessmentId = " & dt.Rows(i)("AssessmentId") & " And TrialId = " & dt.Rows(i)("TrialId")).Count = 1 Then
                            dtGridFill.ImportRow(dt.Rows(i))
                        Else
                            dt.Rows(i)("TrialOrder") = 0
                            dtGridFill.ImportRow(dt.Rows(i))
                        End If
                    Else
                        ' Skips a pair already imported, so each pair appears once however many
                        ' subjects share it.
                        If dtGridFill.Select("AssessmentId = " & dt.Rows(i)("AssessmentId") & " And TrialId = " & dt.Rows(i)("TrialId")).Count() = 0 Then
                            If dt.Select("AssessmentId = " & dt.Rows(i)("AssessmentId") & " And TrialId = " & dt.Rows(i)("TrialId")).Count = 1 Then
                                dtGridFill.ImportRow(dt.Rows(i))
                            Else
                                dt.Rows(i)("TrialOrder") = 0
                                dtGridFill.ImportRow(dt.Rows(i))
                            End If
                        End If
                    End If
                Next

                ' Sorts by AssessmentOrder, then TrialOrder, so within an assessment type a pair
                ' blanked to 0 comes before the ordered ones.
                Dim dtsort As DataTable = New DataView(dtGridFill) With {.Sort = "AssessmentOrder,TrialOrder"}.ToTable()

                dtGridFill = dtsort

            End If

            With gvCourseSubTrial
                ' Starts again from the minimum blank rows; e.g. 18 pairs add rows 15, 16 and 17
                ' one at a time through the check below.
                .Rows.Clear()
                .Rows.Add(cnstGridMinRows)

                For i = 0 To dtGridFill.Rows.Count - 1
                    If i >= .Rows.Count Then .Rows.Add()

                    .Rows(i).Cells(cxSlNo).Value = i + 1
                    .Rows(i).Cells(cxAssessmentId).Value = dtGridFill.Rows(i)("AssessmentId")
                    .Rows(i).Cells(cxAssessment).Value = dtGridFill.Rows(i)("AssessmentName")
                    .Rows(i).Cells(cxTrialId).Value = dtGridFill.Rows(i)("TrialId")
                    .Rows(i).Cells(cxTrial).Value = dtGridFill.Rows(i)("TrialName")

                    ' An order of 0 is shown as an empty cell, so loading such a row gives an
                    ' empty txtOrder that isValidSave will refuse until an order is typed.
                    If dtGridFill.Rows(i)!TrialOrder = 0 Then
                        .Rows(i).Cells(cxTrialOrder).Value = ""
                    Else
                        .Rows(i).Cells(cxTrialOrder).Value = dtGridFill.Rows(i)("TrialOrder")
                    End If
                Next
            End With
            dtGridFill.Dispose()

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Load the selected course subject assessment trial information into the screen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub loadCourseSubjectTrialList()

        If gvCourseSubTrial.CurrentRow.Cells(cxSlNo).Value <> 0 Then
            editmode = changeMode(Me, cnstFormCaption, True)

            ' The assessment combo is refilled before its value is set, and fillTrial runs only
            ' after that because its query reads cboAssessment.SelectedValue; the term is not
            ' changed, since the grid was filled for the current term.
            fillAssessment()
            cboAssessment.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxAssessmentId).Value

            fillTrial()
            cboTrial.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxTrialId).Value

            txtOrder.Text = gvCourseSubTrial.CurrentRow.Cells(cxTrialOrder).Value

            ' Only the order stays editable while a row is loaded; saveRefresh re-enables these
            ' combos.
            uEnableControls(False, cboSection, cboCourse, cboAssessment, cboTerm, cboTrial)

            txtOrder.Select()
        End If
    End Sub

    ''' <summary>
    ''' Rows with an empty first cell are filler rows and are skipped.
    ''' </summary>
    Private Sub getFocusonTrialId(TrialId As Integer, AssId As Integer)
        Dim rowIndex As Integer = -1

        ' Compares each filled row's AssessmentId and TrialId with the saved pair and selects the
        ' Order cell of the first match; with no match the selection is left unchanged.
        For Each dgvr As DataGridViewRow In gvCourseSubTrial.Rows
            If dgvr.Cells(cxSlNo).Value IsNot Nothing Then
                Dim AssessmentId As Integer = CInt(dgvr.Cells(cxAssessmentId).Value)
                Dim rowTrialId As Integer = CInt(dgvr.Cells(cxTrialId).Value)

                If AssessmentId.Equals(AssId) And rowTrialId.Equals(TrialId) Then
                    rowIndex = dgvr.Index
                    Exit For
                End If
            End If
        Next

        If rowIndex <> -1 Then
            gvCourseSubTrial.Rows(rowIndex).Cells(cxTrialOrder).Selected = True
        End If
    End Sub

    Private Sub getCustomCourseId()
        ' Cleared first so a stale list never survives a change of course.
        cboCourse.Tag = ""

        ' For -9999 every course from index 2 onward is joined, e.g. courses 3 and 8 give "3, 8";
        ' for -9998 the stored custom list is used; otherwise the single selected id.
        If cboCourse.SelectedValue = -9999L Then
            For i = 2 To cboCourse.Items.Count - 1
                If i = 2 Then
                    cboCourse.Tag = CType(cboCourse.Items(i), DataRowView)("Id").ToString
                Else
                    cboCourse.Tag += ", " & CType(cboCourse.Items(i), DataRowView)("Id").ToString
                End If
            Next

        ElseIf cboCourse.SelectedValue = -9998L Then
            cboCourse.Tag = customCourseId
        Else
            cboCourse.Tag = cboCourse.SelectedValue
        End If

    End Sub


#End Region

#Region "Custom methods"
    ''' <summary>
    ''' Copies the Id subitem of every checked entry into strarray and leaves the count in index.
    ''' customAdd and btnCustomOK_Click read that count, not the array length. strarray is grown to a
    ''' slot for every list item.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items.Item(i).Checked = True Then
                strarray(index) = CInt(lstCustom.Items.Item(i).SubItems(1).Text)
                index += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears rows and adds a table, then adds the three columns only when Tables(0) has none; the
    ''' code only ever reads Tables(0).
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        If dsCustom.Tables(0).Columns.Count <= 0 Then
            dsCustom.Tables(0).Columns.Add("Name")
            dsCustom.Tables(0).Columns.Add("Condition")
            dsCustom.Tables(0).Columns.Add("Id")
        End If
    End Sub

    ''' <summary>
    ''' Marks every row stored under this name as deleted, then AcceptChanges removes them; with no
    ''' table or no rows nothing happens.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables.Count > 0 Then
            If dsCustom.Tables(0).Rows.Count > 0 Then
                For m = 0 To dsCustom.Tables(0).Rows.Count - 1
                    If dsCustom.Tables(0).Rows(m)("Name") = Name Then
                        dsCustom.Tables(0).Rows(m).Delete()
                    End If
                Next
                dsCustom.AcceptChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds customCourseId from the first index values and stores it with its condition. E.g.
    ''' value {4,7}, index 2, Name "N" gives "4,7" and "N IN(4,7) ". With index 0 the loop does not
    ''' run and the previous customCourseId would be kept, so btnCustomOK_Click only calls this when
    ''' index &gt; 0.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        dsCustom.AcceptChanges()
        Dim str As String
        Dim i As Integer

        For i = 0 To index - 1
            If i = 0 Then
                customCourseId = CStr(value(i))
            Else
                customCourseId = customCourseId + "," + CStr(value(i))
            End If
        Next
        str = Name + " IN(" + customCourseId + ") "

        i = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(i)("Name") = Name
        dsCustom.Tables(0).Rows(i)("Condition") = str
        dsCustom.Tables(0).Rows(i)("Id") = customCourseId
    End Sub


    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If

        lstCustom.Items.Clear()

        ' One list item per course entry from index 2; SubItems(1) takes column 0 of the item (the
        ' Id) and SubItems(2) column 1 (the name), matching the columns set up in listLoad.
        If cbo.Name = cboCourse.Name Then
            For i = 2 To cbo.Items.Count - 1
                Dim lvsm As New ListViewItem
                lvsm.SubItems.Add(cbo.Items(i)(0))
                lvsm.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lvsm)
            Next
        End If

        ' Takes the Id list of the stored row for this name, e.g. "4,7", and ticks the items whose
        ' Id text equals one of the split values.
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next

        If Not IsNothing(arrayId) Then
            For i = 0 To arrayId.Length - 1
                For k = 0 To lstCustom.Items.Count - 1
                    If arrayId(i) = lstCustom.Items(k).SubItems(1).Text Then
                        lstCustom.Items(k).Checked = True
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads the ctrl field rather than the parameter, so ctrl must already be set; all inputs are
    ''' disabled while the panel is open so the cascade cannot run underneath it, and the panel's OK
    ''' or Cancel buttons re-enable them.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True

        If ctrl.Name = cboCourse.Name Then
            uEnableControls(False, cboSection, cboCourse, cboPart, cboTerm, cboAssessment, cboTrial, txtOrder, btnSave)
        End If

        pnlCustom.Focus()

        If ctrl.Name = cboCourse.Name Then
            pnlCustom.Location = New Point(147, 62)
        End If

        pnlCustom.BringToFront()
    End Sub

    ''' <summary>
    ''' Three columns: the checkbox, a zero-width Id column read as SubItems(1) by customOKk and
    ''' listCheck, and the visible name; the header row is hidden.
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

#End Region

#Region " Control Event "

    Private Sub frmSetAssessmentOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Any exception from init is reported through errorTrap instead of stopping the form
            ' from opening.
            init()

            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Control processing for create/update command
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' isTransaction is true only between BeginTransaction and Commit, so a failure in
        ' saveRefresh or the refresh below never tries to roll back a transaction that is already
        ' committed.
        Dim tranObj As OleDbTransaction
        Dim isTransaction As Boolean = False

        Try
            If isValidSave() Then
                Me.Cursor = Cursors.WaitCursor

                tranObj = conSchool.BeginTransaction
                isTransaction = True

                Call save(tranObj)

                tranObj.Commit()
                isTransaction = False

                saveRefresh()

                ' If frmCourseSubjectTrial is open, its grid is refilled so it shows the new
                ' orders without being reopened.
                If Application.OpenForms.OfType(Of frmCourseSubjectTrial).Any Then
                    frmCourseSubjectTrial.fillgrid()
                End If



                Me.Cursor = Cursors.Default
            End If

        Catch ex As Exception
            If isTransaction Then
                tranObj.Rollback()
            End If

            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            Me.Close()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#Region "cbo combo box"
    ''' <summary>
    ''' Control processing when Section is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        Try

            ' Acts only while the user is on this combo; changes made in code while another
            ' control has focus do not start the cascade.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = cboSection.Name Then
                    If cboSection.SelectedValue <> Nothing Then
                        ' A new section drops the old course list and any custom course selection
                        ' before the lower combos and the grid are rebuilt.
                        cboCourse.DataSource = Nothing
                        cboCourse.Items.Clear()
                        contentDelete(clscustomarray.Course)
                        chkCustomSelectAll.Checked = False
                        fillCourse()
                        fillPart()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initGrid()
                        cboSection.Focus()
                        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Control processing when Course is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = cboCourse.Name Then

                    If cboCourse.SelectedValue <> Nothing Then

                        ' Records the combo so the panel's handlers know which selection they are
                        ' working on.
                        ctrl = cboCourse

                        ' -9998 opens the checked list with earlier choices ticked and leaves the
                        ' lower combos as they are until OK is pressed.
                        If cboCourse.SelectedValue = -9998L Then
                            listCheck(clscustomarray.Course, cboCourse)
                            showSelectCustom(cboCourse)
                            cmbString = clscustomarray.Course
                            cboCourse.Focus()
                        Else
                            ' Any other course drops the custom selection, closes the panel and
                            ' reruns the cascade from the part combo down.
                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If
                            pnlCustom.Visible = False
                            uEnableControls(True, cboSection, cboCourse, cboPart, cboTerm, cboAssessment, cboTrial, txtOrder, btnSave)
                            contentDelete(clscustomarray.Course)
                            cboCourse.Focus()
                            fillPart()
                            fillAssessment()
                            fillTerm()
                            fillTrial()
                            initGrid()
                        End If
                        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                        cboCourse.Focus()
                    End If
                End If

            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Control processing when Part is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = cboPart.Name Then
                    If cboPart.SelectedValue <> Nothing Then
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initGrid()
                        ' When fillPart has locked the part combo, focus moves on to the
                        ' assessment type instead.
                        If cboPart.Enabled Then
                            cboPart.Focus()
                        Else
                            cboAssessment.Focus()
                        End If
                        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Control processing when Assessment is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = cboAssessment.Name Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        ' A new assessment type empties the assessment list's source data and the
                        ' grid; the grid is filled again only when a term is chosen.
                        fillTerm()
                        fillTrial()
                        initGrid()
                        cboAssessment.Focus()
                        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Control processing when Term is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = cboTerm.Name Then
                    If cboTerm.SelectedValue <> Nothing Then
                        fillTrial()
                        initGrid()
                        ' Only the term handler fills the grid, because the grid query needs the
                        ' term.
                        fillgrid()
                        cboTerm.Focus()
                        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Control processing when Trial is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = cboTrial.Name Then
                    ' Choosing an assessment refills nothing; only the Save button's state is set
                    ' again.
                    btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                End If
                cboTrial.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "key press"

    Private Sub txtOrder_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOrder.KeyPress
        Try
            ' Each keystroke is passed to decimalTextBox with the event args, which decides
            ' whether the key reaches txtOrder.
            decimalTextBox(txtOrder, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Key Down"
    Private Sub cboSection_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
        Try
            'check for enter key
            If e.KeyValue = Keys.Enter Then
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            'check for enter key
            If e.KeyValue = Keys.Enter Then
                cboPart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPart.KeyDown
        Try
            'check for enter key
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


#End Region
#Region "Grid Events"
    ''' <summary>
    ''' Bring information to the Header based on Grid selection - Load the information only
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gvCourseSubTrial_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvCourseSubTrial.DoubleClick
        Try
            ' Loads the clicked row into the inputs for editing; any exception is reported through
            ' errorTrap.
            Call loadCourseSubjectTrialList()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    '''  Painting while control grid cell is painted
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gvCourseSubTrial_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles gvCourseSubTrial.CellPainting

        Try
            ' For the serial number, assessment type and assessment columns the cell is drawn by
            ' hand so runs of equal values look like one merged cell. E.g. rows 0 to 2 holding "X"
            ' and row 3 "Y": "X" is written only in row 0, with lines under rows 2 and 3. The
            ' header row (-1) keeps the default drawing.
            If ((e.ColumnIndex = 1) Or (e.ColumnIndex = 0) Or (e.ColumnIndex = 4)) AndAlso e.RowIndex <> -1 Then
                Using gridLineBrush As Brush = New SolidBrush(gvCourseSubTrial.GridColor)
                    Using backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                        Using gridLinePen As Pen = New Pen(gridLineBrush)
                            ' Erase the cell.
                            e.Graphics.FillRectangle(backColorBrush, e.CellBounds)


                            ' Draw the grid lines (only the bottom line
                            ' and right line are drawn).
                            If e.RowIndex <> gvCourseSubTrial.Rows.Count - 1 Then
                                If gvCourseSubTrial.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                                    If e.RowIndex < gvCourseSubTrial.Rows.Count - 1 Then
                                        If gvCourseSubTrial.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString Then
                                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left,
                                                    e.CellBounds.Bottom - 1, e.CellBounds.Right - 1,
                                                    e.CellBounds.Bottom - 1)
                                        End If
                                    End If
                                Else
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left,
                                             e.CellBounds.Bottom - 1, e.CellBounds.Right - 1,
                                             e.CellBounds.Bottom - 1)
                                End If
                            Else
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left,
                                             e.CellBounds.Bottom - 1, e.CellBounds.Right - 1,
                                             e.CellBounds.Bottom - 1)
                            End If

                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1,
                                e.CellBounds.Top, e.CellBounds.Right - 1,
                                e.CellBounds.Bottom)

                            If e.Value IsNot Nothing Then
                                'e.CellBounds.X + 2 is padding to set the left padding, 

                                If e.RowIndex > 0 Then
                                    If gvCourseSubTrial.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString Then
                                        e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black,
                                            CSng(e.CellBounds.X + 2), CSng(e.CellBounds.Y + 5), StringFormat.GenericDefault)
                                    End If
                                Else
                                    e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black,
                                            CSng(e.CellBounds.X + 2), CSng(e.CellBounds.Y + 5), StringFormat.GenericDefault)
                                End If
                            End If

                            ' Stops the grid from painting the cell again over this drawing.
                            e.Handled = True
                        End Using
                    End Using
                End Using
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    '''  Format while control grid cell is formatted
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gvCourseSubTrial_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles gvCourseSubTrial.CellFormatting
        Try
            ' All columns other than the assessment type and assessment get alternating white and
            ' grey by row parity; those two stay white so a merged block drawn in CellPainting
            ' keeps one colour down its rows.
            If (e.ColumnIndex = 1) = False And (e.ColumnIndex = 4) = False Then     '---Assessment and Assessment Short Name are given different color excluded here
                With gvCourseSubTrial
                    '---set colors for odd even rows
                    If e.RowIndex Mod 2 = 0 Then
                        e.CellStyle.BackColor = System.Drawing.Color.White
                    Else
                        e.CellStyle.BackColor = Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
                    End If
                End With

            Else
                With gvCourseSubTrial
                    e.CellStyle.BackColor = System.Drawing.Color.White
                End With
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            'check for enter key
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            'check for enter key
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        Try
            'check for enter key
            If e.KeyValue = Keys.Enter Then
                txtOrder.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtOrder.KeyDown
        Try
            'check for enter key
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#End Region

#Region "Custom events"
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            ' chkLod is 1 only while lstCustom_ItemCheck is unticking this box, and then the items
            ' are left as the user set them.
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items.Item(i).Checked = True
                    Next
                Else
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items.Item(i).Checked = False
                    Next
                End If
            End If

            ' Nothing for an Integer is 0, so the next change is handled normally again.
            chkLod = Nothing

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            ' Collects the checked ids into strarray and their count into index before anything is
            ' decided.
            customOKk()
            ' With at least one tick, the stored selection is replaced and the lower combos are
            ' refilled from it.
            If index > 0 Then
                If cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    customAdd(clscustomarray.Course, strarray)
                    fillPart()
                    fillAssessment()
                    fillTerm()
                    fillTrial()

                End If
            Else
                ' With no ticks, the course combo falls back to -9999; the course handler does not
                ' run because the OK button, not cboCourse, has focus, so the lower combos are
                ' refilled here.
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    fillPart()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                End If

            End If

            If chkCustomSelectAll.Checked = True Then
                If cmbString = clscustomarray.Course Then
                    fillPart()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                End If
            End If
            ' The grid is emptied after every OK; it is only filled again when a term is chosen.
            initGrid()
            ctrl.Focus()
            pnlCustom.Visible = False

            ' cboPart is left out so it keeps the enabled or locked state that fillPart gave it.
            uEnableControls(True, cboSection, cboCourse, cboTerm, cboAssessment, cboTrial, txtOrder, btnSave)
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False
        uEnableControls(True, cboSection, cboCourse, cboTerm, cboAssessment, cboTrial, txtOrder, btnSave)
        ' Starts at 0 and becomes 1 when a stored row exists for cmbString; in that case the
        ' earlier selection and combo values are kept.
        Dim isFound As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For m = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(m).Item(0) = cmbString Then
                    isFound = 1
                End If
            Next
        Else
            ' With no stored selection the course combo falls back to -9999; the lower combos are
            ' not refilled here.
            ctrl.SelectedValue = -9999
        End If
        If isFound = 0 Then
            ctrl.Focus()

            If cmbString = clscustomarray.Course Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Course)
                End If
            End If

            ctrl.SelectedValue = -9999
        End If
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        ' The select-all box is reset so the next opening of the panel does not start ticked.
        chkCustomSelectAll.Checked = False
    End Sub

    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        ' ItemCheck fires before the clicked item's Checked changes, so its new state comes from
        ' e.NewValue and the other items from Checked. False converts to CheckState.Unchecked (0),
        ' so unticking any item, or any other item being unticked, clears the select-all box under
        ' chkLod = 1; otherwise it is ticked.
        Try
            For m = 0 To lstCustom.Items.Count - 1
                If m = e.Index Then
                    If e.NewValue = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                    Continue For
                End If
                If lstCustom.Items.Item(m).Checked = False Then
                    chkLod = 1
                    chkCustomSelectAll.Checked = False
                    chkLod = 0
                    Exit Sub
                End If
            Next

            ' Every item is now ticked, including the one being clicked, so the select-all box is
            ' ticked to match.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region
End Class
