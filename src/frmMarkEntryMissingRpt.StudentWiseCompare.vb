' Builds student-wise row lists for one course, part, assessment, term and trial chosen in the
' combo boxes, with optional subject and division filters. Query methods load one row per active
' student for each trial, tool and criteria slot. Compare methods then keep or drop each row
' depending on which of a chain of count lookups return rows. The compare methods pass data to the
' count helpers through shared form fields rather than parameters: they set admnNo, divId and the
' trial, tool and criteria ids, call a helper, then read the row count of dtTrialCount,
' dtToolCount or dtCriteriaCount. Every compare or copy method rebuilds dtFinal1 as an empty copy
' of its source table and imports the kept rows into it, and Value is set to 1 when each of them
' starts.
Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Result table shared by every compare and copy method. Each one replaces it with a
    ''' schema-only Clone of its own source before importing rows, so its contents belong to
    ''' whichever method ran last.
    ''' </summary>
    Dim dtFinal1 As DataTable


    ''' <summary>
    ''' Loads one row per active student of the chosen course for each tool and criteria slot of the
    ''' chosen part, assessment, term and trial. It stores the rows in dtToolMarkEntryNtDn and
    ''' returns that same table.
    ''' </summary>
    Private Function getMrkEntryNtDnStudWiseTools()
        Dim strQuery As String
        ' The placeholders let the optional filters be spliced into the WHERE text
        ' unconditionally. A combo value of -9999 means no filter, and the placeholder then stays
        ' as it is.
        Dim subQuery As String = " AND 1=1"
        Dim subQuery1 As String = " AND 1=1"
        ' This query filters the subject on CourseSubjectId from cboSubject. The trial query and
        ' getSubStudWiseDetails filter on subjectTrId instead.
        If (cboSubject.SelectedValue <> -9999) Then
            subQuery = " AND USACourseSubject.CourseSubjectId=" & CLng(cboSubject.SelectedValue)
        End If
        If (cboDivision.SelectedValue <> -9999) Then
            ' If division 7 is picked, subQuery1 holds the placeholder followed by a test of
            ' Students.DivisionID against 7. If the value is -9999, subQuery1 is just the
            ' placeholder.
            subQuery1 = subQuery1 & "AND ((Students.DivisionID)=" & CLng(cboDivision.SelectedValue) & ")"
        End If
        ' The LEFT JOINs to USACourseSubjectTrialTool and USACourseSubjectToolCriteria keep trials
        ' that have no tools and tools that have no criteria. Such rows get DBNull in
        ' CourseSubjectTrialToolId or CourseSubjectToolCriteriaId, and the compare methods branch
        ' on exactly those nulls. CLng turns each combo value into a whole number before it goes
        ' into the text, so a non-numeric selection raises a conversion error before any query
        ' runs. OptionSubjectID is a constant blank column.
        strQuery = "SELECT Courses.CourseID, Courses.Description, " & vbCrLf &
                   "        Divisions.DivisionID,Divisions.SlOrder as DivOrder, Divisions.Description as division, USACoursePart.CoursePartId, " & vbCrLf &
                   "        Students.ClassNo, Students.AdmissionNo, Students.Name, USASubjectMaster.SubjectId,
        USASubjectMaster.SubjectName, USACourseSubject.CourseSubjectId, 
        USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.CourseSubjectTrialId,
        USATrialMaster.TrialName , USATrialMaster.TrialId , USAToolMaster.ToolName, 
        USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder ,USACourseSubjectTrialTool.ToolId, USASubjectMaster.SubjectStatus,' ' AS OptionSubjectID
        FROM USATrialMaster INNER JOIN (USAToolMaster RIGHT JOIN (USASubjectMaster INNER JOIN ((((((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseId = USACoursePart.CourseId) AND (Divisions.DivisionId = Students.DivisionId)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN (USACourseSubjectTrialTool LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
        where Students.CourseID= " & CLng(cboCourse.SelectedValue) & subQuery1 & " and USACoursePart.PartId= " & CLng(cboPart.SelectedValue) & " and 
         USACourseSubjectAssessment.AssessmentId = " & CLng(cboAssessment.SelectedValue) & " And USACourseSubjectTrial.TermId=" & CLng(cboTerm.SelectedValue) &
          " And USACourseSubjectTrial.TrialId = " & CLng(cboTrial.SelectedValue) & subQuery & " AND Students.TerminationStatus=False "

        ' The table is kept in the form-level dtToolMarkEntryNtDn as well as returned, because
        ' compareStudWiseToolDts reads that field directly.
        dtToolMarkEntryNtDn = getDataTable(strQuery, conSchool, Nothing)

        Return dtToolMarkEntryNtDn
    End Function

    ''' <summary>
    ''' Uses the same joins and filters as the tool query, with three differences: the columns are
    ''' in a different order, there is no OptionSubjectID column, and the subject filter is on the
    ''' trial id in subjectTrId.
    ''' </summary>
    Private Function getMrkEntryNtDnStudWiseTrials()
        Dim strQuery As String
        Dim subQuery As String = " AND 1=1"
        Dim subQuery1 As String = " AND 1=1"
        If (cboSubject.SelectedValue <> -9999) Then
            ' subjectTrId must already hold the trial id for the chosen subject. It is only read
            ' here.
            subQuery = " AND USACourseSubjectTrial.CourseSubjectTrialId=" & CLng(subjectTrId)
        End If
        If (cboDivision.SelectedValue <> -9999) Then
            subQuery1 = subQuery1 & "AND ((Students.DivisionID)=" & CLng(cboDivision.SelectedValue) & ")"
        End If
        strQuery = "SELECT Courses.CourseID ,courses.Description ,Divisions.DivisionID,Divisions.Description as division,Divisions.SlOrder as DivOrder,
        USACoursePart.CoursePartId,Students.ClassNo,students.AdmissionNo,students.Name,USASubjectMaster.SubjectId,USASubjectMaster.SubjectName,
        USACourseSubject.CourseSubjectId,USACourseSubjectAssessment.CourseSubjectAssessmentId,
        USACourseSubjectTrial.CourseSubjectTrialId,USATrialMaster.TrialName ,USATrialMaster.TrialId , USACourseSubjectTrialTool.ToolId, USAToolMaster.ToolName,
        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId ,USASubjectMaster.SubjectStatus,
        USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder 
        FROM USATrialMaster INNER JOIN (USAToolMaster RIGHT JOIN (USASubjectMaster INNER JOIN ((((((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseId = USACoursePart.CourseId) AND (Divisions.DivisionId = Students.DivisionId)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN (USACourseSubjectTrialTool LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
        where Students.CourseID= " & CLng(cboCourse.SelectedValue) & subQuery1 & " and USACoursePart.PartId= " & CLng(cboPart.SelectedValue) & " and 
         USACourseSubjectAssessment.AssessmentId = " & CLng(cboAssessment.SelectedValue) & " And USACourseSubjectTrial.TermId=" & CLng(cboTerm.SelectedValue) &
          " And USACourseSubjectTrial.TrialId = " & CLng(cboTrial.SelectedValue) & subQuery & " AND Students.TerminationStatus=FALSE "

        ' The result is kept in dtTrialMarkEntryNtDn, which compareStudWiseTrialDts reads without
        ' taking a parameter.
        dtTrialMarkEntryNtDn = getDataTable(strQuery, conSchool, Nothing)

        Return dtTrialMarkEntryNtDn
    End Function

    ''' <summary>
    ''' Walks dtCriteriaMarkEntryNtDn and decides for each row whether to copy it into dtFinal1.
    ''' There are three branches, chosen by which of the tool and criteria ids are DBNull. A row
    ''' that has a criteria id but no tool id matches no branch and is skipped.
    ''' </summary>
    Private Function compareStudWiseCriteriaDts()
        ' Clone copies only the columns, so dtFinal1 starts empty but accepts ImportRow of rows
        ' from the source table.
        dtFinal1 = dtCriteriaMarkEntryNtDn.Clone
        Value = 1
        For i As Integer = 0 To dtCriteriaMarkEntryNtDn.Rows.Count - 1
            admnNo = dtCriteriaMarkEntryNtDn.Rows(i)("AdmissionNo")
            ' Trial-only row. The tool and criteria ids are not set in this branch, so it relies
            ' on the reset to 0 at the bottom of the loop. The row is kept only when the trial
            ' lookup returns no rows.
            If IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) = True And IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectToolCriteriaId")) = True Then
                divId = dtCriteriaMarkEntryNtDn.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")
                getStudWiseTrialCount()
                If dtTrialCount.Rows.Count = 0 Then
                    drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                    dtFinal1.ImportRow(drFinalMarkEntryCriteria)
                End If
            ElseIf IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) = False And IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectToolCriteriaId")) = True Then
                divId = dtCriteriaMarkEntryNtDn.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")
                criteriaCourseSubTrTlid = dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")
                getStudWiseToolCount()
                If dtToolCount.Rows.Count = 0 Then
                    criteriaCourseSubTrTlid = 0
                    getStudWiseToolCount()
                    If dtToolCount.Rows.Count = 0 Then
                        getStudWiseTrialCount()
                        If dtTrialCount.Rows.Count = 0 Then
                            drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                            dtFinal1.ImportRow(drFinalMarkEntryCriteria)
                        End If
                    Else
                        drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                        dtFinal1.ImportRow(drFinalMarkEntryCriteria)
                    End If
                End If
            ElseIf IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) = False And IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectToolCriteriaId")) = False Then
                divId = dtCriteriaMarkEntryNtDn.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")
                criteriaCourseSubTrTlid = dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")
                criteriaCourseSubTrTlCrid = dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectToolCriteriaId")
                getStudWiseCriteriaCount()
                If dtCriteriaCount.Rows.Count = 0 Then
                    criteriaCourseSubTrTlCrid = 0
                    getStudWiseCriteriaCount()
                    If dtCriteriaCount.Rows.Count = 0 Then
                        criteriaCourseSubTrTlid = 0
                        getStudWiseCriteriaCount()
                        If dtCriteriaCount.Rows.Count = 0 Then
                            ' Restores the row's own tool id, which the previous step cleared,
                            ' before the tool-level lookups begin. The criteria id stays 0.
                            criteriaCourseSubTrTlid = dtCriteriaMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")
                            getStudWiseToolCount()
                            If dtToolCount.Rows.Count = 0 Then
                                criteriaCourseSubTrTlid = 0
                                getStudWiseToolCount()
                                If dtToolCount.Rows.Count = 0 Then
                                    getStudWiseTrialCount()
                                    If dtTrialCount.Rows.Count = 0 Then
                                        drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                                        dtFinal1.ImportRow(drFinalMarkEntryCriteria)
                                    End If
                                Else
                                    drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                                    dtFinal1.ImportRow(drFinalMarkEntryCriteria)
                                End If
                            End If
                        Else
                            drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                            dtFinal1.ImportRow(drFinalMarkEntryCriteria)
                        End If
                    Else
                        drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                        dtFinal1.ImportRow(drFinalMarkEntryCriteria)
                    End If
                End If
            End If
            ' Clears the shared ids so the next row's lookups cannot inherit this row's values.
            ' The trial-only branch depends on the tool and criteria ids being 0 at this point.
            drFinalMarkEntryCriteria = Nothing
            criteriaCourseSubTrid = 0
            criteriaCourseSubTrTlid = 0
            criteriaCourseSubTrTlCrid = 0
            admnNo = 0
        Next
        ' Value goes back to 0 only after the whole table has been walked.
        Value = 0
        Return dtFinal1
    End Function

    ''' <summary>
    ''' Tool-level version of the criteria comparison, working on dtToolMarkEntryNtDn. A row with no
    ''' tool id is kept when its trial lookup is empty. A row with a tool id runs the exact-tool,
    ''' tool-0, trial chain. It is kept when the tool-0 lookup finds rows or when all three lookups
    ''' are empty.
    ''' </summary>
    Private Function compareStudWiseToolDts()
        dtFinal1 = dtToolMarkEntryNtDn.Clone
        Value = 1
        For i As Integer = 0 To dtToolMarkEntryNtDn.Rows.Count - 1
            admnNo = dtToolMarkEntryNtDn.Rows(i)("AdmissionNo")
            ' divId is zeroed before the branches, and both branches then set it from the row.
            divId = 0
            If IsDBNull(dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) = True Then
                divId = dtToolMarkEntryNtDn.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")
                getStudWiseTrialCount()
                If dtTrialCount.Rows.Count = 0 Then
                    drFinalMarkEntryTool = dtToolMarkEntryNtDn.Rows(i)
                    dtFinal1.ImportRow(drFinalMarkEntryTool)
                End If
            ElseIf IsDBNull(dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) = False Then
                divId = dtToolMarkEntryNtDn.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")
                criteriaCourseSubTrTlid = dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")
                getStudWiseToolCount()
                If dtToolCount.Rows.Count = 0 Then
                    criteriaCourseSubTrTlid = 0
                    getStudWiseToolCount()
                    If dtToolCount.Rows.Count = 0 Then
                        getStudWiseTrialCount()
                        If dtTrialCount.Rows.Count = 0 Then
                            drFinalMarkEntryTool = dtToolMarkEntryNtDn.Rows(i)
                            dtFinal1.ImportRow(drFinalMarkEntryTool)
                        End If
                    Else
                        drFinalMarkEntryTool = dtToolMarkEntryNtDn.Rows(i)
                        dtFinal1.ImportRow(drFinalMarkEntryTool)
                    End If
                End If
            End If
            ' Resets the shared ids so that the trial-only branch of the next row runs with tool
            ' id 0.
            drFinalMarkEntryTool = Nothing
            criteriaCourseSubTrid = 0
            criteriaCourseSubTrTlid = 0
            admnNo = 0
        Next
        Value = 0
        Return dtFinal1
    End Function

    ''' <summary>
    ''' Runs the same decision chain as compareStudWiseToolDts over a table supplied by the caller.
    ''' dtDetails needs AdmissionNo, DivisionID, CourseSubjectTrialId and CourseSubjectTrialToolId
    ''' columns. An empty table gives an empty dtFinal1 that still has its schema.
    ''' </summary>
    Private Function compStudWiseToolDtsFOROption(dtDetails As DataTable)
        dtFinal1 = dtDetails.Clone
        Value = 1
        For i As Integer = 0 To dtDetails.Rows.Count - 1
            admnNo = dtDetails.Rows(i)("AdmissionNo")
            divId = 0
            If IsDBNull(dtDetails.Rows(i)("CourseSubjectTrialToolId")) = True Then
                divId = dtDetails.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtDetails.Rows(i)("CourseSubjectTrialId")
                getStudWiseTrialCount()
                If dtTrialCount.Rows.Count = 0 Then
                    drFinalMarkEntryTool = dtDetails.Rows(i)
                    dtFinal1.ImportRow(drFinalMarkEntryTool)
                End If
            ElseIf IsDBNull(dtDetails.Rows(i)("CourseSubjectTrialToolId")) = False Then
                divId = dtDetails.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtDetails.Rows(i)("CourseSubjectTrialId")
                criteriaCourseSubTrTlid = dtDetails.Rows(i)("CourseSubjectTrialToolId")
                getStudWiseToolCount()
                If dtToolCount.Rows.Count = 0 Then
                    criteriaCourseSubTrTlid = 0
                    getStudWiseToolCount()
                    If dtToolCount.Rows.Count = 0 Then
                        getStudWiseTrialCount()
                        If dtTrialCount.Rows.Count = 0 Then
                            drFinalMarkEntryTool = dtDetails.Rows(i)
                            dtFinal1.ImportRow(drFinalMarkEntryTool)
                        End If
                    Else
                        drFinalMarkEntryTool = dtDetails.Rows(i)
                        dtFinal1.ImportRow(drFinalMarkEntryTool)
                    End If
                End If
            End If
            ' Clears the shared ids after each row, exactly as the tool comparison does.
            drFinalMarkEntryTool = Nothing
            criteriaCourseSubTrid = 0
            criteriaCourseSubTrTlid = 0
            admnNo = 0
        Next
        Value = 0
        Return dtFinal1
    End Function

    ''' <summary>
    ''' Keeps each row of dtTrialMarkEntryNtDn whose trial lookup for that student, division and
    ''' trial returns no rows. Tool and criteria ids are never set here. Because the trial query
    ''' returns one row per tool and criteria slot, a trial with several slots contributes all of
    ''' those rows when its lookup is empty.
    ''' </summary>
    Private Function compareStudWiseTrialDts()
        Value = 1
        dtFinal1 = dtTrialMarkEntryNtDn.Clone
        For i As Integer = 0 To dtTrialMarkEntryNtDn.Rows.Count - 1
            divId = 0
            ' divId is overwritten from the row straight after being zeroed, so every lookup uses
            ' the row's own division.
            divId = dtTrialMarkEntryNtDn.Rows(i)("DivisionID")
            admnNo = dtTrialMarkEntryNtDn.Rows(i)("AdmissionNo")
            criteriaCourseSubTrid = dtTrialMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")
            getStudWiseTrialCount()
            If dtTrialCount.Rows.Count = 0 Then
                drFinalMarkEntryTrial = dtTrialMarkEntryNtDn.Rows(i)
                dtFinal1.ImportRow(drFinalMarkEntryTrial)
            End If
            ' Only admnNo and the trial id are cleared, since this method never sets the tool or
            ' criteria ids.
            admnNo = 0
            criteriaCourseSubTrid = 0
        Next
        Value = 0
        Return dtFinal1
    End Function

    ''' <summary>
    ''' Copies every row of the getSubStudWiseDetails result into dtFinal1 without any lookup, so
    ''' each student and slot matching the filters appears in the output.
    ''' </summary>
    Private Function AddStudWiseData()
        Value = 1
        ' Must run first, because dtSubDet is filled by this call and then cloned and read below.
        getSubStudWiseDetails()
        ' Clone followed by ImportRow gives a separate table with the same rows, so dtSubDet and
        ' dtFinal1 do not share row objects.
        dtFinal1 = dtSubDet.Clone
        For i As Integer = 0 To dtSubDet.Rows.Count - 1
            drFinalMarkEntryTrial = dtSubDet.Rows(i)
            dtFinal1.ImportRow(drFinalMarkEntryTrial)
        Next
        Return dtFinal1
    End Function

    ''' <summary>
    ''' Loads the distinct student-by-slot rows for the chosen filters into dtSubDet and returns
    ''' them. The joins are arranged differently from the other queries, with Courses joined to
    ''' Divisions and then to Students.
    ''' </summary>
    Private Function getSubStudWiseDetails()
        Dim strQuery As String
        Dim subQuery As String = " AND 1=1"
        Dim subQuery1 As String = " AND 1=1"
        If (cboSubject.SelectedValue <> -9999) Then
            subQuery = " AND USACourseSubjectTrial.CourseSubjectTrialId=" & CLng(subjectTrId)
        End If
        If (cboDivision.SelectedValue <> -9999) Then
            ' Here the division filter tests Divisions.DivisionID rather than Students.DivisionID.
            ' The join requires the two to be equal, so the rows selected are the same.
            subQuery1 = subQuery1 & "AND ((Divisions.DivisionID)=" & CLng(cboDivision.SelectedValue) & ")"
        End If
        ' USATrialMarkEntry and USATrialMarkEntryDet are LEFT JOINed, but none of their columns
        ' are selected, so they can only repeat rows. DISTINCT folds those repeats back to one row
        ' for each distinct set of selected values.
        strQuery = "SELECT DISTINCT Courses.CourseID ,courses.Description ,Divisions.DivisionID,Divisions.Description as division,Divisions.SlOrder as DivOrder,
        USACoursePart.CoursePartId,Students.ClassNo,students.AdmissionNo,students.Name,USASubjectMaster.SubjectId,USASubjectMaster.SubjectName,
        USACourseSubject.CourseSubjectId,USACourseSubjectAssessment.CourseSubjectAssessmentId,
        USACourseSubjectTrial.CourseSubjectTrialId,USATrialMaster.TrialName ,USATrialMaster.TrialId ,USAToolMaster.ToolName,
        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId , USASubjectMaster.SubjectStatus, USACourseSubjectTrialTool.ToolId,
        USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder 
        FROM (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN (((((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN ((USAToolMaster RIGHT JOIN (USACourseSubjectTrial LEFT JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) LEFT JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) LEFT JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId 
       
        where Courses.CourseID= " & CLng(cboCourse.SelectedValue) & subQuery1 & " and USACoursePart.PartId= " & CLng(cboPart.SelectedValue) & " and 
         USACourseSubjectAssessment.AssessmentId = " & CLng(cboAssessment.SelectedValue) & " And USACourseSubjectTrial.TermId=" & CLng(cboTerm.SelectedValue) &
          " And USACourseSubjectTrial.TrialId = " & CLng(cboTrial.SelectedValue) & subQuery & " AND (( Students.TerminationStatus )=False); "


        ' The result is kept in dtSubDet as well as returned, because AddStudWiseData reads
        ' dtSubDet directly after calling this method.
        dtSubDet = getDataTable(strQuery, conSchool, Nothing)
        Return dtSubDet
    End Function

End Class
