' Deletes one chosen student's records from the assessment, attendance, remarks, trial-mark and
' subject-option tables, all inside one transaction. The user picks a student through the shared
' frmSelect popup, and loadStudents copies that student's key and division into form fields.
' btnDelete_Click checks isValidDelete, asks for confirmation, then runs delete on a transaction
' over conSchool. It commits only if every statement succeeds and rolls back on any exception.
' Every query in delete reads strAdmisssionId and strDivisionId, so a student must be loaded
' before validation or deletion.
Imports System.Data.OleDb
Public Class frmDeleteStudentFromRALLEREL

    Private cnstFormCaption As String = "Delete Student From RALLEREL"
    Dim strStudentId As String
    Dim strQry As String

    Dim cmd As New OleDbCommand
    Dim dtTemp As New DataTable
    ''' <summary>
    ''' Students.AdmissionNo of the loaded student, joined unquoted into every query, so it must be
    ''' a numeric key; it stays unset until loadStudents succeeds.
    ''' </summary>
    Dim strAdmisssionId As String
    ''' <summary>
    ''' DivisionID of the loaded student, or an empty string when the student has no division row;
    ''' the trial-entry queries in delete join it unquoted into their SQL.
    ''' </summary>
    Dim strDivisionId As String

    ''' <summary>
    ''' Runs once from the Load handler: one-time form setup first, then the same clearing that
    ''' Refresh and a successful delete use.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Clears only the four display boxes; strAdmisssionId and strDivisionId keep their old values,
    ''' so isValidDelete must test txtAdmNo rather than those fields.
    ''' </summary>
    Private Sub refreshForm()
        uTxtClear(txtAdmNo, txtStudName, txtCourse, txtDivision)
        btnPopupStudent.Focus()
    End Sub

    ''' <summary>
    ''' Shows frmSelect as a modal dialog over Students, Courses and Divisions, placed relative to
    ''' this form. The Divisions LEFT JOIN keeps students who have no division. The btnPopupStudent
    ''' handler reads gSelectReturnId afterwards and treats -1 as no selection.
    ''' </summary>
    Private Sub selectStudent()
        With frmSelect
            ' Eleven select expressions are passed; the "''" ones are empty literal columns that
            ' fill out the popup's fixed column count, and currCols 4 with zero widths limits what
            ' is shown.
            .LoadSelectDet("Students.AdmissionNo", "Students.AdmissionNoActual", "Name", "Courses.Description", "Divisions.Description", "''", "''", "''", "''", "''", "''")
            .currTable = "(Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) LEFT JOIN Divisions ON Students.DivisionID = Divisions.DivisionID"
            .currOrderBy = "Courses.CourseOrder,Divisions.SlOrder,Students.AdmissionNoActual, Students.Name"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 8
            .currTop = Me.Location.Y + 118
            .currConn = conSchool
            ' "1 = 1" applies no filter, so every student the join yields is listed.
            .currWhere = "1 = 1"
            .currFormHW(260, 520)
            .currCapName1 = "Admission No."
            .currCapName2 = "Name"
            .currCapName3 = "Course"
            .currCapName4 = "Division"
            .currColWidth(10, 15, 8, 8, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Fills the display boxes and the two key fields from the student whose AdmissionNo is studId.
    ''' If no row matches, Rows(0) throws and the caller's Catch reports it, leaving the boxes
    ''' already cleared.
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)

        strQry = "SELECT DISTINCT Students.AdmissionNo, Students.AdmissionNoActual, Students.Name,Divisions.Description As DivisionDescription,Divisions.DivisionID,Courses.Description As CoursesDescription" & vbCrLf & _
                 "FROM(Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) LEFT JOIN Divisions ON Students.DivisionID = Divisions.DivisionID WHERE AdmissionNo= " & studId

        dtTemp = New DataTable
        dtTemp = getDataTable(strQry, conSchool, Nothing)
        uTxtClear(txtAdmNo, txtStudName, txtCourse, txtDivision)
        ' The internal AdmissionNo is kept for the queries, while the box shows AdmissionNoActual;
        ' the two can differ.
        strAdmisssionId = dtTemp.Rows(0)("AdmissionNo")
        txtStudName.Text = dtTemp.Rows(0)("Name")
        txtCourse.Text = dtTemp.Rows(0)("CoursesDescription")
        txtAdmNo.Text = dtTemp.Rows(0)("AdmissionNoActual")
        ' A NULL description means the LEFT JOIN found no division; both the box and strDivisionId
        ' become empty, which makes isValidDelete refuse the delete.
        If IsDBNull(dtTemp.Rows(0)("DivisionDescription")) = False Then
            txtDivision.Text = dtTemp.Rows(0)("DivisionDescription")
            strDivisionId = dtTemp.Rows(0)("DivisionID")
        Else
            txtDivision.Text = ""
            strDivisionId = ""
        End If

    End Sub

    ''' <summary>
    ''' The checks run in order and the first failure wins: no student loaded, then nothing to
    ''' delete, then no division. The existence check runs before the division check, so it queries
    ''' with whatever strAdmisssionId holds once a student is shown.
    ''' </summary>
    Private Function isValidDelete() As Boolean

        If txtAdmNo.Text = "" Then
            uMsgE(CStr("Select Student"))
            uTxtClear(txtAdmNo, txtStudName, txtCourse, txtDivision)
            txtAdmNo.Focus()
            isValidDelete = False
        ElseIf isExistInMarkEntries() = False Then
            uMsgE("No data to delete.")
            txtAdmNo.Focus()
            isValidDelete = False
        ElseIf txtDivision.Text = "" Then
            uMsgE(CStr("Deletion is not possible without Division "))
            btnPopupStudent.Focus()
            isValidDelete = False
        Else
            isValidDelete = True
        End If

    End Function

    ''' <summary>
    ''' Checks six groups of tables in turn and returns True at the first group holding rows for
    ''' strAdmisssionId; the order is course final assessments, periodic assessments, trial remarks,
    ''' attendance, subject options, then trial marks. It runs outside any transaction.
    ''' </summary>
    Private Function isExistInMarkEntries() As Boolean
        Dim strQry As String
        ' Local declarations shadow the form-level strQry and cmd, so this check leaves them
        ' unchanged.
        Dim cmd As New OleDbCommand

        strQry = "SELECT 1 " & vbCrLf & _
                 "    FROM (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId" & vbCrLf & _
                 "    WHERE (((USACourseFinalOverAll.AdmissionNo)=" & strAdmisssionId & "))"

        cmd.Connection = conSchool
        cmd.CommandText = strQry

        ' ExecuteScalar returns Nothing when no row matches, and Nothing = 1 is False, so an empty
        ' result moves on to the next table group.
        If cmd.ExecuteScalar = 1 Then
            isExistInMarkEntries = True
        Else

            strQry = "Select 1" & vbCrLf & _
                     "    FROM USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId" & vbCrLf & _
                     "    WHERE (((USAPeriodicAssessmentFinalMark.AdmissionNo)=" & strAdmisssionId & "))"

            cmd.CommandText = strQry

            If cmd.ExecuteScalar = 1 Then
                isExistInMarkEntries = True
            Else
                strQry = "SELECT 1" & vbCrLf & _
                         "    From USATrialRemarksEntry INNER Join USATrialRemarksEntryDet On USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId" & vbCrLf & _
                         "    Where (((USATrialRemarksEntry.AdmissionNo) = " & strAdmisssionId & "))"

                cmd.CommandText = strQry

                If cmd.ExecuteScalar = 1 Then
                    isExistInMarkEntries = True
                Else
                    strQry = "SELECT 1" & vbCrLf & _
                            "    FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId" & vbCrLf & _
                            "    WHERE (((USAAttendanceDet.AdmissionNo)=" & strAdmisssionId & "))"
                    cmd.CommandText = strQry

                    If cmd.ExecuteScalar = 1 Then
                        isExistInMarkEntries = True
                    Else
                        strQry = " SELECT 1" & vbCrLf & _
                                 "    FROM USAStudentOptions" & vbCrLf & _
                                 "    WHERE (((USAStudentOptions.AdmissionNo)=" & strAdmisssionId & "))"
                        cmd.CommandText = strQry

                        If cmd.ExecuteScalar = 1 Then
                            isExistInMarkEntries = True
                        Else
                            strQry = "SELECT 1" & vbCrLf & _
                                     "    FROM (USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId" & vbCrLf & _
                                     "    WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & strAdmisssionId & "))"

                            cmd.CommandText = strQry

                            If cmd.ExecuteScalar = 1 Then
                                isExistInMarkEntries = True
                            Else
                                isExistInMarkEntries = False
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Removes the student's rows child-first, so that no detail row is left pointing at a deleted
    ''' parent. For header rows that other students may share (periodic finals, attendance masters,
    ''' trial entries), ids are gathered before the student's details go; each header is deleted
    ''' only when no other student's rows remain under it. Every command runs on tranObj, so the
    ''' caller can roll back the whole set.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)

        Dim cmdCommand As OleDbCommand = New OleDbCommand
        Dim dtTemp As New DataTable
        Dim dtSub As New DataTable
        Dim dtAttId As New DataTable
        Dim strQry As String
        Dim strQryTrial As String
        Dim strTrialEntId As String
        Dim strAttId As String
        Dim strFinalId As String
        Dim strSubQry As String

        ' The three course-final deletes go assessment, then term, then overall; each later
        ' statement still needs its parent rows for the join that finds the student's rows.
        strQry = "DELETE USACourseFinalAssessment.*" & vbCrLf & _
                 "FROM (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId" & vbCrLf & _
                 "WHERE (((USACourseFinalOverAll.AdmissionNo)=" & strAdmisssionId & "))"

        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()

        strQry = "DELETE USACourseFinalTerm.*" & vbCrLf & _
                 "FROM USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId" & vbCrLf & _
                 "WHERE (((USACourseFinalOverAll.AdmissionNo)=" & strAdmisssionId & "))"

        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()


        strQry = "DELETE  USACourseFinalOverAll.*" & vbCrLf & _
                 "FROM USACourseFinalOverAll" & vbCrLf & _
                 "WHERE (((USACourseFinalOverAll.AdmissionNo)=" & strAdmisssionId & "))"

        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()


        ' The PAFinalIds are read before the mark rows are deleted, because afterwards this join
        ' can no longer find which finals the student belonged to.
        strSubQry = "Select DISTINCT USAPeriodicAssessmentFinal.PAFinalId" & vbCrLf & _
                    "FROM USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId" & vbCrLf & _
                    "WHERE (((USAPeriodicAssessmentFinalMark.AdmissionNo)=" & strAdmisssionId & "))"

        dtTemp = getDataTable(strSubQry, conSchool, tranObj)

        If dtTemp.Rows.Count > 0 Then
            ' Detail marks first, then the student's mark rows, then possibly the shared final
            ' headers in the loop below.
            strQry = "DELETE USAPeriodicAssessmentFinalMarkDet.*" & vbCrLf & _
                     "FROM USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId" & vbCrLf & _
                     "WHERE (((USAPeriodicAssessmentFinalMark.AdmissionNo)=" & strAdmisssionId & "))"

            cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
            cmdCommand.ExecuteNonQuery()

            strQry = "DELETE USAPeriodicAssessmentFinalMark.*" & vbCrLf & _
                     "FROM USAPeriodicAssessmentFinal INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId" & vbCrLf & _
                     "WHERE (((USAPeriodicAssessmentFinalMark.AdmissionNo)=" & strAdmisssionId & "))"

            cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
            cmdCommand.ExecuteNonQuery()

            For intI As Integer = 0 To dtTemp.Rows.Count - 1
                strFinalId = dtTemp.Rows(intI)("PAFinalId")

                ' Counts only other students' mark rows that still have detail rows under this
                ' final. ExecuteScalar yields Nothing when there are none, and Nothing = 0 is True
                ' in VB, so the header is then deleted.
                strQry = "SELECT DISTINCT 1 FROM (USAPeriodicAssessmentFinal INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId" & vbCrLf & _
                         "WHERE (((USAPeriodicAssessmentFinal.PAFinalId)=" & strFinalId & ")AND ((USAPeriodicAssessmentFinalMark.AdmissionNo)<>" & strAdmisssionId & "))"

                cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)

                If cmdCommand.ExecuteScalar = 0 Then
                    strQry = "Delete USAPeriodicAssessmentFinal.* From USAPeriodicAssessmentFinal
                                Where (((USAPeriodicAssessmentFinal.PAFinalId) = " & strFinalId & "))"

                    cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
                    cmdCommand.ExecuteNonQuery()

                End If

            Next

        End If

        strQry = " DELETE USATrialRemarksEntryDet.*" & vbCrLf & _
                 "From USATrialRemarksEntry INNER Join USATrialRemarksEntryDet On USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId" & vbCrLf & _
                 "Where (((USATrialRemarksEntry.AdmissionNo) = " & strAdmisssionId & "))"

        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()

        strQry = " DELETE USATrialRemarksEntry.*" & vbCrLf & _
                 "FROM USATrialRemarksEntry" & vbCrLf & _
                 "WHERE (((USATrialRemarksEntry.AdmissionNo)=" & strAdmisssionId & "))"

        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()

        ' The attendance masters are collected before the student's detail rows are removed, for
        ' the same reason as the periodic finals.
        strSubQry = "SELECT DISTINCT USAAttendanceMaster.AttendanceId" & vbCrLf & _
                    "FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId" & vbCrLf & _
                    "WHERE (((USAAttendanceDet.AdmissionNo)=" & strAdmisssionId & "))"

        dtTemp = New DataTable
        dtTemp = getDataTable(strSubQry, conSchool, tranObj)

        If dtTemp.Rows.Count > 0 Then

            strQry = " DELETE USAAttendanceDet.* FROM USAAttendanceDet WHERE (((USAAttendanceDet.AdmissionNo)=" & strAdmisssionId & "))"

            cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
            cmdCommand.ExecuteNonQuery()
            For intI As Integer = 0 To dtTemp.Rows.Count - 1

                strAttId = dtTemp.Rows(intI)("AttendanceId")
                ' If no other student has a detail row under this master, the master is deleted;
                ' for example, a master whose only detail row belonged to this student is removed
                ' along with it.
                strQry = "SELECT DISTINCT 1 FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId
                            WHERE (((USAAttendanceDet.AttendanceId)= " & strAttId & ") AND ((USAAttendanceDet.AdmissionNo)<>" & strAdmisssionId & "))"

                cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)

                If cmdCommand.ExecuteScalar = 0 Then
                    strQry = "DELETE USAAttendanceMaster.* FROM USAAttendanceMaster
WHERE (((USAAttendanceMaster.AttendanceId) = " & strAttId & "))"

                    cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
                    cmdCommand.ExecuteNonQuery()

                End If

            Next
        End If

        ' The trial entries the student took part in are gathered first. The inner join with
        ' USATrialEntryBy means only entries that have an entry-by row are collected, and only
        ' those are checked in the loop below.
        strSubQry = "SELECT DISTINCT USATrialMarkEntryDet.TrialEntryId" & vbCrLf & _
                    "FROM (USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId" & vbCrLf & _
                    "WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & strAdmisssionId & "))"

        dtTemp = getDataTable(strSubQry, conSchool, tranObj)

        ' Criteria marks, then tool marks, then the student's trial detail rows, innermost first,
        ' following the ToolEntryDetId and TrialEntryDetId links.
        strQry = "DELETE USACriteriaMarkEntryDet.*" & vbCrLf & _
                 "           FROM USATrialMarkEntry INNER JOIN (USATrialMarkEntryDet INNER JOIN (USAToolMarkEntryDet INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" & vbCrLf & _
                 "WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & strAdmisssionId & "))"

        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()

        strQry = "DELETE USAToolMarkEntryDet.*" & vbCrLf & _
                 "FROM USATrialMarkEntryDet INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId" & vbCrLf & _
                 "WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & strAdmisssionId & "))"

        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()

        strQry = "DELETE USATrialMarkEntryDet.*" & vbCrLf & _
                 "FROM USATrialMarkEntryDet" & vbCrLf & _
                 "WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & strAdmisssionId & "))"

        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()

        ' For each gathered trial entry, the subject rows found for the loaded division decide
        ' which entry-by rows and which entry header can go; if none are found, nothing more is
        ' deleted for that entry.
        For intI As Integer = 0 To dtTemp.Rows.Count - 1
            ' strDivisionId is joined in unquoted; isValidDelete rejects a blank division box,
            ' which normally keeps this id from being empty here.
            dtSub = getDataTable("SELECT DISTINCT USATrialMarkEntry.CourseSubjectId, USASubjectMaster.SubjectStatus, USATrialEntryBy.SubjectId AS TrialSubjectId, USACourseSubject.SubjectId" & vbCrLf & _
                                      "FROM (USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN USATrialMarkEntry ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId" & vbCrLf & _
                                      "WHERE (((USATrialEntryBy.DivisionId)=" & strDivisionId & ") AND ((USATrialEntryBy.TrialEntryId)=" & dtTemp.Rows(intI)("TrialEntryId") & "))", conSchool, tranObj)

            If dtSub.Rows.Count > 0 Then
                For intcnt As Integer = 0 To dtSub.Rows.Count - 1
                    ' Status "T" rows are skipped completely, so their entry-by rows and entry
                    ' header stay. "N" rows and every other status each get their own test below.
                    If dtSub.Rows(intcnt)("SubjectStatus") <> "T" Then
                        If dtSub.Rows(intcnt)("SubjectStatus") = "N" Then
                            ' For status "N", the division's entry-by rows for this entry are
                            ' removed when no other student of the same division still has detail
                            ' rows in it.
                            strQry = "Select 1" & vbCrLf & _
                                     "FROM USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo" & vbCrLf & _
                                     "WHERE (((USATrialMarkEntryDet.TrialEntryId)= " & dtTemp.Rows(intI)("TrialEntryId") & ") AND ((USATrialMarkEntryDet.AdmissionNo)<>" & strAdmisssionId & " ) AND ((Students.DivisionID)=" & strDivisionId & ")) "

                            cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)

                            If cmdCommand.ExecuteScalar = 0 Then

                                strQry = "DELETE USATrialEntryBy.*" & vbCrLf & _
                                         "FROM USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId" & vbCrLf & _
                                         "WHERE ((USATrialEntryBy.TrialEntryId)=" & dtTemp.Rows(intI)("TrialEntryId") & ") AND ((USATrialEntryBy.DivisionId)=" & strDivisionId & ")"

                                cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
                                cmdCommand.ExecuteNonQuery()
                            End If
                        Else
                            ' For other statuses, the test counts only other students in the
                            ' division who hold an option for the entry-by subject and whose
                            ' course subject matches. Only the entry-by row for that one subject
                            ' is deleted.
                            strQry = "SELECT 1 " & vbCrLf & _
                                     "                          FROM(USACourseSubject INNER JOIN USATrialMarkEntry On USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) INNER JOIN (USATrialMarkEntryDet INNER JOIN (USAStudentOptions INNER JOIN Students On USAStudentOptions.AdmissionNo = Students.AdmissionNo) On USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" & vbCrLf & _
                                     "                        WHERE (((USATrialMarkEntryDet.AdmissionNo)<>" & strAdmisssionId & ") AND ((USATrialMarkEntryDet.TrialEntryId)= " & dtTemp.Rows(intI)("TrialEntryId") & ") AND ((Students.DivisionID)=" & strDivisionId & ") AND ((USAStudentOptions.SubjectId)=" & dtSub.Rows(intcnt)("TrialSubjectId") & ")AND ((USACourseSubject.SubjectId)=" & dtSub.Rows(intcnt)("SubjectId") & "))"
                            cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)

                            If cmdCommand.ExecuteScalar = 0 Then
                                strQry = "DELETE USATrialEntryBy.*" & vbCrLf & _
                                         "FROM USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId" & vbCrLf & _
                                         "WHERE ((USATrialEntryBy.TrialEntryId)=" & dtTemp.Rows(intI)("TrialEntryId") & ") AND ((USATrialEntryBy.DivisionId)=" & strDivisionId & ") AND ((USATrialEntryBy.SubjectId)=" & dtSub.Rows(intcnt)("TrialSubjectId") & ")"

                                cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
                                cmdCommand.ExecuteNonQuery()
                            End If

                        End If

                        ' Runs for every non-"T" subject row after the entry-by step. The join
                        ' through USATrialEntryBy means entry-by rows deleted just above no longer
                        ' count. The header goes when no other student's detail rows remain for
                        ' this entry and course subject.
                        strQry = " Select 1" & vbCrLf & _
                                 "                    FROM (USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" & vbCrLf & _
                                 "                    WHERE (((USATrialEntryBy.TrialEntryId)=" & dtTemp.Rows(intI)("TrialEntryId") & ")AND ((USATrialMarkEntryDet.AdmissionNo)<>" & strAdmisssionId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & dtSub.Rows(intcnt)("CourseSubjectId") & "))"

                        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)

                        If cmdCommand.ExecuteScalar = 0 Then
                            strQry = "Delete USATrialMarkEntry.*" & vbCrLf & _
                                     "From USATrialMarkEntry Where (((USATrialMarkEntry.TrialEntryId)= " & dtTemp.Rows(intI)("TrialEntryId") & "))"

                            cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
                            cmdCommand.ExecuteNonQuery()

                        End If

                    End If
                Next

            End If

        Next

        ' Subject options are removed last. The option test above only counts other students, so
        ' it does not rely on this student's options.
        strQry = " DELETE USAStudentOptions.*" & vbCrLf & _
                 "FROM USAStudentOptions" & vbCrLf & _
                 "WHERE (((USAStudentOptions.AdmissionNo)=" & strAdmisssionId & "))"
        cmdCommand = New OleDbCommand(strQry, conSchool, tranObj)
        cmdCommand.ExecuteNonQuery()


    End Sub

    ''' <summary>
    ''' Any error during setup is passed to errorTrap and the cursor is reset, so the form still
    ''' opens.
    ''' </summary>
    Private Sub frmDeleteStudentFromRALLEREL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            init()
            txtAdmNo.Focus()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' After the modal picker closes, a return id other than -1 loads that student. A failed load
    ''' is caught here, and the boxes may be left cleared.
    ''' </summary>
    Private Sub btnPopupStudent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopupStudent.Click
        Try
            selectStudent()
            If gSelectReturnId <> -1 Then
                loadStudents(gSelectReturnId)
                txtAdmNo.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Validation and confirmation come before the transaction starts, so a rejected or cancelled
    ''' delete never opens one.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim trnObj As OleDbTransaction = Nothing
        ' Records whether trnObj is live, so the Catch block rolls back only a transaction that
        ' was actually begun.
        Dim tranOpen As Boolean = False
        Dim strTransact As String
        Try
            If isValidDelete() = True Then
                If uMsgBoxDelete(cnstFormCaption, "Student Details From RALLEREL") = True Then
                    Me.Cursor = Cursors.WaitCursor

                    ' The transaction is taken from the shared conSchool connection, which must
                    ' already be open; every command in delete is bound to trnObj.
                    trnObj = conSchool.BeginTransaction()
                    tranOpen = True
                    delete(trnObj)

                    ' The commit happens only when delete has run every statement without an
                    ' exception; a failure part way through goes to the Catch, which undoes the
                    ' earlier deletes.
                    trnObj.Commit()
                    uMsgI("Deleted Successfully")
                    tranOpen = False


                    refreshForm()
                    txtAdmNo.Focus()
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ' Any exception rolls back every statement delete has already run, so the student's
            ' records are left as they were before the click.
            If tranOpen = True Then trnObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the displayed student. The key fields keep their old values until the next student is
    ''' loaded.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
            txtAdmNo.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
