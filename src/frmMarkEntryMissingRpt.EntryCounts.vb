' Builds and runs the OleDb queries behind a student-wise report of missing mark entries, filtered
' by the course, part, assessment, term, trial, subject and division combo boxes.
' getStudWiseDetails zeroes the shared level ids, Value and divId. It then asks getCriteriaCount,
' getToolCount and getTrialCount in turn whether entries exist at criteria, tool or trial level,
' and stops at the first level that returns rows. That level's detail and compare routines run; if
' no level has rows, AddStudWiseData runs instead. Each count method stores its rows in a
' form-level table that the caller reads, and all filters are read from form state at call time.
Imports System.IO
Imports System.Drawing.Color
Imports eSSOnline.CurriculumForYear
Imports System.Data.OleDb


Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    'data table that holds the Trial details
    'data table that holds the tool details
    'data table that holds the Criteria details
    ''' <summary>
    ''' Zero means no student is chosen. getCriteriaCount, getToolCount and getTrialCount use the
    ''' student-wise path only when this is above zero and Value is 1.
    ''' </summary>
    Dim admnNo As Integer
    ''' <summary>
    ''' Returns the criteria entry detail ids that match the current filters, so a non-empty result
    ''' means criteria-level entries exist. Both appendable strings start as " AND 1=1" so a later
    ''' condition can be concatenated after an AND without checking whether one came before, and an
    ''' unused string still leaves valid SQL.
    ''' </summary>
    Private Function getCriteriaCount()
        Dim strQueryAppndSub1 As String = " AND 1=1"
        Dim strQueryAppnd4 As String = " AND 1=1"
        ' Empties the previous result; the field is then replaced by the table getDataTable
        ' returns below.
        dtCriteriaCount.Clear()
        'To get DataTabel  where columns has criteria details  
        'check the subject is All or not

        If cboSubject.SelectedValue <> -9999 Then
            'for the selected Subject add CourseSubjectId  
            strQueryAppnd4 = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        End If
        'When no student is selected, add the condition for Division 
        If admnNo = 0 And Value = 0 Then
            'for the selected Division add DivisionID
            If cboDivision.SelectedValue <> -9999 Then
                ' The division filters both Students and Divisions, so division 3 keeps only
                ' students of division 3 joined to the division 3 row; -9999 skips it, as with the
                ' subject box.
                strQueryAppndSub1 = strQueryAppndSub1 & "AND Students.DivisionID= " & cboDivision.SelectedValue & " and Divisions.DivisionID= " & cboDivision.SelectedValue
            End If
        End If
        'For studentwise report checking wheather,studentwise criteria id,student wise tool id and student wise trial id es greater than zero or not if greate than zero then add the condtions based on the criteria id,tool id and trial based on the path followed.
        If admnNo > 0 And Value = 1 Then
            ' Student-wise path: the division comes from divId rather than the combo box, and each
            ' level condition below also restricts to the student's admission number.
            If divId > 0 Then
                strQueryAppndSub1 = strQueryAppndSub1 & "AND Students.DivisionID= " & divId & " and Divisions.DivisionID= " & divId
            End If
            ' The first non-zero id wins, from the most specific level down: criteria id, then
            ' tool id, then trial id, each also requiring a criteria mark or grade. Example:
            ' criteria id 0, tool id 12, trial id 7 filters on tool 12 only and ignores the trial
            ' id.
            If criteriaCourseSubTrTlCrid > 0 And Value = 1 Then
                'Compare AND  add the condtions based on the criteria id,tool id and trial based on the path followed.
                strQueryAppnd4 = strQueryAppnd4 & " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL) AND USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId = " & criteriaCourseSubTrTlCrid & "AND USATrialMarkEntryDet.AdmissionNo = " & admnNo
            ElseIf criteriaCourseSubTrTlid > 0 And Value = 1 Then
                'Compare AND add the condition based on the selected criteria based on the studentwise criteria based on the selected tool level
                strQueryAppnd4 = strQueryAppnd4 & " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL) AND USACourseSubjectTrialTool.CourseSubjectTrialToolId = " & criteriaCourseSubTrTlid & "AND USATrialMarkEntryDet.AdmissionNo = " & admnNo
            ElseIf criteriaCourseSubTrid > 0 And Value = 1 Then
                'Compare AND add the condition based on the selected criteria based on the studentwise criteria based on the selected trial level
                strQueryAppnd4 = strQueryAppnd4 & " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL) AND USACourseSubjectTrial.CourseSubjectTrialId = " & criteriaCourseSubTrid & "AND USATrialMarkEntryDet.AdmissionNo = " & admnNo
            End If
        Else
            ' Reached when not student-wise, including after getStudWiseDetails has zeroed Value
            ' and divId; in that case nothing is added here and only the combo filters apply.
            If divId > 0 Then
                strQueryAppndSub1 = strQueryAppndSub1 & "AND Students.DivisionID= " & divId & " and Divisions.DivisionID= " & divId
            End If
            ' Same criteria, tool, trial precedence as above but without the admission number, so
            ' entries of every student in the filtered set count. These Value = 1 checks can still
            ' pass when admnNo is 0 and Value is 1.
            If criteriaCourseSubTrTlCrid > 0 And Value = 1 Then
                'Compare AND add the condition based on the criteria entered and present in the selected criteria 
                strQueryAppnd4 = strQueryAppnd4 & " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL) AND USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId = " & criteriaCourseSubTrTlCrid
            ElseIf criteriaCourseSubTrTlid > 0 And Value = 1 Then
                'Compare AND add the condition based on the selected criteria based on the selected tool level
                strQueryAppnd4 = strQueryAppnd4 & " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL) AND USAToolMarkEntryDet.CourseSubjectTrialToolId = " & criteriaCourseSubTrTlid
            ElseIf criteriaCourseSubTrid > 0 And Value = 1 Then
                'Compare AND add the condition based on the selected criteria based on the selected trial level
                strQueryAppnd4 = strQueryAppnd4 & " AND ( USACriteriaMarkEntryDet.Mark IS NOT NULL OR USACriteriaMarkEntryDet.GradeId IS NOT NULL) AND USATrialMarkEntry.CourseSubjectTrialId = " & criteriaCourseSubTrid
            End If
        End If

        'Db query to select all related criteria details
        Dim strQuery As String
        ' Inner joins run from course through part, subject, assessment, trial and trial entry
        ' down to tool and criteria entry details, so a row exists only where a criteria-level
        ' entry is stored for a student of the course; students with TerminationStatus set are
        ' excluded.
        strQuery = "SELECT USACriteriaMarkEntryDet.CriteriaEntryDetId " & vbNewLine &
        "FROM ((USASubjectMaster INNER JOIN (((((Courses INNER JOIN USACoursePart ON Courses.CourseID = USACoursePart.CourseId) " &
                   "INNER JOIN Divisions ON Courses.CourseID = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                   "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                   "INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) " &
                   "ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                   "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " &
                   "INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) " &
                   "INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) " &
                   "ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) " &
                   "INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId" & vbNewLine &
                   "         where Students.CourseID= " & cboCourse.SelectedValue & strQueryAppndSub1 &
               " and USACoursePart.PartId= " & cboPart.SelectedValue &
               " and " & vbNewLine & "         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue &
               " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
               " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & strQueryAppnd4 &
               " AND Students.TerminationStatus=FALSE "

        ' Kept in the dtCriteriaCount field because getStudWiseDetails checks that field's row
        ' count, not this return value.
        dtCriteriaCount = getDataTable(strQuery, conSchool, Nothing)


        Return dtCriteriaCount
    End Function
    ''' <summary>
    ''' Same pattern one level up: returns trial and tool entry detail id pairs, so a non-empty
    ''' result means tool-level entries exist. Here strQueryAppndSub1 carries the subject and level
    ''' conditions and strQueryAppnd4 the division, the reverse of getCriteriaCount; both still
    ''' start with " AND 1=1" for the same concatenation reason.
    ''' </summary>
    Private Function getToolCount()
        Dim strQueryAppndSub1 As String = " AND 1=1"
        Dim strQueryAppnd4 As String = " AND 1=1"

        dtToolCount.Clear()
        'Db query to select all related Tool details

        If cboSubject.SelectedValue <> -9999 Then
            strQueryAppndSub1 = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        End If
        ' The combo-box division applies only when no student is chosen and Value is 0, as in
        ' getCriteriaCount.
        If admnNo = 0 And Value = 0 Then
            If cboDivision.SelectedValue <> -9999 Then
                strQueryAppnd4 = strQueryAppnd4 & "AND Students.DivisionID= " & cboDivision.SelectedValue
            End If
        End If
        If admnNo > 0 And Value = 1 Then
            If divId > 0 Then
                strQueryAppnd4 = strQueryAppnd4 & "AND Students.DivisionID= " & divId
            End If
            ' Tool id takes precedence over trial id; there is no criteria level here. The
            ' student-wise version requires a tool mark or grade for that admission number.
            If criteriaCourseSubTrTlid > 0 And Value = 1 Then
                strQueryAppndSub1 = strQueryAppndSub1 & "AND ( USAToolMarkEntryDet.Mark IS NOT NULL OR USAToolMarkEntryDet.GradeId IS NOT NULL ) AND USAToolMarkEntryDet.CourseSubjectTrialToolId = " & criteriaCourseSubTrTlid & "AND USATrialMarkEntryDet.AdmissionNo = " & admnNo
            ElseIf criteriaCourseSubTrid > 0 And Value = 1 Then
                strQueryAppndSub1 = strQueryAppndSub1 & " AND (USAToolMarkEntryDet.Mark IS NOT NULL OR USAToolMarkEntryDet.GradeId IS NOT NULL) AND USACourseSubjectTrial.CourseSubjectTrialId = " & criteriaCourseSubTrid & "AND USATrialMarkEntryDet.AdmissionNo = " & admnNo
            End If
        Else
            If divId > 0 Then
                strQueryAppnd4 = strQueryAppnd4 & "AND Students.DivisionID= " & divId
            End If
            If criteriaCourseSubTrTlid > 0 And Value = 1 Then
                ' Outside the student-wise path, a trial detail with Attendance 'A' also counts,
                ' so an absent student's tool row is counted even with no mark or grade.
                strQueryAppndSub1 = strQueryAppndSub1 & "AND ( USAToolMarkEntryDet.Mark IS NOT NULL OR USAToolMarkEntryDet.GradeId IS NOT NULL OR USATrialMarkEntryDet.Attendance = 'A') AND USAToolMarkEntryDet.CourseSubjectTrialToolId = " & criteriaCourseSubTrTlid
            ElseIf criteriaCourseSubTrid > 0 And Value = 1 Then
                strQueryAppndSub1 = strQueryAppndSub1 & " AND (USAToolMarkEntryDet.Mark IS NOT NULL OR USAToolMarkEntryDet.GradeId IS NOT NULL OR USATrialMarkEntryDet.Attendance = 'A') AND USACourseSubjectTrial.CourseSubjectTrialId = " & criteriaCourseSubTrid
            End If
        End If

        Dim strQuery As String
        ' Students are joined to both Divisions and Courses and to their own trial entry details,
        ' and each trial entry must match both the trial and the course subject, so only entries
        ' from the student's own course and division are selected.
        strQuery = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId" & vbNewLine &
        "        FROM (USASubjectMaster INNER JOIN (((((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) " &
                   "INNER JOIN (Courses INNER JOIN (Students INNER JOIN USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) " &
                   "ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionId = Students.DivisionId) AND (Courses.CourseId = USACoursePart.CourseId) AND (Divisions.DivisionID = Students.DivisionID)) " &
                   "INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                   "INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) " &
                   "ON (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " &
                   "INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId" & vbNewLine &
        "        where Students.CourseID= " & cboCourse.SelectedValue & strQueryAppnd4 &
               " and USACoursePart.PartId= " & cboPart.SelectedValue &
               " and " & vbNewLine & "         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue &
               " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
               " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & strQueryAppndSub1 &
               " AND Students.TerminationStatus=FALSE "

        ' Stored in dtToolCount for the same reason as in getCriteriaCount.
        dtToolCount = getDataTable(strQuery, conSchool, Nothing)
        Return dtToolCount

    End Function
    ''' <summary>
    ''' Returns trial entry detail ids, the broadest of the three levels: no mark, grade or
    ''' attendance condition is applied, so any trial entry row for a matching student counts.
    ''' </summary>
    Private Function getTrialCount()
        Dim strQueryAppndSub1 As String = " AND 1=1"
        ' No leading AND because this string sits straight after Where; " 1=1" keeps the clause
        ' valid when no division is added.
        Dim strQueryAppnd4 As String = " 1=1"
        Dim criteriadtl As String = "AND 1=1"


        dtTrialCount.Clear()
        'Db query to select all related Trials details
        If cboSubject.SelectedValue <> -9999 Then
            ' Filters by subjectTrId, not the selected subject id; getStudWiseDetails calls
            ' getSubTrId before this only when the subject text is not All.
            strQueryAppndSub1 = " AND USATrialMarkEntry.CourseSubjectTrialId=" & subjectTrId

        End If
        If admnNo = 0 And Value = 0 Then
            If cboDivision.SelectedValue <> -9999 Then
                strQueryAppnd4 = strQueryAppnd4 & "AND Students.DivisionID= " & cboDivision.SelectedValue
            End If
        End If
        If admnNo > 0 And Value = 1 Then
            If divId > 0 Then
                strQueryAppnd4 = strQueryAppnd4 & "AND Students.DivisionID= " & divId
            End If
            ' Only the trial id applies at this level; the student-wise path also restricts to
            ' admnNo.
            If criteriaCourseSubTrid > 0 And Value = 1 Then
                strQueryAppndSub1 = strQueryAppndSub1 & "AND USATrialMarkEntry.CourseSubjectTrialId = " & criteriaCourseSubTrid & "AND USATrialMarkEntryDet.AdmissionNo = " & admnNo

            End If

        Else
            If divId > 0 Then
                strQueryAppnd4 = strQueryAppnd4 & "AND Students.DivisionID= " & divId
            End If
            If criteriaCourseSubTrid > 0 And Value = 1 Then
                strQueryAppndSub1 = strQueryAppndSub1 & " AND USATrialMarkEntry.CourseSubjectTrialId = " & criteriaCourseSubTrid

            End If

        End If
        ' Unlike the blocks above, this check ignores Value, so a non-zero trial id always narrows
        ' the query. criteriadtl repeats strQueryAppndSub1 at the end of the Where clause, which
        ' ANDs to the same result. Example: trial id 5, Value 0, subject All gives " AND 1=1 AND
        ' USATrialMarkEntry.CourseSubjectTrialId = 5".
        If criteriaCourseSubTrid > 0 Then
            criteriadtl = strQueryAppndSub1 & " AND USATrialMarkEntry.CourseSubjectTrialId = " & criteriaCourseSubTrid

        End If
        Dim strQuery As String
        ' Inner joins pair each student of the course and division with trial entry details for
        ' their own admission number, and tie each trial entry to both the course subject and the
        ' trial.
        strQuery = "SELECT USATrialMarkEntryDet.TrialEntryDetId " &
            "                " & vbNewLine &
            "            FROM (((USASubjectMaster" & vbNewLine &
            "            INNER JOIN (((((Courses INNER JOIN USACoursePart " & vbNewLine &
            "            ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN Divisions ON " & vbNewLine &
            "            USACoursePart.CourseId = Divisions.CourseID) INNER JOIN Students ON" & vbNewLine &
            "            (Divisions.DivisionId = Students.DivisionId) AND " & vbNewLine &
            "            (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID))" & vbNewLine &
            "            INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & vbNewLine &
            "            INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & vbNewLine &
            "            ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & vbNewLine &
            "            INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & vbNewLine &
            "            INNER JOIN USATrialMarkEntry ON (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) " & vbNewLine &
            "            AND (USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId)) " & vbNewLine &
            "            INNER JOIN USATrialMarkEntryDet ON (Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) AND " & vbNewLine &
            "            (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)" & vbNewLine &
            "            Where " & strQueryAppnd4 & " AND Students.CourseID = " & cboCourse.SelectedValue &
            strQueryAppndSub1 &
            " AND USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue &
            " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue & " AND Students.TerminationStatus=FALSE " & criteriadtl & " "

        dtTrialCount = getDataTable(strQuery, conSchool, Nothing)
        Return dtTrialCount


    End Function
    ''' <summary>
    ''' Picks the level the report works at by trying criteria, then tool, then trial, and stopping
    ''' at the first level whose count query returns rows.
    ''' </summary>
    Private Sub getStudWiseDetails()
        'initalize empty values
        criteriaCourseSubTrid = 0
        ' With the level ids, Value and divId zeroed, the count queries take neither the
        ' student-wise branch nor any level condition; they filter by the combo boxes, plus the
        ' division box only when admnNo is 0. admnNo itself is not reset here.
        criteriaCourseSubTrTlid = 0
        criteriaCourseSubTrTlCrid = 0
        Value = 0
        divId = 0


        ' Clears the output table so rows from a previous run don't remain before the level
        ' routines below run.
        dtFinal.Clear()
        ' Subject text is compared with "All" here, while the count methods test SelectedValue
        ' against -9999; getTrialCount reads subjectTrId after this call.
        If cboSubject.Text <> "All" Then
            getSubTrId()
        End If
        ' Criteria level first: a non-empty dtCriteriaCount selects the criteria detail and
        ' compare routines, and the tool and trial queries are then never run.
        getCriteriaCount()
        'Count Criteria
        If dtCriteriaCount.Rows.Count > 0 Then
            'Criteria Count >0 then get all Criteria details
            getMrkEntryNtDnStudWiseCriterias()
            'compare criteria datatables
            compareStudWiseCriteriaDts()

        Else
            ' Only reached when no criteria-level rows exist; the tool query decides whether the
            ' tool routines run.
            getToolCount()

            If dtToolCount.Rows.Count > 0 Then
                getMrkEntryNtDnStudWiseTools()
                compareStudWiseToolDts()
            Else
                ' Last level tried; if no trial rows exist either, AddStudWiseData runs without
                ' any of the detail queries having run in this call.
                getTrialCount()
                If dtTrialCount.Rows.Count > 0 Then
                    getMrkEntryNtDnStudWiseTrials()
                    compareStudWiseTrialDts()
                Else
                    AddStudWiseData()
                End If
            End If
        End If
        ' The count tables are emptied after use so their rows don't carry over to the next report
        ' run.
        dtCriteriaCount.Clear()
        dtToolCount.Clear()
        dtTrialCount.Clear()
    End Sub
    ''' <summary>
    ''' Lists every configured criteria slot for each student of the course and division, whether or
    ''' not a mark was entered. Unlike the count queries, it never reads admnNo, Value, divId or the
    ''' level ids; only the combo boxes filter it.
    ''' </summary>
    Private Function getMrkEntryNtDnStudWiseCriterias()
        Dim strQueryAppndSub1 As String = " AND 1=1"
        Dim strQueryAppnd4 As String = " AND 1=1"
        If cboSubject.SelectedValue <> -9999 Then
            strQueryAppndSub1 = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        End If
        ' Division comes from the combo box only, whatever admnNo holds.
        If cboDivision.SelectedValue <> -9999 Then
            strQueryAppnd4 = strQueryAppnd4 & "AND ((Divisions.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If
        Dim strQuery As String
        ' The RIGHT and LEFT joins keep trials with no tools, tools with no criteria and trials
        ' with no mark entry yet, so those rows come back with empty tool or criteria columns
        ' instead of vanishing. DISTINCT collapses the copies produced by the final LEFT JOIN to
        ' trial entry details, whose columns are not selected. SlOrder, ToolOrder and
        ' CriteriaOrder are returned alongside the names.
        strQuery = "SELECT DISTINCT Courses.CourseID ,courses.Description ,Divisions.DivisionID,Divisions.Description as division,Divisions.SlOrder as DivOrder," & vbNewLine &
        "        USACoursePart.CoursePartId,Students.ClassNo,students.AdmissionNo,students.Name,USASubjectMaster.SubjectId,USASubjectMaster.SubjectName," & vbNewLine &
        "        USACourseSubject.CourseSubjectId,USACourseSubjectAssessment.CourseSubjectAssessmentId," & vbNewLine &
        "        USACourseSubjectTrial.CourseSubjectTrialId,USATrialMaster.TrialName ,USATrialMaster.TrialId ,USAToolMaster.ToolName," & vbNewLine &
        "        USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACriteriaMaster.CriteriaName," & vbNewLine &
        "        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId ," & vbNewLine &
        "        USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder , USASubjectMaster.SubjectStatus, USACourseSubjectTrialTool.ToolId" & vbNewLine &
        "        FROM (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN (((((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN ((USAToolMaster RIGHT JOIN (USACourseSubjectTrial LEFT JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) LEFT JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) LEFT JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " & vbNewLine &
        "       " & vbNewLine &
        "where Courses.CourseID= " & cboCourse.SelectedValue & strQueryAppnd4 &
               " and USACoursePart.PartId= " & cboPart.SelectedValue &
               " and " & vbNewLine & "         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue &
               " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
               " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & strQueryAppndSub1 &
               " AND (( Students.TerminationStatus )=False); "
        ' Kept in the dtCriteriaMarkEntryNtDn field as well as returned; getStudWiseDetails does
        ' not use the return value.
        dtCriteriaMarkEntryNtDn = getDataTable(strQuery, conSchool, Nothing)
        Return dtCriteriaMarkEntryNtDn
    End Function
End Class
