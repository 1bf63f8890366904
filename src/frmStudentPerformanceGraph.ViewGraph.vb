' Builds a performance graph report for one student from marks saved against trials, terms,
' subjects and an assessment. viewGraph picks one of nine SQL queries by comparing the term,
' subject and trial combo values with -9999 and -9998, and runs it through getDataTable on
' conSchool. For the student's course it then replaces subject names with those from
' USAStudentOptions. It passes the rows, header strings and four YES/NO chart-style flags from the
' radio buttons to ViewRpt for rvStudPerGraph. The viewer is shown only when the main query
' returns rows; otherwise it is hidden and a message is raised.
Partial Public Class frmStudentPerformanceGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every branch filters on the student in cboStudent and the assessment in cboAssessment,
    ''' splicing their SelectedValue straight into the SQL text, so both combos must hold numeric
    ''' ids before this runs. The term, subject and trial combos only decide which extra filters are
    ''' added.
    ''' </summary>
    Private Sub viewGraph()
        ' Starts empty, and each branch below replaces it with its query result. The row-count
        ' checks further down therefore always test the result of the query that ran.
        Dim dtRes As New DataTable
        Dim dtRollNo As New DataTable
        Dim strCourse As String = ""
        Dim strDivn As String = ""
        Dim strCouseID As String = ""
        Dim strTerm As String = ""
        ' Stays empty unless a term is chosen, so the report's strName parameter is blank when
        ' cboTerm is -9999.
        Dim StrName As String = ""
        ' VB's And evaluates both sides, and the comparisons are made against Object values.
        ' cboTrial is not consulted in this branch or the next one, so any trial selection is
        ' ignored while cboTerm is -9999.
        If cboTerm.SelectedValue = -9999 And cboSubject.SelectedValue = -9999 Then

            ' Rows for every subject and term of the student's assessment. Percentage goes through
            ' VARCHAR to DOUBLE PRECISION and stays NULL where MarkInPer is NULL, unlike the term
            ' branches, which turn NULL into 0. Ordering by SlOrder and then TrialOrder fixes the
            ' sequence in which the report gets subjects and their trials.
            strQry = "Select DISTINCT USACourseSubject.CourseSubjectId,Students.AdmissionNo, Students.Name, Courses.Description As Courses, " &
                     "Divisions.Description As Divisions,  Divisions.DivisionID, USACoursePart.CourseId, USACourseSubject.SubjectId, " &
                     "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort, " &
                     "USATrialMaster.TrialId, USATrialMaster.TrialName, USATrialMarkEntryDet.Mark, " &
                     "CONVERT(Double PRECISION, Case When USATrialMarkEntryDet.MarkInPer Is NULL Then NULL Else CONVERT(VARCHAR, USATrialMarkEntryDet.MarkInPer) End) As Percentage , " &
                     "USATermMaster.TermId, USATermMaster.TermName,USACourseSubject.SlOrder,USACourseSubjectTrial.TrialOrder" & vbCrLf &
                     "FROM Courses INNER JOIN (USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((Divisions INNER JOIN " &
                     "((Students INNER JOIN USACoursePart ON Students.CourseID = USACoursePart.CourseId) INNER JOIN USATrialMarkEntryDet " &
                     "ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND " &
                     "(Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                     "USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment " &
                     "ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                     "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                     "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON " &
                     "(USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND " &
                     "(USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) ON USASubjectMaster.SubjectId = " &
                     "USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = " &
                     "USACourseSubjectTrial.TrialId) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseId = USACoursePart.CourseId) AND " &
                     "(Courses.CourseID = Students.CourseID) AND (Courses.CourseID = Divisions.CourseID)" & vbCrLf &
                     "WHERE (((Students.AdmissionNo)=" & cboStudent.SelectedValue & ") AND ((USAAssessmentMaster.AssessmentId)=" & cboAssessment.SelectedValue & ")) " &
                     "ORDER BY USACourseSubject.SlOrder,USACourseSubjectTrial.TrialOrder"

            dtRes = getDataTable(strQry, conSchool, Nothing)

        ElseIf cboTerm.SelectedValue = -9999 And cboSubject.SelectedValue <> -9999 Then
            ' Same query as the branch above, plus a SubjectId filter from cboSubject, so it
            ' covers one subject across all terms with NULL percentages kept as NULL.
            strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,Students.AdmissionNo, Students.Name, Courses.Description As Courses, " &
                     "Divisions.Description As Divisions, Divisions.DivisionID, USACoursePart.CourseId, USACourseSubject.SubjectId, " &
                     "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort, " &
                     "USATrialMaster.TrialId, USATrialMaster.TrialName, USATrialMarkEntryDet.Mark," &
                     "CONVERT(DOUBLE PRECISION, CASE WHEN USATrialMarkEntryDet.MarkInPer IS NULL THEN NULL " &
                     "ELSE CONVERT(VARCHAR, USATrialMarkEntryDet.MarkInPer) END) AS Percentage, USATermMaster.TermId, " &
                     "USATermMaster.TermName,USACourseSubject.SlOrder,USACourseSubjectTrial.TrialOrder" & vbCrLf &
                     "FROM Courses INNER JOIN (USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((Divisions INNER JOIN " &
                     "((Students INNER JOIN USACoursePart ON Students.CourseID = USACoursePart.CourseId) INNER JOIN USATrialMarkEntryDet " &
                     "ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND " &
                     "(Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                     "USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment " &
                     "ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                     "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                     "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON " &
                     "(USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND " &
                     "(USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) ON USASubjectMaster.SubjectId = " &
                     "USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = " &
                     "USACourseSubjectTrial.TrialId) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseId = USACoursePart.CourseId) AND " &
                     "(Courses.CourseID = Students.CourseID) AND (Courses.CourseID = Divisions.CourseID)" & vbCrLf &
                     "WHERE (((Students.AdmissionNo)=" & cboStudent.SelectedValue & ") AND ((USACourseSubject.SubjectId)=" & cboSubject.SelectedValue & ")" &
                     " AND ((USAAssessmentMaster.AssessmentId)=" & cboAssessment.SelectedValue & ")) ORDER BY USACourseSubject.SlOrder,USACourseSubjectTrial.TrialOrder"

            dtRes = getDataTable(strQry, conSchool, Nothing)

        ElseIf (cboTerm.SelectedValue <> -9999 And cboSubject.SelectedValue = -9999) And cboTrial.SelectedValue = -9999 Then
            ' A different join shape from the first two branches. It also requires
            ' USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId, has no
            ' DISTINCT, and uses IIf so that a NULL MarkInPer comes back as 0.
            ' Divisions.Description is selected twice, once aliased as Divisions and once
            ' unaliased.
            strQry = "SELECT USACourseSubject.CourseSubjectId, Students.AdmissionNo, Students.Name, Courses.Description as Courses, " &
                     "Divisions.Description as Divisions, Divisions.Description, Divisions.DivisionID, USACoursePart.CourseId, " &
                     "USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentId, " &
                     "USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialId, USATrialMaster.TrialName, " &
                     "USATrialMarkEntryDet.Mark, IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS Percentage, " &
                     "USATermMaster.TermId, USATermMaster.TermName, USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf &
                     "FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((((Courses INNER JOIN Divisions ON " &
                     "(Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN (Students INNER JOIN " &
                     "USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) " &
                     "AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) INNER JOIN USACoursePart ON " &
                     "Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                     "INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON " &
                     "USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                     "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                     "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USATrialMarkEntry.TrialEntryId = " &
                     "USATrialMarkEntryDet.TrialEntryId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                     "USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) ON " &
                     "USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON " &
                     "USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
                     "WHERE Students.AdmissionNo=" & cboStudent.SelectedValue & " AND USAAssessmentMaster.AssessmentId=" & cboAssessment.SelectedValue & " AND  " &
                     "USATermMaster.TermId=" & cboTerm.SelectedValue & vbCrLf &
                     "ORDER BY USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder"


            dtRes = getDataTable(strQry, conSchool, Nothing)
        ElseIf (cboTerm.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9999) And cboTrial.SelectedValue = -9998 Then
            ' cboTrial.Tag is pasted verbatim inside IN ( ), so it must hold one id or a
            ' comma-separated list of ids, such as "3,5". An empty or null Tag yields "IN ()",
            ' which is not valid SQL. The query also pins the subject and the term.
            strQry = "SELECT USACourseSubject.CourseSubjectId, Students.AdmissionNo, Students.Name, Courses.Description AS Courses, " &
                     "Divisions.Description AS Divisions, Divisions.Description, Divisions.DivisionID, USACoursePart.CourseId, USACourseSubject.SubjectId, " &
                     "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialId, " &
                     "USATrialMaster.TrialName, USATrialMarkEntryDet.Mark, IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS Percentage, " &
                     "USATermMaster.TermId, USATermMaster.TermName, USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf &
                     "FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((((Courses INNER JOIN Divisions ON " &
                     "(Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN (Students INNER JOIN " &
                     "USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) " &
                     "AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) INNER JOIN USACoursePart ON " &
                     "Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                     "INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON " &
                     "USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                     "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                     "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USATrialMarkEntry.TrialEntryId = " &
                     "USATrialMarkEntryDet.TrialEntryId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                     "USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) ON " &
                     "USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON " &
                     "USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
                     "WHERE Students.AdmissionNo=" & cboStudent.SelectedValue & " AND USACourseSubject.SubjectId=" & cboSubject.SelectedValue & " " &
                     "AND USAAssessmentMaster.AssessmentId=" & cboAssessment.SelectedValue & " " &
                     "AND USATrialMaster.TrialId In (" & cboTrial.Tag & ") AND USATermMaster.TermId=" & cboTerm.SelectedValue & vbCrLf &
                     "ORDER BY USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder"


            dtRes = getDataTable(strQry, conSchool, Nothing)
        ElseIf cboTerm.SelectedValue <> -9999 And cboSubject.SelectedValue = -9999 And cboTrial.SelectedValue = -9998 Then
            ' Identical to the previous query except that the SubjectId condition is dropped. The
            ' leading space and the trailing line break plus space do not change the statement.
            strQry = " SELECT USACourseSubject.CourseSubjectId, Students.AdmissionNo, Students.Name, Courses.Description AS Courses, " &
                    "Divisions.Description AS Divisions, Divisions.Description, Divisions.DivisionID, USACoursePart.CourseId, USACourseSubject.SubjectId, " &
                    "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialId, " &
                    "USATrialMaster.TrialName, USATrialMarkEntryDet.Mark, IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS Percentage, " &
                    "USATermMaster.TermId, USATermMaster.TermName, USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf &
                     "FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((((Courses INNER JOIN Divisions ON " &
                     "(Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN (Students INNER JOIN " &
                     "USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) " &
                     "AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) INNER JOIN USACoursePart ON " &
                     "Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                     "INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON " &
                     "USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                     "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                     "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USATrialMarkEntry.TrialEntryId = " &
                     "USATrialMarkEntryDet.TrialEntryId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                     "USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) ON " &
                     "USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON " &
                     "USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
                     "WHERE Students.AdmissionNo=" & cboStudent.SelectedValue & " AND USAAssessmentMaster.AssessmentId=" & cboAssessment.SelectedValue & " " &
                     "AND USATrialMaster.TrialId In (" & cboTrial.Tag & ") AND USATermMaster.TermId=" & cboTerm.SelectedValue & vbCrLf &
                     "ORDER BY USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf &
                    " "

            dtRes = getDataTable(strQry, conSchool, Nothing)


        ElseIf (cboTerm.SelectedValue <> -9999 And cboSubject.SelectedValue = -9999) And cboTrial.SelectedValue <> -9999 Then
            ' Same join and IIf percentage as the other term branches, filtered to a single
            ' TrialId and term across all subjects.
            strQry = "SELECT USACourseSubject.CourseSubjectId, Students.AdmissionNo, Students.Name, Courses.Description as Courses, " &
                   "Divisions.Description as Divisions, Divisions.Description, Divisions.DivisionID, USACoursePart.CourseId, " &
                   "USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentId, " &
                   "USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialId, USATrialMaster.TrialName, " &
                   "USATrialMarkEntryDet.Mark, IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS Percentage, " &
                   "USATermMaster.TermId, USATermMaster.TermName, USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf &
                   "FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((((Courses INNER JOIN Divisions ON " &
                   "(Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN (Students INNER JOIN " &
                   "USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) " &
                   "AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) INNER JOIN USACoursePart ON " &
                   "Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                   "INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON " &
                   "USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                   "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                   "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USATrialMarkEntry.TrialEntryId = " &
                   "USATrialMarkEntryDet.TrialEntryId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                   "USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) ON " &
                   "USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON " &
                   "USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
                   "WHERE Students.AdmissionNo=" & cboStudent.SelectedValue & " AND USAAssessmentMaster.AssessmentId=" & cboAssessment.SelectedValue & " " &
                   "AND USATrialMaster.TrialId=" & cboTrial.SelectedValue & " AND USATermMaster.TermId=" & cboTerm.SelectedValue & vbCrLf &
                   "ORDER BY USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder"

            dtRes = getDataTable(strQry, conSchool, Nothing)


        ElseIf (cboTerm.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9999) And cboTrial.SelectedValue = -9999 Then
            strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,Students.AdmissionNo, Students.Name, Courses.Description As Courses, " &
                    "Divisions.Description As Divisions, Divisions.DivisionID, USACoursePart.CourseId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " &
                    "USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialId, USATrialMaster.TrialName, " &
                    "USATrialMarkEntryDet.Mark,IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS Percentage, " &
                    "USATermMaster.TermId, USATermMaster.TermName,USACourseSubject.SlOrder,USACourseSubjectTrial.TrialOrder" & vbCrLf &
                    "FROM Courses INNER JOIN (USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((Divisions INNER JOIN " &
                    "((Students INNER JOIN USACoursePart ON Students.CourseID = USACoursePart.CourseId) INNER JOIN USATrialMarkEntryDet " &
                    "ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND " &
                    "(Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                    "USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment " &
                    "ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                    "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                    "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON " &
                    "(USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND " &
                    "(USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) ON USASubjectMaster.SubjectId = " &
                    "USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = " &
                    "USACourseSubjectTrial.TrialId) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseId = USACoursePart.CourseId) AND " &
                    "(Courses.CourseID = Students.CourseID) AND (Courses.CourseID = Divisions.CourseID)" & vbCrLf &
                    "WHERE (((Students.AdmissionNo)=" & cboStudent.SelectedValue & ") AND ((USACourseSubject.SubjectId)=" & cboSubject.SelectedValue & " ) " &
                    "AND ((USAAssessmentMaster.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USATermMaster.TermId)=" & cboTerm.SelectedValue &
                    ")) ORDER BY USACourseSubject.SlOrder,USACourseSubjectTrial.TrialOrder"
            dtRes = getDataTable(strQry, conSchool, Nothing)

        ElseIf cboTerm.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9999 Then
            ' Narrowest query, filtered on student, subject, assessment, single trial and term.
            strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,Students.AdmissionNo, Students.Name, Courses.Description As Courses, " &
                    "Divisions.Description As Divisions, Divisions.DivisionID, USACoursePart.CourseId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " &
                    "USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialId, USATrialMaster.TrialName, " &
                    "USATrialMarkEntryDet.Mark, IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS Percentage," &
                    "USATermMaster.TermId, USATermMaster.TermName,USACourseSubject.SlOrder,USACourseSubjectTrial.TrialOrder" & vbCrLf &
                    "FROM Courses INNER JOIN (USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((Divisions INNER JOIN " &
                    "((Students INNER JOIN USACoursePart ON Students.CourseID = USACoursePart.CourseId) INNER JOIN USATrialMarkEntryDet " &
                    "ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND " &
                    "(Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                    "USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment " &
                    "ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                    "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                    "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON " &
                    "(USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND " &
                    "(USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) ON USASubjectMaster.SubjectId = " &
                    "USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = " &
                    "USACourseSubjectTrial.TrialId) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseId = USACoursePart.CourseId) AND " &
                    "(Courses.CourseID = Students.CourseID) AND (Courses.CourseID = Divisions.CourseID)" & vbCrLf &
                    "WHERE (((Students.AdmissionNo)=" & cboStudent.SelectedValue & ") AND ((USACourseSubject.SubjectId)=" & cboSubject.SelectedValue & " ) " &
                    "AND ((USAAssessmentMaster.AssessmentId)=" & cboAssessment.SelectedValue & ") AND (USATrialMaster.TrialId = " & cboTrial.SelectedValue &
                    ") AND ((USATermMaster.TermId)=" & cboTerm.SelectedValue & ")) ORDER BY USACourseSubject.SlOrder,USACourseSubjectTrial.TrialOrder"

            dtRes = getDataTable(strQry, conSchool, Nothing)
        Else
            ' Unlike every other branch, it selects no TrialOrder and sorts by SlOrder alone, so
            ' trials within a subject come back in no fixed order. Percentage keeps NULL like the
            ' first two branches.
            strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,Students.AdmissionNo, Students.Name, Courses.Description As Courses, " &
                     "Divisions.Description As Divisions, Divisions.DivisionID, USACoursePart.CourseId, USACourseSubject.SubjectId, " &
                     "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort, " &
                     "USATrialMaster.TrialId, USATrialMaster.TrialName, USATrialMarkEntryDet.Mark, " &
                     "CONVERT(DOUBLE PRECISION, CASE WHEN USATrialMarkEntryDet.MarkInPer IS NULL THEN NULL " &
                     "ELSE CONVERT(VARCHAR, USATrialMarkEntryDet.MarkInPer) END) AS Percentage, USATermMaster.TermId, " &
                     "USATermMaster.TermName,USACourseSubject.SlOrder" & vbCrLf &
                     "FROM Courses INNER JOIN (USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((Divisions INNER JOIN " &
                     "((Students INNER JOIN USACoursePart ON Students.CourseID = USACoursePart.CourseId) INNER JOIN USATrialMarkEntryDet " &
                     "ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND " &
                     "(Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                     "USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment " &
                     "ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = " &
                     "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON " &
                     "USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON " &
                     "(USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND " &
                     "(USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) ON USASubjectMaster.SubjectId = " &
                     "USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = " &
                     "USACourseSubjectTrial.TrialId) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseId = USACoursePart.CourseId) AND " &
                     "(Courses.CourseID = Students.CourseID) AND (Courses.CourseID = Divisions.CourseID)" & vbCrLf &
                     "WHERE (((Students.AdmissionNo)=" & cboStudent.SelectedValue & ") AND ((USACourseSubject.SubjectId)=" & cboSubject.SelectedValue & " ) " &
                     "AND ((USAAssessmentMaster.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USATermMaster.TermId)=" & cboTerm.SelectedValue & ")) ORDER BY USACourseSubject.SlOrder"

            dtRes = getDataTable(strQry, conSchool, Nothing)
        End If




        ' All header values and the subject-name substitution depend on at least one row. With an
        ' empty result they are skipped, and the viewer is hidden further down.
        If dtRes.Rows.Count > 0 Then

            ' Every row matches the single student in cboStudent, and that student's CourseID is
            ' joined to USACoursePart. The first row's CourseId is therefore used as the course
            ' for the whole result.
            strCouseID = dtRes.Rows(0).Item("CourseId")

            ' Loads the student's subject options for that course, joining each option's own
            ' SubjectId to USASubjectMaster, so SubjectName here is the option subject's name
            ' rather than the course subject's. strQry1 is kept separate so strQry still holds the
            ' main query.
            strQry1 = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId" & vbCrLf &
                  "                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) " & vbCrLf &
                  "                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId " & vbCrLf &
                  "                  WHERE  USACoursePart.CourseId= " & strCouseID & " AND USAStudentOptions.AdmissionNo IN (" & cboStudent.SelectedValue & ")"

            dtRollNo = getDataTable(strQry1, conSchool, Nothing)
            ' Without option rows the names from the main query are left untouched.
            If dtRollNo.Rows.Count > 0 Then

                ' Nested scan of result rows against option rows, with a cost of rows times
                ' options. Each result row takes the name of every option row with the same
                ' CourseSubjectId, so when several options share one CourseSubjectId the last one
                ' read wins.
                For x As Integer = 0 To dtRes.Rows.Count - 1
                    For y As Integer = 0 To dtRollNo.Rows.Count - 1
                        ' Example: a result row with CourseSubjectId 12 and SubjectName from the
                        ' master, plus an option row with CourseSubjectId 12 and a different
                        ' SubjectName, leaves the result row showing the option's name in the
                        ' report.
                        If dtRes.Rows(x)("CourseSubjectId") = dtRollNo.Rows(y).Item("CourseSubjectId") Then
                            dtRes.Rows(x)("SubjectName") = dtRollNo.Rows(y).Item("SubjectName")
                        End If
                    Next
                Next
            End If


            ' Course and division come from the first row, which is consistent because all rows
            ' belong to one student. The label text is passed to the report as it stands.
            strCourse = "Cousre      :   " & dtRes.Rows(0).Item("Courses")
            strDivn = "Division     :   " & dtRes.Rows(0).Item("Divisions")
            ' The term label and the student name are filled only when a specific term was chosen.
            ' In the -9999 branches the rows can span several terms, so no single TermName
            ' applies.
            If cboTerm.SelectedValue <> -9999 Then
                strTerm = "Term  :   " & dtRes.Rows(0).Item("TermName")
                StrName = "Name  :   " & dtRes.Rows(0).Item("Name")
            Else
                ' StrName is not reset here and keeps its initial empty value, so the name also
                ' drops out of the report header.
                strTerm = ""
            End If


        End If
        ' The four radio-button states are turned into "YES"/"NO" strings, because they are handed
        ' to the report as text parameters. They are computed even when there is no data, but used
        ' only in the branch below.
        If rbnSubject.Checked = True Then
            subWise = "YES"
        Else
            subWise = "NO"
        End If
        If rbnAssessment.Checked = True Then
            assmWise = "YES"
        Else
            assmWise = "NO"
        End If

        ' Bar and line are tested separately, so each flag reflects only its own radio button.
        If rbnBar.Checked = True Then
            barGraph = "YES"
        Else
            barGraph = "NO"
        End If

        If rbnLine.Checked = True Then
            lineGraph = "YES"
        Else
            lineGraph = "NO"
        End If

        ' Checked again after the header work, because the report should run only with data. The
        ' same dtRes is both the dataset and the source of the header text.
        If dtRes.Rows.Count > 0 Then
            ' Parameter names are the keys. Hashtable.Add throws on a duplicate key, so each name
            ' may be added once, and its exact spelling (for example "strName" against "StrName")
            ' must match what the report expects.
            Dim hshTable As Hashtable = New Hashtable
            ' School name is the two global name parts joined by a single space, followed by the
            ' place on its own parameter.
            hshTable.Add("StrSchool", gSchoolFirstName + " " + gSchoolSecondName)
            hshTable.Add("StrPlace", gSchoolPlace)
            hshTable.Add("StrCourse", strCourse)
            hshTable.Add("StrDivision", strDivn)
            hshTable.Add("StrTerm", strTerm)
            hshTable.Add("strName", StrName)
            ' The assessment's display text is sent rather than its id, so the report shows the
            ' name seen in the combo.
            hshTable.Add("StrAssessmentType", cboAssessment.Text)
            hshTable.Add("subWise", subWise)
            hshTable.Add("assmWise", assmWise)
            hshTable.Add("barGraph", barGraph)
            hshTable.Add("lineGraph", lineGraph)
            ' Binds dtRes under the dataset name "dsStudentPerfomanceGraph" to the report file
            ' "rdlcStudentPerfomanceGraph.rdlc" together with the parameters. Both names must
            ' match the report definition exactly, including their spelling.
            ViewRpt(rvStudPerGraph, dtRes, "dsStudentPerfomanceGraph", "rdlcStudentPerfomanceGraph.rdlc", hshTable)
            ' The viewer is made visible only after the report has been loaded, so an earlier
            ' hidden state does not persist.
            rvStudPerGraph.Visible = True

        Else
            ' Hiding the viewer keeps an earlier student's graph from staying on screen after a
            ' search that returns nothing.
            rvStudPerGraph.Visible = False
            uMsgE("No Data For Specified Condition")
        End If

    End Sub
End Class
