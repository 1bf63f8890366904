' Builds the student-wise data behind the missing mark entry report, at three levels: trial, tool
' and criteria. Each count method starts from the course, part, assessment, term and trial chosen
' in the combo boxes, adds filters from form state such as the admission number, division and the
' selected trial, tool or criteria id, runs the query on the school connection, and stores the
' result in its own form-level table as well as returning it. OptionSubjectData then sorts such a
' table and, when user data is loaded, adds to each row the users, user ids and staff names who
' hold rights over that subject and division.
Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Working table that OptionSubjectData sorts, enriches and returns; it is replaced on each
    ''' call.
    ''' </summary>
    Dim dtOptionFinal As DataTable
    ''' <summary>
    ''' Set to "YES" once OptionSubjectData has added the user columns to the result.
    ''' </summary>
    Dim UserShown As String

    ''' <summary>
    ''' Returns criteria-level rows: one distinct row per student, subject, trial, tool and criteria
    ''' combination that has a criteria mark entry under the selected course, part, assessment, term
    ''' and trial.
    ''' </summary>
    Private Function getStudWiseCriteriaCount()
        ' Both condition strings start as an always-true clause so that later filters can be
        ' appended with a leading AND, whether or not any filter applies.
        Dim QryCondn As String = " AND 1=1"
        Dim QryCondnn As String = " AND 1=1"
        ' The rows are cleared before the query, but the field is then replaced by the new table
        ' that getDataTable returns.
        dtCriteriaCount.Clear()

        ' -9999 is the "all subjects" value of the subject combo; any other value limits the query
        ' to that course subject.
        If cboSubject.SelectedValue <> -9999L Then
            QryCondn = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        End If
        ' The per-student filter is added only when an admission number is set and Value is 1;
        ' otherwise every student of the course is included and no division filter is added.
        If admnNo > 0 And Value = 1 Then
            ' The most specific selected id wins: criteria first, then tool, then trial. A row
            ' passes if it has a criteria mark or grade, or the student is marked 'A' in the trial
            ' attendance.
            If criteriaCourseSubTrTlCrid > 0 And Value = 1 Then
                QryCondn += " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL OR ((USATrialMarkEntryDet.Attendance)='A')) AND USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId = " & criteriaCourseSubTrTlCrid & "AND Students.AdmissionNo = " & admnNo
            ElseIf criteriaCourseSubTrTlid > 0 And Value = 1 Then
                QryCondn += " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL OR ((USATrialMarkEntryDet.Attendance)='A')) AND USACourseSubjectTrialTool.CourseSubjectTrialToolId = " & criteriaCourseSubTrTlid & "AND Students.AdmissionNo = " & admnNo
            ElseIf criteriaCourseSubTrid > 0 And Value = 1 Then
                QryCondn += " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL OR ((USATrialMarkEntryDet.Attendance)='A')) AND USACourseSubjectTrial.CourseSubjectTrialId = " & criteriaCourseSubTrid & "AND Students.AdmissionNo = " & admnNo
            End If
            ' The division is matched on both Students and Divisions. It goes into the condition
            ' that follows the course filter, while the subject and entry conditions go at the end
            ' of the WHERE clause.
            If divId > 0 Then
                QryCondnn += " and Students.DivisionID= " & divId & " and Divisions.DivisionID= " & divId
            End If

        End If

        ' The joins run from course and division to the student's trial mark entry detail, then
        ' through tool and criteria mark entry details. Tool and criteria masters are
        ' outer-joined, so a trial with no tools still keeps its course subject columns. DISTINCT
        ' removes repeats that the joins produce.
        Dim getCriteriaData As String = "SELECT DISTINCT Courses.CourseID ,courses.Description ,Divisions.DivisionID,Divisions.Description,
        USACoursePart.CoursePartId,Students.ClassNo,Students.AdmissionNo,students.Name,USASubjectMaster.SubjectId,USASubjectMaster.SubjectName,
        USACourseSubject.CourseSubjectId,USACourseSubjectAssessment.CourseSubjectAssessmentId,USACourseSubjectTrial.TrialId ,
        USACourseSubjectTrial.CourseSubjectTrialId,USAToolMaster.ToolName,
        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId 
         FROM ((USATrialMaster INNER JOIN (USAToolMaster RIGHT JOIN 
        (USASubjectMaster INNER JOIN (((((((Courses INNER JOIN Divisions ON 
        (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID))
        INNER JOIN (Students INNER JOIN USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) 
        ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) 
        INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN
        USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN 
        USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
        INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId)
        ON (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) 
        LEFT JOIN (USACourseSubjectTrialTool LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId)
        ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) 
        ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON
        USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) 
        ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USAToolMarkEntryDet ON 
        USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) INNER JOIN 
        USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId
        where Students.CourseID= " & cboCourse.SelectedValue & QryCondnn &
         " and USACoursePart.PartId= " & cboPart.SelectedValue &
         " and 
         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue &
         " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
         " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & QryCondn

        ' The result replaces dtCriteriaCount and is also returned to the caller.
        dtCriteriaCount = getDataTable(getCriteriaData, conSchool, Nothing)
        Return dtCriteriaCount
    End Function

    ''' <summary>
    ''' Returns tool-level rows. An inner query of trial entry rows per student is wrapped as
    ''' ToolCount and joined to the tool mark entry details on both tool id and trial entry detail
    ''' id, so only tools with an entry for that student's trial entry remain.
    ''' </summary>
    Private Function getStudWiseToolCount()
        Dim QryCondn As String = " AND 1=1"
        Dim QryCondnn As String = " AND 1=1"
        dtToolCount.Clear()
        If cboSubject.SelectedValue <> -9999L Then
            QryCondn = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        End If
        Dim data As String
        ' data holds the outer WHERE condition: a tool mark or grade must be present, plus the
        ' selected tool id, or else the selected trial id, and the admission number. The tool id
        ' is checked before the trial id.
        If admnNo > 0 And Value = 1 Then
            If criteriaCourseSubTrTlid > 0 And Value = 1 Then
                data = " ( USAToolMarkEntryDet.Mark IS NOT NULL OR USAToolMarkEntryDet.GradeId IS NOT NULL ) AND  ((ToolCount.CourseSubjectTrialToolId)=" & criteriaCourseSubTrTlid & ") AND ((ToolCount.AdmissionNo)= " & admnNo & ") "
            ElseIf criteriaCourseSubTrid > 0 And Value = 1 Then
                data = " (USAToolMarkEntryDet.Mark IS NOT NULL OR USAToolMarkEntryDet.GradeId IS NOT NULL) AND ((ToolCount.CourseSubjectTrialId)=" & criteriaCourseSubTrid & ") AND ((ToolCount.AdmissionNo)= " & admnNo & ") "
            End If
            If divId > 0 Then
                QryCondnn += " and Students.DivisionID= " & divId & " and Divisions.DivisionID= " & divId
            End If

        End If

        ' Unlike the criteria query, this one also returns Attendance and TrialEntryDetId.
        ' TrialEntryDetId is the key the outer query uses to join back to the tool mark entry
        ' details.
        Dim getTrialData As String = "SELECT DISTINCT Courses.CourseID ,courses.Description ,Divisions.DivisionID,Divisions.Description,
        USACoursePart.CoursePartId,Students.ClassNo,students.AdmissionNo,students.Name,USASubjectMaster.SubjectId,USASubjectMaster.SubjectName,
        USACourseSubject.CourseSubjectId,USACourseSubjectAssessment.CourseSubjectAssessmentId,
        USACourseSubjectTrial.CourseSubjectTrialId,USAToolMaster.ToolName,
        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId ,USATrialMarkEntryDet.Attendance,USATrialMarkEntryDet.TrialEntryDetId
        FROM (USAToolMaster RIGHT JOIN (USASubjectMaster INNER JOIN ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) LEFT JOIN (USACourseSubjectTrialTool LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) INNER JOIN (Divisions INNER JOIN (Courses INNER JOIN (Students INNER JOIN USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
        where Students.CourseID= " & cboCourse.SelectedValue & QryCondnn &
         " and USACoursePart.PartId= " & cboPart.SelectedValue &
         " and 
         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue &
         " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
         " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & QryCondn
        ' The outer query keeps only ToolCount's columns. The conditions in data refer to
        ' ToolCount and USAToolMarkEntryDet, so they apply after the join.
        Dim getToolVal As String =
        "SELECT ToolCount.*
FROM (" & getTrialData & ") AS ToolCount INNER JOIN USAToolMarkEntryDet ON (ToolCount.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) AND (ToolCount.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId)
WHERE (" & data & ");"
        ' The result replaces dtToolCount and is also returned to the caller.
        dtToolCount = getDataTable(getToolVal, conSchool, Nothing)
        Return dtToolCount
    End Function

    ''' <summary>
    ''' Returns trial-level rows with one row per student trial mark entry detail, without DISTINCT.
    ''' The entry conditions vary with the admission number, the trial id and Value.
    ''' </summary>
    Private Function getStudWiseTrialCount()
        Dim QryCondn As String = " AND 1=1"
        Dim QryCondnn As String = " AND 1=1"
        dtTrialCount.Clear()
        If cboSubject.SelectedValue <> -9999L Then
            ' When a subject is chosen, the filter uses the course subject trial id held in
            ' subjectTrId, not the combo's own value as the other two methods do.
            QryCondn = " AND USATrialMarkEntry.CourseSubjectTrialId=" & subjectTrId
        End If
        ' Unlike the other two methods, the division filter here applies whether or not an
        ' admission number is set.
        If divId > 0 Then
            QryCondnn += " and Students.DivisionID= " & divId & " and Divisions.DivisionID= " & divId
        End If
        ' For one student with a selected trial, a mark, a grade or an 'A' attendance counts as an
        ' entry. If the trial id is 0, nothing extra is added.
        If admnNo > 0 And Value = 1 Then
            If criteriaCourseSubTrid > 0 And Value = 1 Then
                QryCondn += " AND (USATrialMarkEntryDet.Mark IS NOT NULL OR USATrialMarkEntryDet.GradeId IS NOT NULL OR USATrialMarkEntryDet.Attendance = 'A') AND USATrialMarkEntry.CourseSubjectTrialId = " & criteriaCourseSubTrid & "AND USATrialMarkEntryDet.AdmissionNo = " & admnNo
            End If
        ElseIf (criteriaCourseSubTrid > 0 And Value = 1) Then
            ' Without an admission number, Value 1 with a trial id limits the query to that trial
            ' and requires a mark or grade. Absence alone does not count here.
            QryCondn += " AND (USATrialMarkEntryDet.Mark IS NOT NULL OR USATrialMarkEntryDet.GradeId IS NOT NULL) AND USATrialMarkEntry.CourseSubjectTrialId = " & criteriaCourseSubTrid
        End If
        ' With no trial id and Value 0, only the mark-or-grade condition is applied, across every
        ' trial row that matches the combo filters.
        If criteriaCourseSubTrid = 0 And Value = 0 Then
            QryCondn += " AND (USATrialMarkEntryDet.Mark IS NOT NULL OR USATrialMarkEntryDet.GradeId IS NOT NULL) "
        End If
        ' Tool and criteria tables are outer-joined, so a trial with no tools or criteria still
        ' yields rows. Those rows have null tool and criteria columns.
        Dim getTrialData As String = "SELECT Courses.CourseID ,courses.Description ,Divisions.DivisionID,Divisions.Description,
        USACoursePart.CoursePartId,Students.ClassNo,students.AdmissionNo,students.Name,USASubjectMaster.SubjectId,USASubjectMaster.SubjectName,
        USACourseSubject.CourseSubjectId,USACourseSubjectAssessment.CourseSubjectAssessmentId,USACourseSubjectTrial.TrialId ,
        USACourseSubjectTrial.CourseSubjectTrialId,USAToolMaster.ToolName,Students.AdmissionNo,
        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId
        FROM (USATrialMaster INNER JOIN ((USAToolMaster RIGHT JOIN
        (USASubjectMaster INNER JOIN ((((USACoursePart INNER JOIN USACourseSubject 
        ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN 
        USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)
        INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId)
        ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
        LEFT JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) 
        ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId)
        INNER JOIN (Divisions INNER JOIN (Courses INNER JOIN (USATrialMarkEntryDet INNER JOIN Students 
        ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON 
        (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON
        USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId)
        LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId)
        ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId
        WHERE Students.CourseID = " & cboCourse.SelectedValue & QryCondnn & QryCondn & " AND USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
        ' The result replaces dtTrialCount and is also returned to the caller.
        dtTrialCount = getDataTable(getTrialData, conSchool, Nothing)

        Return dtTrialCount
    End Function
    ''' <summary>
    ''' Takes a report table that has ClassNo, Name, ToolId, SubjectStatus, CourseSubjectId,
    ''' AdmissionNo, DivisionId, SubjectName and SubjectId columns. It returns a copy sorted by
    ''' class number and then name. When both the input and dtUserFinal have rows, the copy also
    ''' gets UserName, UserId and StaffName columns.
    ''' </summary>
    Private Function OptionSubjectData(ByVal dtOptionSubjectData As DataTable)
        Dim dtStudData, dtOptions, gridData As New DataTable
        ' Copy alone sets both the schema and the rows; the Clone result is replaced at once.
        dtOptionFinal = dtOptionSubjectData.Clone()
        dtOptionFinal = dtOptionSubjectData.Copy()

        ' Sorting goes through a DataView, and ToTable makes a new table in ClassNo, Name order,
        ' so later row indexes follow that order.
        Dim view As New DataView(dtOptionFinal)
        view.Sort = "ClassNo,Name"
        dtOptionFinal = view.ToTable

        ' With no rows or no loaded users, the sorted copy is returned without user columns.
        If dtOptionFinal.Rows.Count > 0 AndAlso dtUserFinal.Rows.Count > 0 Then
            gridData = dtOptionFinal.Clone()
            gridData = dtOptionFinal.Copy()
            ' dtOptionFinal is emptied of rows and columns here. If a user filter later matches
            ' nothing, this empty, column-less table is what gets returned.
            dtOptionFinal.Clear()
            UserShown = "YES"
            ' These columns are added untyped, so they hold text. UserId can therefore hold a
            ' comma-joined list.
            gridData.Columns.Add("UserName")
            gridData.Columns.Add("UserId")
            gridData.Columns.Add("StaffName")
            dtOptionFinal.Columns.Clear()
            Dim userStr As String = ""
            Dim userName As String = ""
            Dim staffName As String = ""
            Dim userId As String = ""
            Dim dtUser, dtUserName, dtDistUser, dtStaffName As New DataTable
            ' Each row is processed on its own: the USAUserPower filter is built, then matched
            ' users are collected.
            For i As Integer = 0 To gridData.Rows.Count - 1
                userStr = ""
                ' A row with a tool limits users to rights granted on that tool. A null ToolId
                ' leaves the tool unrestricted.
                If Not IsDBNull(gridData.Rows(i)("ToolId")) Then
                    userStr += "AND ((USAUserPower.ToolId)=" & gridData.Rows(i)("ToolId") & ")"
                End If
                ' For an optional subject ("O"), the student's chosen option is read from
                ' USAStudentOptions. The rights filter then uses that subject, and the row's
                ' subject name and id are replaced by the chosen option's.
                If gridData.Rows(i)("SubjectStatus").ToString() = "O" Then
                    dtUserName = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus
                                                        FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                                        WHERE (USAStudentOptions.CourseSubjectId = " & gridData.Rows(i)("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & gridData.Rows(i)("AdmissionNo") & ")", conSchool, Nothing)
                    If dtUserName.Rows.Count > 0 Then
                        userStr += "AND ((USAUserPower.SubjectId) In (" & dtUserName.Rows(0)("SubjectId") & "))"
                        gridData.Rows(i)("SubjectName") = dtUserName.Rows(0)("SubjectName")
                        gridData.Rows(i)("SubjectId") = dtUserName.Rows(0)("SubjectId")
                    End If
                End If

                ' Rights are matched on the row's course subject and division, plus any tool or
                ' option subject condition built above.
                dtUser = getDataTable("SELECT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                                        FROM USAUserPower
                                        WHERE ((USAUserPower.CourseSubjectId)=" & gridData.Rows(i)("CourseSubjectId") & ") AND ((USAUserPower.DivisionId)=" & gridData.Rows(i)("DivisionId") & ") " & userStr & "", conSchool, Nothing)
                ' With no matching rights, the row's UserName, UserId and StaffName stay empty.
                If dtUser.Rows.Count > 0 Then
                    ' Distinct user ids, so a user with several matching rights rows is listed
                    ' once.
                    dtDistUser = dtUser.DefaultView.ToTable(True, "UserId")
                    For k As Integer = 0 To dtDistUser.Rows.Count - 1
                        Dim dtFiltre() As DataRow
                        ' Only users found in dtUserFinal are named; other ids are skipped for
                        ' names.
                        dtFiltre = dtUserFinal.Select("UserId=" & dtDistUser.Rows(k)("UserId"))
                        If dtFiltre.Length > 0 Then
                            Dim dt1 As New DataTable
                            dt1 = dtFiltre.CopyToDataTable()
                            ' The first user starts the lists and later users are appended. For
                            ' example, users 5 and 7 named A and B give UserId "5, 7" and UserName
                            ' "A, B". Staff names are joined with a comma without a space.
                            If (k = 0) Then
                                userName = dt1.Rows(0)("Name")
                                userId = dtDistUser.Rows(k)("UserId").ToString()
                                dtStaffName = getDataTable("SELECT  StaffRegister.StaffID, StaffRegister.Name
                                                    FROM StaffRegister RIGHT JOIN Users ON StaffRegister.UserID = Users.UserID
                                                    WHERE (((Users.UserID)=" & dtDistUser.Rows(k)("UserId") & "))", conReg, Nothing)
                                ' A staff name is taken only when the user links to a
                                ' StaffRegister row with a non-empty name.
                                If dtStaffName.Rows.Count > 0 AndAlso uNullStr(dtStaffName.Rows(0)("Name")) <> "" Then
                                    staffName = dtStaffName.Rows(0)("Name")
                                End If
                            Else
                                userName = userName & ", " & dt1.Rows(0)("Name")
                                userId = userId + ", " + dtDistUser.Rows(k)("UserId").ToString()
                                dtStaffName = getDataTable("SELECT  StaffRegister.StaffID, StaffRegister.Name
                                                    FROM StaffRegister RIGHT JOIN Users ON StaffRegister.UserID = Users.UserID
                                                    WHERE (((Users.UserID)=" & dtDistUser.Rows(k)("UserId") & "))", conReg, Nothing)
                                If dtStaffName.Rows.Count > 0 AndAlso uNullStr(dtStaffName.Rows(0)("Name")) <> "" Then
                                    staffName = staffName & "," & dtStaffName.Rows(0)("Name")
                                End If
                            End If

                        End If
                        ' This is rewritten on every pass, so after the loop the row holds the
                        ' full list.
                        gridData.Rows(i)("UserId") = userId
                    Next k
                    ' Names are written once per row after all distinct users are processed.
                    gridData.Rows(i)("UserName") = userName
                    gridData.Rows(i)("StaffName") = staffName
                    ' Names and the tool/subject filter are reset for the next row, but userId is
                    ' not. Each row's first found user assigns it afresh.
                    staffName = ""
                    userName = ""
                    userStr = ""
                End If

            Next i
            ' -9999 means "all users". Any other value keeps only rows whose UserId text equals
            ' the selected id as a whole.
            If cboUser.SelectedValue <> -9999L Then
                Dim dtrUser() As DataRow
                ' If no row matches, dtOptionFinal remains the emptied, column-less table.
                dtrUser = gridData.Select("UserId =" & cboUser.SelectedValue)
                If dtrUser.Length > 0 Then
                    dtOptionFinal = dtrUser.CopyToDataTable()
                End If
            Else
                dtOptionFinal = gridData.Clone
                dtOptionFinal = gridData.Copy()
            End If
        End If
        ' Returns either the sorted input or the user-enriched and possibly user-filtered rows.
        ' The same table is also kept in dtOptionFinal.
        Return dtOptionFinal
    End Function

End Class
