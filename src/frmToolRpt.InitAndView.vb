' Builds the data for a tool-wise marks report and sets up the form that shows it. init runs the
' form setup steps in a fixed order. viewReport first turns the subject choice into
' cboSubject.Tag, then joins the student list for the chosen course, division and part to the tool
' and trial marks for the chosen term, trial, assessment and subject, and stores the result in
' dtView. If any mark entry exists for that division, trial, term, assessment and part, it sets
' the grade type, the mark and percentage flags and the header strings, then saves the settings.
' Otherwise it clears the grid and tells the user.
Imports Microsoft.Reporting.WinForms

Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

#Region "Init"
    ''' <summary>
    ''' Title and icon are set first, then the form is refreshed, and only then are the extra
    ''' columns added.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
        dtSMSColAdd()
        dsColAdd()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
    End Sub
#End Region

    Private Sub getSubjectId()
        ' Tag is cleared first so a subject list from an earlier selection is not carried over.
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then ' All Subject selected

            ' Index 0 is skipped, so only the real subject rows add their Ids.
            For k As Integer = 1 To cboSubject.Items.Count - 1

                ' The first Id is written with no comma and later ones are appended with a leading
                ' comma, so items with Ids 4, 7 and 9 give "4,7,9".
                If k = 1 Then

                    Dim drv As DataRowView = cboSubject.Items(k)

                    cboSubject.Tag = drv("Id").ToString

                Else

                    Dim drv As DataRowView = cboSubject.Items(k)
                    cboSubject.Tag += "," + drv("Id").ToString

                End If
            Next

        ElseIf cboSubject.SelectedValue = -9998 Then 'For > All Custom Courses selected

            ' -9998 is the sentinel for all custom courses, so the stored customCourseId list is
            ' used instead of the combo items.
            cboSubject.Tag = customCourseId

        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub

    Private Sub viewReport()
        Dim myReportDataSource As New ReportDataSource
        Dim permArr(50) As String
        Dim AvgMarkArr As New List(Of Double)
        Dim myArrStrengthIncludedSubCount As New List(Of Integer)
        ' " AND 1=1" is a no-op condition, so the query text stays valid when no subject filter
        ' replaces it.
        Dim STRfilter As String = " AND 1=1"

        ' Per-run flags and tables are reset before each build; StrAdmissionNo goes back to "YES"
        ' later only if chkAdmission is checked.
        StrAdmissionNo = "NO"
        entryMethod = ""
        getSubjectId()
        dtCoursesubjectId.Clear()
        hashTable.Clear()
        ShowHeaders = False

        ' This character replaces the tool mark, percentage and grade, and their trial-level
        ' versions, for any row whose Attendance is "A".
        Dim absentChar As String = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        If cboSubject.SelectedValue <> -9999 Then ' All Subject
            STRfilter = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        End If
        Dim strsqltt1, strsqltt, strsql3 As String

        ' Q1 lists every tool of each matching trial with its tool and trial max marks. Q2 holds
        ' each student's tool and trial marks for the division. The LEFT JOIN keeps tools that
        ' have no marks, and null marks become empty strings so they can share a text column with
        ' the absent character.
        strsqltt = "SELECT * FROM ( " _
& "SELECT USACourseSubjectTrial.CourseSubjectTrialId,CourseSubjectTrialToolId,USAToolMaster.ToolName,USAToolMaster.ToolId, USASubjectMaster.ShortName,USASubjectMaster.SubjectName," _
& "USACourseSubject.SlOrder , USACourseSubjectTrialTool.MaxMark,USACourseSubjectTrial.MaxMark as TMaxMark, USACourseSubject.CourseSubjectId as CourseSubjectId1, USACourseSubjectAssessment.AssessmentId,ToolOrder" _
& " FROM USAToolMaster INNER JOIN ((USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " _
& " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial " _
& " ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " _
& " INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " _
& " WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue _
            & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue _
            & STRfilter _
            & " AND USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue _
            & " AND USACoursePart.PartId=" & cboPart.SelectedValue _
            & " AND USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " ) AS Q1 LEFT JOIN" _
            & " (SELECT Students.Name, Students.AdmissionNo, Students.ClassNo,CourseSubjectTrialToolId, USATrialMarkEntry.TrialEntryId, Students.AdmissionNoActual," _
            & "  Students.GName, USATrialMarkEntryDet.GradeId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId," _
            & "IIf([Attendance]=""A""," _
            & strSQL(absentChar) _
            & "," _
            & " CSTR(IIF (ISNULL(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark))) as Mark , IIf([Attendance]=""A""," _
            & strSQL(absentChar) _
            & ",[USAToolMarkEntryDet.MarkInPer]) AS MarkInPer," _
            & " IIf([Attendance]=""A""," _
            & strSQL(absentChar) _
            & ",[USAGradeMaster.GradeName]) AS GradeName," _
& "IIf([Attendance]=""A""," _
            & strSQL(absentChar) _
    & "," _
      & " CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark))) as TMark , IIf([Attendance]=""A""," _
      & strSQL(absentChar) _
      & ",[USATrialMarkEntryDet.MarkInPer]) AS TMarkInPer," _
      & " IIf([Attendance]=""A""," _
      & strSQL(absentChar) _
& ",[USAGradeMaster_1.GradeName]) AS TGradeName" _
            & " FROM (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet LEFT JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAGradeMaster RIGHT JOIN " _
            & " USAToolMarkEntryDet ON USAGradeMaster.GradeId = USAToolMarkEntryDet.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId " _
            & " = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USATrialMarkEntryDet.GradeId = USAGradeMaster_1.GradeId" _
            & " WHERE Students.DivisionID=" _
            & CboDivison.SelectedValue _
            & " ) AS Q2 ON Q1.CourseSubjectTrialToolId = Q2.CourseSubjectTrialToolId" _
            & " ORDER BY Q2.ClassNo, Q2.Name"


        ' This gives the division's student roster for the course, with the part's EntryMethod
        ' attached to each student row.
        strsql3 = "SELECT Students.AdmissionNo, Students.ClassNo, Students.Name,Students.AdmissionNoActual, USACoursePart.EntryMethod FROM (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId" _
            & vbCrLf & "WHERE (((Courses.CourseID)=" _
            & cboCourse.SelectedValue _
            & ") AND ((Students.DivisionID)=" _
            & CboDivison.SelectedValue _
            & ") AND ((USACoursePart.PartId)=" _
            & cboPart.SelectedValue _
            & "))"

        ' The roster is the left side, so every student appears even with no marks, and their P2
        ' columns are then null. Rows are sorted by class number, then name.
        strsqltt1 = "SELECT P1.AdmissionNo As AdmissionNo, P1.ClassNo As ClassNo, P1.Name As Name, P1.AdmissionNoActual As AdmissionNoActual,P1.EntryMethod As EntryMethod,P2.* FROM ( " + strsql3 + ")P1 LEFT JOIN (" + strsqltt + ") P2 ON P1.AdmissionNo=P2.AdmissionNo ORDER BY P1.ClassNo, P1.Name"
        dtView = getDataTable(strsqltt1, conSchool, Nothing) ' Based on the query, it will take the students list and then join with the stored queries
        Dim dtExist As New DataTable
        ' The report is only filled if at least one tool-level mark entry exists for this
        ' division, trial, term, assessment and part.
        If getDataTable("SELECT DISTINCT USATrialMarkEntry.CourseSubjectId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.TermId, USACourseSubjectAssessment.AssessmentId, USACoursePart.PartId" _
                    & vbCrLf & "                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" _
                    & vbCrLf & "                    WHERE (((USATrialEntryBy.DivisionId)=" & CboDivison.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & "))", conSchool, Nothing).Rows.Count > 0 Then ' Check for the data exists
            If dtView.Rows.Count > 0 Then
                Dim sqlEntryMatric As String = "SELECT GradeTypeId FROM USACoursePart WHERE PartId=" & cboPart.SelectedValue & "AND CourseID = " & cboCourse.SelectedValue

                Dim dtEntryMatric As New DataTable
                ' gradeTypeId stays -1 when no USACoursePart row matches the part and course.
                gradeTypeId = -1
                dtEntryMatric = getDataTable(sqlEntryMatric, conSchool, Nothing)
                If dtEntryMatric.Rows.Count > 0 Then
                    gradeTypeId = dtEntryMatric.Rows(0).Item("GradeTypeId")
                End If

                ' For the two part constants, percentages are turned off and the part's entry
                ' method decides between marks and grades. Every other part shows percentages.
                If cboPart.SelectedValue = gcnstPart2Id Or cboPart.SelectedValue = gcnstPart3Id Then

                    strPer = "NO"
                    Dim dtMarkMarkinPer As New DataTable
                    ' This takes the distinct EntryMethod values and drops nulls, and the first
                    ' one left is used. For example, distinct values {"M", null} reduce to "M", so
                    ' strMark becomes "YES".
                    dtMarkMarkinPer = dtView.DefaultView.ToTable(True, "EntryMethod")

                    Dim dv1 As DataView = dtMarkMarkinPer.DefaultView
                    dv1.RowFilter = "EntryMethod Is Not NULL"
                    dtMarkMarkinPer = dv1.ToTable

                    entryMethod = dtMarkMarkinPer.Rows(0).Item("EntryMethod")

                    If dtMarkMarkinPer.Rows(0).Item("EntryMethod") = "M" Then
                        strMark = "YES"
                    Else
                        strMark = "NO"
                    End If

                    Dim dtMaxGradePoint As New DataTable
                    ' The aggregate returns the highest grade point for the part's grade type,
                    ' which is stored in maxGradePoint.
                    dtMaxGradePoint = getDataTable("Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId, conSchool, Nothing)

                    If dtMaxGradePoint.Rows.Count > 0 Then
                        maxGradePoint = dtMaxGradePoint.Rows(0).Item(0)
                    End If

                Else
                    strPer = "YES"
                End If

                ' These header strings join the selected captions with fixed runs of spaces to
                ' place the Term and Part labels.
                Me.StrTrail = cboTrial.Text + "         " + "Term : " + cboTerm.Text
                Me.StrDivision = CboDivison.Text + "          " + "Part : " + cboPart.Text
                Me.StrAssessement = cboAssessment.Text
                If chkAdmission.Checked = True Then Me.StrAdmissionNo = "YES"

                ' Settings are saved only when the report has both matching entries and student
                ' rows.
                saveForm_Settings()
            End If
        Else
            ' With no matching entries, the grid is rebuilt and dtView is emptied, so no rows from
            ' an earlier report are left on screen.
            ShowHeaders = False
            initGrid()
            dtView.Clear()
            uMsgE("No Data For Specified Condition")

        End If
    End Sub

End Class
