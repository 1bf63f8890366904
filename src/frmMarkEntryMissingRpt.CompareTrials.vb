' Builds the tables behind a report of missing mark entries for the course, part, assessment, term
' and trial picked in the form's combo boxes, optionally narrowed to one subject trial and one
' division. getSubDetails loads the subject, trial, tool and criteria structure into dtSubDet, and
' Adddata copies each of its rows into dtFinal, tagging optional subjects with the names of their
' option subjects. compareTrialDts instead walks dtTrialMarkEntryNtDn and calls getTrialCount for
' each row. The resulting dtTrialCount decides whether a row is copied as it is, kept only when
' option student counts match, or dropped. The loop counter a, dtFinal and the two DataRow fields
' are shared by these methods rather than local to each.
Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by getSubDetails and then read row by row by Adddata, so getSubDetails must run
    ''' first.
    ''' </summary>
    Dim dtSubDet As DataTable
    ''' <summary>
    ''' Class-level loop counter over option subject rows, reused by the loops in both
    ''' compareTrialDts and Adddata.
    ''' </summary>
    Dim a As Integer
    ''' <summary>
    ''' Each one holds the row about to be copied into dtFinal with ImportRow; the Tool one is set
    ''' only in the count-comparison branch of compareTrialDts.
    ''' </summary>
    Dim drFinalMarkEntryTool, drFinalMarkEntryTrial As DataRow

    ''' <summary>
    ''' Sets Value to 1 while it runs and back to 0 before returning dtFinal, which holds copies of
    ''' the kept rows of dtTrialMarkEntryNtDn, with some ToolName or SubjectName values extended in
    ''' place.
    ''' </summary>
    Private Function compareTrialDts()
        Value = 1
        ' Both filters start as " AND 1=1", so the SQL stays valid when no specific subject or
        ' division is chosen and nothing more is appended.
        Dim subjectTrial As String = " AND 1=1"
        Dim optionDivString As String = " AND 1=1"
        Dim dtStudTrToolCriteria, dtStudWiseToolDts, dtSubjectOptionStName As DataTable
        dtStudTrToolCriteria = New DataTable
        dtStudWiseToolDts = New DataTable
        dtSubjectOptionStName = New DataTable
        ' Any selection other than -9999 restricts the query to the single course subject trial
        ' held in subjectTrId.
        If cboSubject.SelectedValue <> -9999L Then
            subjectTrial = " AND USACourseSubjectTrial.CourseSubjectTrialId=" & subjectTrId
        End If

        If cboDivision.SelectedValue <> -9999L Then
            optionDivString = optionDivString & "AND ((Students.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If

        ' Each row is one non-terminated student paired with a trial tool and criterion of the
        ' chosen course, part, assessment, term and trial. The outer joins keep trials that have
        ' no tools and tools that have no criteria, leaving those columns null.
        dtStudTrToolCriteria = mdlDatabase.getDataTable("SELECT Courses.CourseID ,courses.Description ,Divisions.DivisionID,Divisions.Description as division,Divisions.SlOrder as DivOrder,
        USACoursePart.CoursePartId,Students.ClassNo,students.AdmissionNo,students.Name,USASubjectMaster.SubjectId,USASubjectMaster.SubjectName,
        USACourseSubject.CourseSubjectId,USACourseSubjectAssessment.CourseSubjectAssessmentId,
        USACourseSubjectTrial.CourseSubjectTrialId,USATrialMaster.TrialName ,USATrialMaster.TrialId , USACourseSubjectTrialTool.ToolId, USAToolMaster.ToolName,
        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId ,USASubjectMaster.SubjectStatus,
        USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder 
        FROM USATrialMaster INNER JOIN (USAToolMaster RIGHT JOIN (USASubjectMaster INNER JOIN ((((((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseId = USACoursePart.CourseId) AND (Divisions.DivisionId = Students.DivisionId)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN (USACourseSubjectTrialTool LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
        where Students.CourseID= " & cboCourse.SelectedValue & optionDivString & " and USACoursePart.PartId= " & cboPart.SelectedValue &
         " and 
         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
        " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & subjectTrial & " AND Students.TerminationStatus=FALSE ", conSchool, Nothing)

        ' The per-student rows pass through two further transforms. dtSubjectOptionStName is the
        ' table later counted with Select against subject, tool or trial, and division.
        dtStudWiseToolDts = compStudWiseToolDtsFOROption(dtStudTrToolCriteria)
        dtSubjectOptionStName = OptionSubjectData(dtStudWiseToolDts)
        ' Clone copies only the column layout, so dtFinal starts empty and receives rows solely
        ' through ImportRow below.
        dtFinal = dtTrialMarkEntryNtDn.Clone()
        For i = 0 To dtTrialMarkEntryNtDn.Rows.Count - 1
            Value = 1
            divId = 0
            ' divId and criteriaCourseSubTrid are set from the current row before getTrialCount,
            ' which reads them to fill dtTrialCount.
            divId = CInt(dtTrialMarkEntryNtDn.Rows(i).Item("DivisionID"))
            criteriaCourseSubTrid = CInt(dtTrialMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialId"))
            getTrialCount()

            ' When dtTrialCount is empty, the row is always copied to dtFinal, and optional
            ' subjects only get their label extended.
            If dtTrialCount.Rows.Count = 0 Then
                Dim SubjectNames As String = ""
                Dim SubjectOpt As New DataTable
                ' SubjectStatus "O" marks a subject with student options; the other statuses skip
                ' the label change and are copied unchanged.
                If dtTrialMarkEntryNtDn.Rows(i)("SubjectStatus") = "O" Then

                    ' Lists each distinct option subject that students picked under this course
                    ' subject, without regard to division.
                    SubjectOpt = mdlDatabase.getDataTable("SELECT Distinct USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus, USAStudentOptions.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtTrialMarkEntryNtDn.Rows(i)("CourseSubjectId") & "))", conSchool, Nothing)
                    If SubjectOpt.Rows.Count > 0 Then
                        ' Both branches append the name plus a trailing comma, for example
                        ' "French," then "German," giving "French,German," before the trim.
                        For a = 0 To SubjectOpt.Rows.Count - 1
                            If a = 0 Then
                                SubjectNames += SubjectOpt.Rows(a).Item("SubjectName") & ","
                            Else
                                SubjectNames += SubjectOpt.Rows(a).Item("SubjectName") & ","
                            End If
                        Next a
                        ' The trim removes the trailing comma, so "French,German," becomes
                        ' "French,German".
                        SubjectNames = SubjectNames.TrimEnd(",")
                        ' The label goes on ToolName when the row has a tool, and on SubjectName
                        ' otherwise. For example, a tool "Oral" becomes "Oral- (French,German)".
                        If Not IsDBNull(dtTrialMarkEntryNtDn.Rows(i).Item("ToolName")) Then
                            If SubjectNames <> "" Then
                                dtTrialMarkEntryNtDn.Rows(i)("ToolName") = dtTrialMarkEntryNtDn.Rows(i)("ToolName") & "- (" & SubjectNames & ")"
                            End If
                        ElseIf Not IsDBNull(dtTrialMarkEntryNtDn.Rows(i).Item("SubjectName")) Then
                            If SubjectNames <> "" Then
                                dtTrialMarkEntryNtDn.Rows(i)("SubjectName") = dtTrialMarkEntryNtDn.Rows(i)("SubjectName") & "- (" & SubjectNames & ")"
                            End If
                        End If
                    End If
                End If
                ' This import sits outside the status check, so in this branch every row reaches
                ' dtFinal.
                drFinalMarkEntryTrial = dtTrialMarkEntryNtDn.Rows(i)
                dtFinal.ImportRow(drFinalMarkEntryTrial)
                SubjectNames = ""

            ElseIf dtTrialMarkEntryNtDn.Rows(i)("SubjectStatus") = "O" Then
                ' Reached only when dtTrialCount has rows and the subject is optional. Rows that
                ' are not optional in this situation are left out of dtFinal entirely.
                Dim SubjectCnt, SelStCount, CourseSubjectTrialToolStCount As Integer
                SubjectCnt = 0
                SelStCount = 0
                CourseSubjectTrialToolStCount = 0
                Dim SubjectNames, subjectId As String
                SubjectNames = ""
                subjectId = ""
                Dim SubjectOpt, dtSubjectIDOpt As New DataTable
                Dim stCount As New DataTable

                divId = CInt(dtTrialMarkEntryNtDn.Rows(i).Item("DivisionID"))
                ' Same option subject list as above, but here each subject is then tested by
                ' comparing student counts.
                SubjectOpt = mdlDatabase.getDataTable("SELECT Distinct USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus, USAStudentOptions.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtTrialMarkEntryNtDn.Rows(i)("CourseSubjectId") & "))", conSchool, Nothing)
                If SubjectOpt.Rows.Count > 0 Then

                    ' For each option subject, the number of students in this course and division
                    ' who chose it is compared with the number of matching rows in
                    ' dtSubjectOptionStName.
                    For a = 0 To SubjectOpt.Rows.Count - 1
                        ' Counts students of the current course and division, through divId, whose
                        ' option under this course subject is the current option subject.
                        stCount = mdlDatabase.getDataTable("SELECT Count(USAStudentOptions.AdmissionNo) AS [Count]
                                    FROM USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtTrialMarkEntryNtDn.Rows(i)("CourseSubjectId") & ") AND ((USAStudentOptions.SubjectId)=" & SubjectOpt.Rows(a).Item("SubjectId") & ") AND ((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID)=" & divId & "))", conSchool, Nothing)
                        ' An aggregate Count query normally returns one row; the check only guards
                        ' against an empty result.
                        If stCount.Rows.Count > 0 Then
                            SelStCount = CInt(stCount.Rows(0)("Count"))
                        End If
                        ' Rows that carry a tool are matched on CourseSubjectTrialToolId. Rows
                        ' without a tool fall back to matching on CourseSubjectTrialId.
                        If Not IsDBNull(dtTrialMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialToolId")) Then
                            CourseSubjectTrialToolStCount = dtSubjectOptionStName.Select("SubjectId=" & SubjectOpt.Rows(a).Item("SubjectId") & "AND CourseSubjectTrialToolId=" & dtTrialMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId") & " AND DivisionID =" & divId).Length()
                        ElseIf Not IsDBNull(dtTrialMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialId")) Then
                            CourseSubjectTrialToolStCount = dtSubjectOptionStName.Select("SubjectId=" & SubjectOpt.Rows(a).Item("SubjectId") & "AND CourseSubjectTrialId=" & dtTrialMarkEntryNtDn.Rows(i)("CourseSubjectTrialId") & " AND DivisionID =" & divId).Length()
                        End If
                        ' An option subject is listed only when both counts agree. For example, 12
                        ' students chose French and 12 French rows are found, so French is
                        ' included; 8 chose German but only 5 rows are found, so German is not.
                        If SelStCount = CourseSubjectTrialToolStCount Then
                            SubjectCnt = 1
                            If a = 0 Then
                                SubjectNames += SubjectOpt.Rows(a).Item("SubjectName") & ","
                                subjectId += SubjectOpt.Rows(a).Item("SubjectId") & ","
                            Else
                                SubjectNames += SubjectOpt.Rows(a).Item("SubjectName") & ","
                                subjectId += SubjectOpt.Rows(a).Item("SubjectId") & ","
                            End If
                        End If
                    Next a
                    ' subjectId is built in parallel with SubjectNames, so a result such as
                    ' "French,German" pairs with ids like "4,7".
                    SubjectNames = SubjectNames.TrimEnd(",")
                    subjectId = subjectId.TrimEnd(",")
                    ' Besides the label, the matched id list is written to OptionSubjectID, but
                    ' only when at least one option subject matched.
                    If Not IsDBNull(dtTrialMarkEntryNtDn.Rows(i).Item("ToolName")) Then
                        If SubjectNames <> "" Then
                            dtTrialMarkEntryNtDn.Rows(i)("ToolName") = dtTrialMarkEntryNtDn.Rows(i)("ToolName") & "- (" & SubjectNames & ")"
                            dtTrialMarkEntryNtDn.Rows(i)("OptionSubjectID") = subjectId
                        End If
                    ElseIf Not IsDBNull(dtTrialMarkEntryNtDn.Rows(i).Item("SubjectName")) Then
                        If SubjectNames <> "" Then
                            dtTrialMarkEntryNtDn.Rows(i)("SubjectName") = dtTrialMarkEntryNtDn.Rows(i)("SubjectName") & "- (" & SubjectNames & ")"
                            dtTrialMarkEntryNtDn.Rows(i)("OptionSubjectID") = subjectId
                        End If
                    End If
                    ' SubjectCnt becomes 1 as soon as any option subject passes the count check.
                    ' Without a match, or with no option subjects at all, the row is not copied.
                    If SubjectCnt = 1 Then
                        drFinalMarkEntryTool = dtTrialMarkEntryNtDn.Rows(i)
                        dtFinal.ImportRow(drFinalMarkEntryTool)
                    End If
                End If
            End If

        Next i
        ' Value returns to 0 only on this normal exit.
        Value = 0
        Return dtFinal
    End Function

    ''' <summary>
    ''' Returns dtFinal rebuilt from dtSubDet, copying each row and labelling optional subjects.
    ''' Unlike compareTrialDts, no row is filtered out.
    ''' </summary>
    Private Function Adddata()
        Dim SubjectNames As String = ""
        Dim SubjectOpt As New DataTable
        Value = 1
        ' Refreshes dtSubDet from the current combo selections before it is cloned and read.
        getSubDetails()
        ' dtFinal is replaced here, so any table built earlier by compareTrialDts is discarded.
        dtFinal = dtSubDet.Clone()
        For i = 0 To dtSubDet.Rows.Count - 1
            ' Only optional subjects trigger the option subject lookup; the names are joined,
            ' trimmed and appended the same way as in compareTrialDts.
            If dtSubDet.Rows(i)("SubjectStatus") = "O" Then
                SubjectOpt = mdlDatabase.getDataTable("SELECT Distinct USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus, USAStudentOptions.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtSubDet.Rows(i)("CourseSubjectId") & "))", conSchool, Nothing)
                If SubjectOpt.Rows.Count > 0 Then
                    For a = 0 To SubjectOpt.Rows.Count - 1
                        If a = 0 Then
                            SubjectNames += SubjectOpt.Rows(a).Item("SubjectName") & ","
                        Else
                            SubjectNames += SubjectOpt.Rows(a).Item("SubjectName") & ","
                        End If
                    Next a
                    SubjectNames = SubjectNames.TrimEnd(",")
                    ' ToolName takes precedence. SubjectName is extended only when ToolName is
                    ' null.
                    If Not IsDBNull(dtSubDet.Rows(i).Item("ToolName")) Then
                        If SubjectNames <> "" Then
                            dtSubDet.Rows(i)("ToolName") = dtSubDet.Rows(i)("ToolName") & "- (" & SubjectNames & ")"
                        End If
                    ElseIf Not IsDBNull(dtSubDet.Rows(i).Item("SubjectName")) Then
                        If SubjectNames <> "" Then
                            dtSubDet.Rows(i)("SubjectName") = dtSubDet.Rows(i)("SubjectName") & "- (" & SubjectNames & ")"
                        End If
                    End If
                End If
            End If
            ' Copied outside the status check, so each structure row, optional or not, reaches
            ' dtFinal.
            drFinalMarkEntryTrial = dtSubDet.Rows(i)
            dtFinal.ImportRow(drFinalMarkEntryTrial)
            ' SubjectNames lives outside the loop, so clearing it here keeps one row's option
            ' names from carrying into the next row.
            SubjectNames = ""
        Next i
        Return dtFinal
    End Function

    ''' <summary>
    ''' Builds and runs one query from the combo selections, stores the table in dtSubDet and also
    ''' returns it.
    ''' </summary>
    Private Function getSubDetails()
        Dim subjectTrial As String = " AND 1=1"
        Dim optionDivString As String = " AND 1=1"
        ' Same sentinel test as in compareTrialDts. Here the division filter is applied to
        ' Divisions rather than Students.
        If cboSubject.SelectedValue <> -9999L Then
            subjectTrial = " AND USACourseSubjectTrial.CourseSubjectTrialId=" & subjectTrId
        End If

        If cboDivision.SelectedValue <> -9999L Then
            optionDivString = optionDivString & "AND ((Divisions.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If
        ' DISTINCT collapses the student-level join, since no student columns are selected.
        ' Students only limits the result to divisions that have students, giving one row per
        ' division and tool-criterion combination. The constant ' ' AS OptionSubjectID supplies
        ' that column to the result.
        Dim qryGetSubDetails As String = "SELECT DISTINCT Courses.CourseID, Courses.Description, USACoursePart.CoursePartId, 
        Divisions.DivisionID ,Divisions.SlOrder as DivOrder, Divisions.Description as division, USASubjectMaster.SubjectName, USACourseSubject.CourseSubjectId,
        USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TrialId, 
        USACourseSubjectTrial.TermId, USACourseSubjectTrialTool.CourseSubjectTrialToolId, 
        USAToolMaster.ToolName, USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId,USACourseSubjectTrialTool.ToolId, USASubjectMaster.SubjectStatus, 
        USACriteriaMaster.CriteriaName,USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder, ' ' AS OptionSubjectID
        FROM USACriteriaMaster RIGHT JOIN ((USAToolMaster RIGHT JOIN ((USASubjectMaster 
        INNER JOIN (((((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID)
        INNER JOIN (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID)
        ON (Divisions.DivisionId = Students.DivisionId) AND (Courses.CourseId = USACoursePart.CourseId)
        AND (Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACourseSubject ON 
        USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment
        ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
        INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
        ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) LEFT JOIN USACourseSubjectTrialTool ON
        USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON 
        USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) LEFT JOIN USACourseSubjectToolCriteria ON
        USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) 
        ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId
        where Courses.CourseID= " & cboCourse.SelectedValue & optionDivString & " and USACoursePart.PartId= " & cboPart.SelectedValue &
         " and 
         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
        " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & subjectTrial

        ' The same table instance is kept in the field and returned, so changes Adddata makes
        ' through dtSubDet also show in the returned value.
        dtSubDet = mdlDatabase.getDataTable(qryGetSubDetails, conSchool, Nothing)
        Return dtSubDet
    End Function

End Class
