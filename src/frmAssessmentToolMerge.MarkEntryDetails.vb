' Recomputes and saves trial-level mark totals and per-tool mark rows for a list of students, all
' inside a caller-supplied OleDb transaction. saveTrialMarkEntryDet adds each student's entered
' mark to the non-null marks already stored for the other tools of the same division, term,
' subject, assessment and trial. It turns that total into a rounded percentage and grade, and
' updates or inserts the student's USATrialMarkEntryDet row. saveToolMarkEntryDet looks that
' detail row up per student, so it needs the row to exist, and writes a USAToolMarkEntryDet row
' for each tool configured for the selected trial. Both methods filter on the form's combo
' selections and subjectIds, and setProgressBar reports progress through IncstudCnt and
' TotalStudCount.
Imports System.Data.OleDb
Partial Public Class frmAssessmentToolMerge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dt needs AdmissionNo, Mark, Attendance, MarkInPer and GradeId columns. Each row's Mark,
    ''' MarkInPer and GradeId are overwritten in place with the combined result, so the caller's
    ''' table ends up holding what was saved. trialEntId is the trial entry key that every detail
    ''' row is filed under.
    ''' </summary>
    Private Sub saveTrialMarkEntryDet(ByVal tranObj As OleDbTransaction,
                                      ByVal dt As DataTable, ByVal trialEntId As Long)
        Dim hshTable As Hashtable
        Dim dtTrialMarkEntryDet As DataTable
        Dim dtTrialMarkEntry As DataTable
        Dim rowGrade As DataRow()

        ' Each iteration builds a fresh Hashtable, so the update and insert paths never inherit
        ' keys from the previous student.
        For i = 0 To dt.Rows.Count - 1
            hshTable = New Hashtable
            dtTrialMarkEntryDet = New DataTable
            dtTrialMarkEntry = New DataTable
            Dim grDt As New DataTable
            Dim gradeSystem As New DataTable
            Dim checkMark As Double = 0
            Dim checkPerMark As Double = 0

            ' Grade bands and the trial's maximum mark are reread for every student within the
            ' same transaction. Only grDt's first row is used, and only for MaxMark.
            gradeSystem = getGrade(tranObj)

            grDt = CType(getToCourseSubjectTrialId(tranObj), DataTable)

            ' ToolId <> cboTool leaves out the tool being entered now, and Mark Is Not Null skips
            ' tools with no score. Only scored sibling tools for this student, division, term,
            ' subject, assessment and trial contribute to the total.
            dtTrialMarkEntry = getDataTable("SELECT DISTINCT USAToolMarkEntryDet.Mark, USATrialEntryBy.DivisionId, USATrialMarkEntry.TermId, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId, USAToolMaster.ToolName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId
                        FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN (USACourseSubjectTrialTool INNER JOIN (((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON (USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) AND (USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId)) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                        WHERE (((USAToolMarkEntryDet.Mark) Is Not Null) AND ((USATrialEntryBy.DivisionId)=" & cboDivison.SelectedValue & ") AND " &
                        "((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & subjectIds & ") AND " &
                        "((USATrialMarkEntryDet.AdmissionNo)=" & dt.Rows(i).Item("AdmissionNo") & ") AND ((USACourseSubjectTrialTool.ToolId)<>" & cboTool.SelectedValue & ") AND " &
                        "((USACourseSubjectAssessment.AssessmentId)=" & cboAssessPromo.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))", conSchool, tranObj)


            ' A blank entered mark counts as 0, so a student with only sibling-tool marks still
            ' gets a total.
            If IsDBNull(dt.Rows(i).Item("Mark")) = False Then
                checkMark = dt.Rows(i).Item("Mark")
            Else
                checkMark = 0
            End If

            ' Example: an entered mark of 12 with sibling tools scored 8 and 5 gives checkMark 25.
            ' With MaxMark 50 the percentage is 50 before ourRound, and the grade is the first
            ' band whose MinPercentage to MaxPercentage range includes it.
            If dtTrialMarkEntry.Rows.Count > 0 Then
                For k = 0 To dtTrialMarkEntry.Rows.Count - 1
                    checkMark = checkMark + dtTrialMarkEntry.Rows(k).Item("Mark")
                Next

                ' The total replaces the entered mark in dt, so the value saved below is the sum
                ' across tools rather than the single tool's score.
                dt.Rows(i).Item("Mark") = checkMark
                ' A zero total, for example no entered mark and all sibling marks zero, skips
                ' grading and clears MarkInPer and GradeId instead of looking up a band.
                If checkMark = 0 Then
                    checkPerMark = 0
                    dt.Rows(i).Item("MarkInPer") = ""
                    dt.Rows(i).Item("GradeId") = ""
                Else
                    ' The percentage is taken against the MaxMark of grDt's first row, which is
                    ' the same for every student in the loop.
                    checkPerMark = (checkMark / grDt.Rows(0).Item("MaxMark")) * 100
                    checkPerMark = ourRound(checkPerMark)
                    dt.Rows(i).Item("MarkInPer") = checkPerMark
                    ' The filter uses the rounded percentage, so the bands must cover every
                    ' reachable value. rowGrade(0) is read without checking how many rows matched,
                    ' and a percentage outside all bands throws IndexOutOfRangeException.
                    rowGrade = gradeSystem.Select(("MinPercentage<=" & checkPerMark & " And MaxPercentage>=" & checkPerMark))
                    dt.Rows(i).Item("GradeId") = rowGrade(0).Item("GradeId")
                End If
            Else
                ' With no scored sibling tools, the entered mark alone is the total, and it is
                ' graded by the same rules as the branch above.
                If checkMark = 0 Then
                    dt.Rows(i).Item("Mark") = checkMark
                    checkPerMark = 0
                    dt.Rows(i).Item("MarkInPer") = ""
                    dt.Rows(i).Item("GradeId") = ""
                Else
                    dt.Rows(i).Item("Mark") = checkMark
                    checkPerMark = (checkMark / grDt.Rows(0).Item("MaxMark")) * 100
                    checkPerMark = ourRound(checkPerMark)
                    dt.Rows(i).Item("MarkInPer") = checkPerMark
                    rowGrade = gradeSystem.Select(("MinPercentage<=" & checkPerMark & " And MaxPercentage>=" & checkPerMark))
                    dt.Rows(i).Item("GradeId") = rowGrade(0).Item("GradeId")
                End If
            End If

            ' Looks for an existing detail row under this trial entry and admission number, and
            ' that result alone decides between update and insert.
            dtTrialMarkEntryDet = getDataTable("SELECT Distinct USATrialMarkEntryDet.TrialEntryDetId, USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntryDet.AdmissionNo
                        FROM (USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                        WHERE (((USATrialMarkEntryDet.TrialEntryId)=" & trialEntId & ") AND ((USATrialMarkEntryDet.AdmissionNo)=" & dt.Rows(i).Item("AdmissionNo") & "))", conSchool, tranObj)


            If dtTrialMarkEntryDet.Rows.Count > 0 Then
                ' Do Update
                hshTable.Add("TrialEntryId", trialEntId)
                hshTable.Add("AdmissionNo", dt.Rows(i).Item("AdmissionNo"))
                ' An absent student ("A") is saved with a null Mark. MarkInPer and GradeId still
                ' carry whatever was computed from the total.
                If dt.Rows(i).Item("Attendance") = "A" Then
                    hshTable.Add("Mark", DBNull.Value)
                Else
                    hshTable.Add("Mark", dt.Rows(i).Item("Mark"))
                End If
                hshTable.Add("MarkInPer", dt.Rows(i).Item("MarkInPer"))
                hshTable.Add("GradeId", dt.Rows(i).Item("GradeId"))
                hshTable.Add("Attendance", strSQL(dt.Rows(i).Item("Attendance")))
                hshTable.Add("Description", DBNull.Value)
                ' The update targets the first matching TrialEntryDetId found above.
                saveRecords("USATrialMarkEntryDet", hshTable, "TrialEntryDetId=" & dtTrialMarkEntryDet.Rows(0).Item("TrialEntryDetId"), conSchool, tranObj)
            Else
                'do insert
                hshTable.Add("TrialEntryId", trialEntId)
                hshTable.Add("AdmissionNo", dt.Rows(i).Item("AdmissionNo"))
                If dt.Rows(i).Item("Attendance") = "A" Then
                    hshTable.Add("Mark", DBNull.Value)
                Else
                    hshTable.Add("Mark", dt.Rows(i).Item("Mark"))
                End If
                hshTable.Add("MarkInPer", dt.Rows(i).Item("MarkInPer"))
                hshTable.Add("GradeId", dt.Rows(i).Item("GradeId"))
                hshTable.Add("Attendance", strSQL(dt.Rows(i).Item("Attendance")))
                hshTable.Add("Description", DBNull.Value)
                ' The insert path supplies its own key from getNewId, read in the same
                ' transaction, and passes an empty filter to saveRecords.
                hshTable.Add("TrialEntryDetId", getNewId("TrialEntryDetId", "USATrialMarkEntryDet", conSchool, tranObj))
                saveRecords("USATrialMarkEntryDet", hshTable, "", conSchool, tranObj)

            End If

        Next i
        ' The counter advances once per call, not once per student row, so progress is measured in
        ' calls of this method against TotalStudCount.
        IncstudCnt += 1
        setProgressBar(TotalStudCount, IncstudCnt)
    End Sub

    ''' <summary>
    ''' dt needs AdmissionNo, CourseSubjectTrialToolId and T_Mark columns. For each student, one
    ''' tool row is written or updated for every tool returned for the selected trial, assessment
    ''' and subject. CourseSubjetTrialId locates the student's trial detail row.
    ''' </summary>
    Private Sub saveToolMarkEntryDet(ByVal tranObj As OleDbTransaction,
                                           ByVal dt As DataTable, ByVal CourseSubjetTrialId As Long)

        For i = 0 To dt.Rows.Count - 1
            Dim hash As New Hashtable
            Dim trialEntDetId As Integer = 0
            Dim ToolEntDetId As Integer = 0
            Dim TrialEntryDetDt As New DataTable
            Dim tooldt As New DataTable
            Dim ChkToolEntry As New DataTable
            Dim checkToolMark As New DataTable
            Dim CourseSubTrlId As Long = 0

            CourseSubTrlId = CourseSubjetTrialId

            ' tooldt depends only on the combo selections and subjectIds, so it is the same for
            ' every student. It lists each configured tool with its CourseSubjectTrialToolId.
            tooldt = getDataTable("SELECT USAToolMaster.ToolId, USAToolMaster.ToolName, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.AssessmentId, USATrialMaster.TrialName, USACourseSubjectAssessment.CourseSubjectId
                        FROM USATrialMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN (USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                        WHERE (((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessPromo.SelectedValue & ") AND ((USACourseSubjectAssessment.CourseSubjectId)=" & subjectIds & "))", conSchool, tranObj)

            ' Takes the first TrialEntryDetId for this course-subject trial and admission number.
            ' With no such row, Rows(0) throws, so the student's USATrialMarkEntryDet row, such as
            ' the one saveTrialMarkEntryDet writes, must already exist.
            trialEntDetId = getDataTable("SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER " &
                                                  "Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " &
                                                  " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & CourseSubTrlId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & dt.Rows(i).Item("AdmissionNo") & " )) ", conSchool, tranObj).Rows(0).Item(0)

            ' Example: with tools A, B and C configured and B selected in cboTool, B gets T_Mark
            ' from dt. A and C each get their stored non-null mark if one exists, and otherwise a
            ' row with a null Mark.
            For j = 0 To tooldt.Rows.Count - 1
                If cboTool.SelectedValue = tooldt.Rows(j).Item("ToolId") Then
                    hash.Clear()
                    hash.Add("TrialEntryDetId", trialEntDetId)
                    ' The selected tool's key is taken from dt's row, while the existence check
                    ' below matches on tooldt's CourseSubjectTrialToolId.
                    hash.Add("CourseSubjectTrialToolId", dt.Rows(i).Item("CourseSubjectTrialToolId"))
                    hash.Add("Mark", dt.Rows(i).Item("T_Mark"))
                    hash.Add("MarkInPer", DBNull.Value)
                    hash.Add("GradeId", DBNull.Value)
                    hash.Add("Description", DBNull.Value)
                    ChkToolEntry = getDataTable("SELECT  USAToolMarkEntryDet.ToolEntryDetId
                    From USAToolMarkEntryDet
                    Where (((USAToolMarkEntryDet.TrialEntryDetId) = " & trialEntDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) = " & tooldt.Rows(j).Item("CourseSubjectTrialToolId") & "))", conSchool, tranObj)

                    ' Updates the existing tool row for this detail row and tool, or inserts one
                    ' with a new ToolEntryDetId from getNewId. The branches below repeat the same
                    ' pattern.
                    If ChkToolEntry.Rows.Count > 0 Then
                        ToolEntDetId = ChkToolEntry.Rows(0).Item(0)
                        saveRecords("USAToolMarkEntryDet", hash, "ToolEntryDetId= " & ToolEntDetId, conSchool, tranObj)
                    Else
                        hash.Add("ToolEntryDetId", getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj))
                        saveRecords("USAToolMarkEntryDet", hash, "", conSchool, tranObj)
                    End If
                Else
                    'Checked marked tool with mark
                    checkToolMark = getDataTable("SELECT DISTINCT USAToolMarkEntryDet.Mark, USATrialEntryBy.DivisionId, USATrialMarkEntry.TermId, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId, USAToolMaster.ToolName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USAToolMarkEntryDet.CourseSubjectTrialToolId
                        FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN (USACourseSubjectTrialTool INNER JOIN (((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON (USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) AND (USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId)) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                        WHERE (((USAToolMarkEntryDet.Mark) Is Not Null) AND ((USATrialEntryBy.DivisionId)=" & cboDivison.SelectedValue & ") AND " &
                        "((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & subjectIds & ") AND " &
                        "((USATrialMarkEntryDet.AdmissionNo)=" & dt.Rows(i).Item("AdmissionNo") & ") AND ((USACourseSubjectTrialTool.ToolId)=" & tooldt.Rows(j).Item("ToolId") & ") AND " &
                        "((USACourseSubjectAssessment.AssessmentId)=" & cboAssessPromo.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))", conSchool, tranObj)

                    ' For a tool other than the selected one, the query just above finds stored
                    ' non-null marks for this student and tool under the same division, term,
                    ' subject, assessment and trial. It does not filter by detail row, and the
                    ' first mark found is copied onto this student's current detail row.
                    If checkToolMark.Rows.Count > 0 Then
                        hash.Clear()
                        hash.Add("TrialEntryDetId", trialEntDetId)
                        ' The key comes from the found mark's row, while the existence check below
                        ' uses tooldt's key for this tool.
                        hash.Add("CourseSubjectTrialToolId", checkToolMark.Rows(0).Item("CourseSubjectTrialToolId"))
                        hash.Add("Mark", checkToolMark.Rows(0).Item("Mark"))
                        hash.Add("MarkInPer", DBNull.Value)
                        hash.Add("GradeId", DBNull.Value)
                        hash.Add("Description", DBNull.Value)
                        ChkToolEntry = getDataTable("SELECT USAToolMarkEntryDet.ToolEntryDetId
                    From USAToolMarkEntryDet
                    Where (((USAToolMarkEntryDet.TrialEntryDetId) = " & trialEntDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) = " & tooldt.Rows(j).Item("CourseSubjectTrialToolId") & "))", conSchool, tranObj)
                        If ChkToolEntry.Rows.Count > 0 Then
                            ToolEntDetId = ChkToolEntry.Rows(0).Item(0)
                            saveRecords("USAToolMarkEntryDet", hash, "ToolEntryDetId= " & ToolEntDetId, conSchool, tranObj)
                        Else
                            hash.Add("ToolEntryDetId", getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj))
                            saveRecords("USAToolMarkEntryDet", hash, "", conSchool, tranObj)
                        End If
                    Else
                        ' A tool with no stored mark still gets a row with a null Mark, so every
                        ' configured tool is present under the student's detail row.
                        hash.Clear()
                        hash.Add("TrialEntryDetId", trialEntDetId)
                        hash.Add("CourseSubjectTrialToolId", tooldt.Rows(j).Item("CourseSubjectTrialToolId"))
                        hash.Add("Mark", DBNull.Value)
                        hash.Add("MarkInPer", DBNull.Value)
                        hash.Add("GradeId", DBNull.Value)
                        hash.Add("Description", DBNull.Value)
                        ChkToolEntry = getDataTable("SELECT USAToolMarkEntryDet.ToolEntryDetId
                    From USAToolMarkEntryDet
                    Where (((USAToolMarkEntryDet.TrialEntryDetId) = " & trialEntDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) = " & tooldt.Rows(j).Item("CourseSubjectTrialToolId") & "))", conSchool, tranObj)
                        If ChkToolEntry.Rows.Count > 0 Then
                            ToolEntDetId = ChkToolEntry.Rows(0).Item(0)
                            saveRecords("USAToolMarkEntryDet", hash, "ToolEntryDetId= " & ToolEntDetId, conSchool, tranObj)
                        Else
                            hash.Add("ToolEntryDetId", getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj))
                            saveRecords("USAToolMarkEntryDet", hash, "", conSchool, tranObj)
                        End If
                    End If

                End If
            Next j
        Next i


    End Sub
    ''' <summary>
    ''' curTot / totCnt is floating division, so 3 of 12 gives 25 and the label shows "25%". A zero
    ''' totCnt gives an infinite or undefined value, and converting that to Decimal throws
    ''' OverflowException.
    ''' </summary>
    Private Sub setProgressBar(ByVal totCnt As Long, ByVal curTot As Long)
        Dim per As Decimal
        per = (curTot / totCnt) * 100
        per = ourRound(per)
        ' ProgressBar.Value throws ArgumentOutOfRangeException outside the bar's Minimum to
        ' Maximum range. With a 0 to 100 range, curTot must not exceed totCnt.
        ProgressBar1.Value = Convert.ToInt32(per)
        LaPbPer.Text = ourRound(per) & "%"
    End Sub
End Class
