' Fills the assessment and user combo boxes from the course, division, part and subject
' selections, checks that each filter combo has a selection, and loads the rows behind the
' missing-mark-entry report. getDetails drives the report: it resets the form-level ids and
' tables, looks up the course-subject trial id, then tests the criteria level, the tool level and
' the trial level in that order, and runs the query and comparison for the first level with rows,
' or Adddata when none has any. All SQL is built by joining combo SelectedValue numbers into the
' query text, run on conSchool except for user names, which come from conReg. getSubTrId must run
' before getMrkEntryNtDnTrials, because the latter reads the subjectTrId value it leaves behind.
Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because of As New, each name here gets its own DataTable. getDetails clears dtFinal before a
    ''' run and the three count tables after it, and checks the count tables to choose the report
    ''' level. dtGetId keeps the last getSubTrId result.
    ''' </summary>
    Dim dtTrialCount, dtToolCount, dtCriteriaCount, dtFinal, dtGetId As New DataTable
    ''' <summary>
    ''' getDetails sets all five of these back to 0 at the start of each run, so no value carries
    ''' over from an earlier report.
    ''' </summary>
    Dim criteriaCourseSubTrid, criteriaCourseSubTrTlid, criteriaCourseSubTrTlCrid, divId, Value As Integer
    ''' <summary>
    ''' Declared as String, so the integer 0 and the CourseSubjectTrialId stored by getSubTrId are
    ''' kept as text. It is written by getSubTrId and read only by getMrkEntryNtDnTrials.
    ''' </summary>
    Dim subjectTrId As String
    ''' <summary>
    ''' The three NtDn tables hold the latest result of the matching getMrkEntryNtDn query.
    ''' dtUserFinal holds the UserID and Name rows that fillUser loaded last.
    ''' </summary>
    Dim dtTrialMarkEntryNtDn, dtToolMarkEntryNtDn, dtCriteriaMarkEntryNtDn, dtUserFinal As New DataTable
    ''' <summary>
    ''' DataSource is set to Nothing before Items.Clear because WinForms does not let Items change
    ''' while a data source is bound. The branch then depends on which sentinel values the course,
    ''' subject and part combos hold.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ' Uses And, not AndAlso, so all three comparisons are evaluated. Only this branch filters
        ' on one CourseSubjectId and sorts by USACourseSubjectAssessment.AssessmentOrder.
        If (cboCourse.SelectedValue <> -99999) And (cboSubject.SelectedValue <> -99999) And (cboSubject.SelectedValue <> -9999) Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort",
                    " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment " &
                    "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId" &
                    " = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId " &
                    "where USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue,
                        cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubjectAssessment.AssessmentOrder", Nothing)
        ElseIf (cboSubject.SelectedValue = -9999) And (cboPart.SelectedValue <> -9999) Then
            ' Runs when the subject is -9999 and the part is not -9999. It lists the distinct
            ' assessments of every subject in that course part and passes no extra sort column.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort",
                    " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment " &
                    "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId" &
                    " = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId " &
                    "where USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue,
                        cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' WHERE 1=2 matches no rows. The combo therefore gets the same value and display
            ' columns but stays empty.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort",
            " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment " &
            "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId" &
            " = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2",
            cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The WHERE text starts as "1=1" so that each optional filter can simply append " And ...".
    ''' The user ids found in USAUserPower on conSchool are then used to look up names in Users on
    ''' conReg.
    ''' </summary>
    Private Sub fillUser()
        Dim dt As DataTable
        cboUser.DataSource = Nothing
        Dim whereCourse As String = "1=1"
        Dim commaSepUserList As String = ""
        ' The course and division filters are skipped when their value is -9999. The part filter
        ' below is skipped at -99999.
        If cboCourse.SelectedValue <> -9999 Then
            whereCourse = whereCourse & " And Divisions.CourseId=" & cboCourse.SelectedValue
        End If
        If cboDivision.SelectedValue <> -9999 Then
            whereCourse = whereCourse & " And Divisions.DivisionID=" & cboDivision.SelectedValue
        End If

        If cboPart.SelectedValue <> -99999 Then
            whereCourse = whereCourse & " And USACoursePart.PartId=" & cboPart.SelectedValue
        End If

        ' USAUserPower is on the right side of the RIGHT JOINs, so power rows with no matching
        ' subject or part survive only while whereCourse is still "1=1". Any added filter on
        ' Divisions or USACoursePart drops the rows whose joined columns are null.
        dt = getDataTable("SELECT DISTINCT USAUserPower.UserId
                   FROM (USACoursePart RIGHT JOIN (USACourseSubject RIGHT JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID
                    WHERE " & whereCourse, conSchool, Nothing)


        ' Builds the IN list with a comma after every id except the last. For ids 4, 9 and 12 the
        ' list becomes "4,9,12".
        If dt.Rows.Count <> 0 Then
            For i = 0 To dt.Rows.Count - 1
                commaSepUserList = commaSepUserList & dt.Rows(i)("UserId").ToString
                commaSepUserList = commaSepUserList & If(i < (dt.Rows.Count - 1), ",", String.Empty)
            Next
        End If


        If cboCourse.SelectedValue <> -99999 Then
            ' An empty list would make "IN()" invalid SQL, so the combo is filled with a query
            ' that matches nothing, and old users are cleared from dtUserFinal.
            If commaSepUserList = "" Then
                ucboFillBySort("UserID", "Name", "Users where 1=2", cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
                dtUserFinal.Rows.Clear()
                Return
            End If
            ucboFillBySort("UserID", "Name", "Users where UserID IN(" & commaSepUserList & ")", cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
            ' dtUserFinal is replaced by a new table built from the same id list that fills the
            ' combo, so the two match.
            Dim commandUseTextDetailQry As String = "Select UserID, Name From Users where UserID IN (" & commaSepUserList & ")"
            dtUserFinal = getDataTable(commandUseTextDetailQry, conReg, Nothing)

            Return
        End If
        ' Reached only when the course is -99999. The combo is emptied, and dtUserFinal keeps
        ' whatever it held before.
        ucboFillBySort("UserID", "Name", "Users where 1=2", cboUser, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)

    End Sub

    ''' <summary>
    ''' Checks the combos in a fixed order: course, division, part, subject, assessment, term,
    ''' trial. The first one holding -99999 shows its message, takes the focus and makes the
    ''' function return False. A -9999 value passes.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivision.SelectedValue = -99999 Then
            uMsgE(" Select Division")
            cboDivision.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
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
    ''' <summary>
    ''' The report level is chosen by the first non-empty count table. Criteria are tested first, so
    ''' a trial that has criteria is never reported at the tool or trial level.
    ''' </summary>
    Private Sub getDetails()
        Value = 0 : divId = 0 : criteriaCourseSubTrid = 0
        criteriaCourseSubTrTlid = 0 : criteriaCourseSubTrTlCrid = 0
        ' Clear removes all rows from dtFinal but keeps its columns.
        dtFinal.Clear()
        ' When the subject is -9999, subjectTrId keeps the value from the previous run.
        ' getMrkEntryNtDnTrials does not read it in that case.
        If cboSubject.SelectedValue <> -9999 Then
            'Get CourseSubjectTrialId here, as SubjectTrialId remains same through the whole
            getSubTrId()
        End If
        getCriteriaCount()
        If dtCriteriaCount.Rows.Count > 0 Then '' Criteria Mark Entry
            getMrkEntryNtDnCriterias()
            Call compareCriteriaDts()
        Else
            getToolCount()
            If dtToolCount.Rows.Count > 0 Then '' Tool Mark Entry
                getMrkEntryNtDnTools()
                Call compareToolDts()
            Else
                getTrialCount()
                If dtTrialCount.Rows.Count > 0 Then

                    Call getMrkEntryNtDnTrials()
                    Call compareTrialDts()
                Else
                    Call Adddata()
                End If
            End If

        End If
        ' The count tables are emptied so that the next getDetails run bases its level choice only
        ' on its own counts.
        dtCriteriaCount.Clear() : dtToolCount.Clear() : dtTrialCount.Clear()

    End Sub
    ''' <summary>
    ''' Finds the CourseSubjectTrialId for the selected part, assessment, term, trial and subject.
    ''' It stores the result in subjectTrId and also returns it.
    ''' </summary>
    Private Function getSubTrId()
        Dim query As String = "SELECT DISTINCT USACourseSubjectTrial.CourseSubjectTrialId
        from ((((Courses
          INNER JOIN Divisions ON Courses.CourseID=Divisions.CourseID )
          INNER JOIN USACoursePart on USACoursePart.CourseId=courses.CourseID)
          INNER JOIN ( USACourseSubject INNER JOIN USASubjectMaster on USASubjectMaster.SubjectId=USACourseSubject.SubjectId) ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
          INNER JOIN USACourseSubjectAssessment ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
          INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId 
	      where  USACoursePart.PartId= " & cboPart.SelectedValue _
              & " and 
         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue _
         & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue _
         & "AND  USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        dtGetId = getDataTable(query, conSchool, Nothing)
        ' If several rows come back, the loop overwrites subjectTrId each time, so the last row
        ' wins. With no rows it becomes "0".
        If dtGetId.Rows.Count > 0 Then
            For i = 0 To dtGetId.Rows.Count - 1
                subjectTrId = dtGetId.Rows(i)("CourseSubjectTrialId")
            Next
        Else
            subjectTrId = 0
        End If
        Return subjectTrId
    End Function
    ''' <summary>
    ''' whereSubject replaces its " AND 1=1" default, while whereDivision is appended to it. Both
    ''' end up as extra AND terms in the query.
    ''' </summary>
    Private Function getMrkEntryNtDnCriterias()
        Dim whereSubject As String = " AND 1=1"
        Dim whereDivision As String = " AND 1=1"
        If cboSubject.SelectedValue <> -9999 Then
            whereSubject = " AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & ")"
        End If
        If cboDivision.SelectedValue <> -9999 Then
            whereDivision = whereDivision & "AND ((Divisions.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If

        ' No mark-entry column is in the SELECT list, so DISTINCT turns the many
        ' USACriteriaMarkEntryDet rows of one criterion into a single row. AND binds tighter than
        ' OR, so the result is the union of two groups. The first group also requires Mark and
        ' GradeId to be null. The second group has the same course, division, trial, term, part,
        ' subject and assessment filters without that mark test.
        Dim queryForMarkEntryCriteriasInSub As String = "SELECT DISTINCT Courses.CourseID, Courses.Description, Divisions.DivisionID,
         Divisions.SlOrder as DivOrder,Divisions.Description as division, USACoursePart.CoursePartId, USACourseSubject.CourseSubjectId,
        USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USACourseSubjectAssessment.CourseSubjectAssessmentId,
        USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, 
        USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName, 
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACriteriaMaster.CriteriaName, USASubjectMaster.SubjectStatus,
        USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder 
        ,' ' AS OptionSubjectID, USASubjectMaster.SubjectStatus, USACourseSubjectTrialTool.ToolId
        FROM USATrialMaster

        INNER JOIN (USAToolMaster RIGHT JOIN (USASubjectMaster INNER JOIN 
        ((((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) 
        AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) 
        INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
        INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
        INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
        LEFT JOIN (USACourseSubjectTrialTool LEFT JOIN (USACriteriaMaster RIGHT JOIN (USACourseSubjectToolCriteria 
        LEFT JOIN USACriteriaMarkEntryDet ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId)
        ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) 
        ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) 
        ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId  
        
        WHERE (((Courses.CourseID)=" & cboCourse.SelectedValue & ") " & whereDivision & " AND 
        ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") 
        AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND 
        ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ")) " & whereSubject & " AND  USACriteriaMarkEntryDet.Mark IS NULL AND USACriteriaMarkEntryDet.GradeId IS NULL
        OR (((Courses.CourseID)=" & cboCourse.SelectedValue & ")" & whereDivision & " AND 
        ((USACourseSubjectTrial.TrialId)= " & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") 
        AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") " & whereSubject & " AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "));"

        ' The table is kept in the form field and also returned. getDetails uses only the field.
        dtCriteriaMarkEntryNtDn = getDataTable(queryForMarkEntryCriteriasInSub, conSchool, Nothing)
        Return dtCriteriaMarkEntryNtDn
    End Function

    ''' <summary>
    ''' Uses the same filters as the criteria query, apart from the unbracketed subject term.
    ''' USAToolMarkEntryDet is LEFT JOINed, but none of its columns is selected or tested, so the
    ''' extra rows it adds are merged again by DISTINCT.
    ''' </summary>
    Private Function getMrkEntryNtDnTools()
        Dim whereSubject As String = " AND 1=1"
        Dim whereDivision As String = " AND 1=1"
        If cboSubject.SelectedValue <> -9999 Then
            whereSubject = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        End If
        If cboDivision.SelectedValue <> -9999 Then
            whereDivision = whereDivision & "AND ((Divisions.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If

        Dim queryForMarkEntryToolsInSub As String = "SELECT DISTINCT Courses.CourseID ,courses.Description ,Divisions.DivisionID,Divisions.Description as division, Divisions.SlOrder as DivOrder,
        USACoursePart.CoursePartId,USASubjectMaster.SubjectId,USASubjectMaster.SubjectName,
        USACourseSubject.CourseSubjectId,USACourseSubjectAssessment.CourseSubjectAssessmentId,
        USACourseSubjectTrial.CourseSubjectTrialId,USATrialMaster.TrialName ,USATrialMaster.TrialId ,USAToolMaster.ToolName,
        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId ,
        USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder , USASubjectMaster.SubjectStatus, USACourseSubjectTrialTool.ToolId,' ' AS OptionSubjectID
              FROM (USACriteriaMaster RIGHT JOIN ((USAToolMaster RIGHT JOIN 
        ((USATrialMaster INNER JOIN (((USASubjectMaster INNER JOIN (((Courses
        INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) 
        INNER JOIN Divisions ON Courses.CourseID = Divisions.CourseID) 
        INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
        ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) 
        INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)
        INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
        ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) LEFT JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId)
        ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) LEFT JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId)
        ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) LEFT JOIN USAToolMarkEntryDet
        ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId
        where Courses.CourseID= " & cboCourse.SelectedValue & whereDivision & " and USACoursePart.PartId= " & cboPart.SelectedValue _
              & " and 
         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue _
         & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue _
              & whereSubject


        dtToolMarkEntryNtDn = getDataTable(queryForMarkEntryToolsInSub, conSchool, Nothing)
        Return dtToolMarkEntryNtDn
    End Function
    ''' <summary>
    ''' Unlike the criteria and tool queries, the subject filter here compares CourseSubjectTrialId
    ''' with subjectTrId from getSubTrId. getSubTrId must therefore run first, and when it found no
    ''' row the filter compares against 0.
    ''' </summary>
    Private Function getMrkEntryNtDnTrials()
        Dim whereSubject As String = " AND 1=1"
        Dim whereDivision As String = " AND 1=1"
        If cboSubject.SelectedValue <> -9999 Then
            whereSubject = " AND USACourseSubjectTrial.CourseSubjectTrialId=" & subjectTrId
        End If
        If cboDivision.SelectedValue <> -9999 Then
            whereDivision = whereDivision & " AND ((Divisions.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If

        ' Unlike the other two queries, this one selects TermId and joins no mark-entry table.
        ' Tool and criteria columns come through LEFT JOINs, so a trial with no tools still yields
        ' a row with nulls in those columns.
        Dim queryForMarkEntryTrialsInSub As String = "SELECT DISTINCT Courses.CourseID, Courses.Description, 
        USACoursePart.CoursePartId, Divisions.DivisionID, Divisions.Description as division,Divisions.SlOrder as DivOrder, USASubjectMaster.SubjectName,USACourseSubject.CourseSubjectId, 
        USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.TermId,
        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACourseSubjectTrialTool.ToolId, USAToolMaster.ToolName, 
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACriteriaMaster.CriteriaName,
        USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder , USASubjectMaster.SubjectStatus,' ' AS OptionSubjectID
        FROM USASubjectMaster INNER JOIN (((((Courses INNER JOIN (USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USAToolMaster RIGHT JOIN (USACourseSubjectTrial LEFT JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
        where Courses.CourseID= " & cboCourse.SelectedValue & whereDivision & " and USACoursePart.PartId= " & cboPart.SelectedValue _
              & " and 
         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue _
         & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue _
              & whereSubject

        ' Like the other two getMrkEntryNtDn functions, the result is both stored in the field and
        ' returned.
        dtTrialMarkEntryNtDn = getDataTable(queryForMarkEntryTrialsInSub, conSchool, Nothing)
        Return dtTrialMarkEntryNtDn
    End Function

End Class
