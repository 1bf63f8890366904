' Builds the trial mark report grid for the chosen course, term, part, divisions, subjects,
' assessments and trials. FillGrid first resets the form's shared tables and hashtables, then
' composes one Access-style query that joins the subject and trial structure to student marks and
' to per-trial converted totals, and tidies the result into dt. It converts each mark by the
' selected mode (actual mark, scaled to lblConvertMaxMark, or weightage) and works out a total
' mark per trial. It then lays out the grid columns, whose positions are recorded in htTrial and
' htTrial2, and fills one grid row per student, with red division header rows between divisions.
' Finally it sets the form-level flags and captions and saves the form settings.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms
Imports eSSOnline
Imports System.Data.SqlClient
Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs every filter combo already bound. The queries read SelectedValue or the
    ''' comma-separated id list in Tag of cboCourse, cboTerm, cboPart, cboSubject, cboAssessment,
    ''' cboTrial and CboDivison, and concatenate those values straight into the SQL text, so each
    ''' Tag must hold a non-empty list of ids. The method replaces dt, dtTrialCount, the shared
    ''' hashtables and tables, and the grid contents.
    ''' </summary>
    Private Sub FillGrid()
        Dim strArr(50) As String
        Dim strSQL, SQL As String
        ' Column widths indexed by grid column. The first seven entries cover the checkbox column
        ' and the six fixed columns. After that come three entries per trial column group and
        ' three per total group, in the same order the columns are created.
        Dim dblArr As New List(Of Double)
        ' Receives the CourseSubjectTrialId of each trial column group, in the same left-to-right
        ' order the groups are laid out in the grid.
        Dim dblColumnCount As New List(Of Integer)
        Dim dr() As DataRow
        Dim i, lngCount As Integer
        Dim intIndex As Integer
        ' Starts with a condition that is true for every row, so each filter below can be appended
        ' with a leading AND whether or not any earlier filter was added.
        Dim strBuildCondition As String = " AND 1=1"

        dt.Clear()
        dt = New DataTable
        chkSelectAll.Checked = False

        dtCoursesubjectId.Clear()
        dtSubject.Clear()
        dtAssessment.Clear()
        dtTotalTrial.Clear()
        dtTrial.Clear()
        ' Every hashtable is cleared before the column layout runs. Hashtable.Add throws when a
        ' key is already present, so keys left over from the previous fill would stop the layout
        ' loops.
        hashTable.Clear()
        htSubject.Clear()
        dtCourseSubjectTrial.Clear()
        dtCopyCourseSubjectTrial.Clear()
        htAssessment.Clear()
        htTrial.Clear()
        htTrial2.Clear()
        htTrialMxmrk.Clear()
        ' Stays False unless dt ends up with rows, where it is set to True before the grid is
        ' built.
        ShowHeaders = False
        TotalMark = 0

        getTrialId()

        Dim drWeightage() As DataRow

        ' Grade bands with MinPercentage, MaxPercentage and GradeName columns. Converted
        ' percentages are matched against these bands to pick a grade in the weightage and
        ' scaled-mark modes.
        Dim dtWeightage As DataTable = getGrade()
        ' Text that replaces marks for students whose Attendance is "A". It is embedded in the SQL
        ' through mdlGeneral.strSQL, then compared against cell values later to colour absentee
        ' cells red.
        Dim strAbsentShortSETT As String = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)

        ' A single chosen subject adds an equality test on CourseSubjectId. Otherwise the id list
        ' held in cboSubject.Tag is used with IN, so the structure rows cover every subject listed
        ' there.
        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            strBuildCondition = strBuildCondition & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        ElseIf cboSubject.SelectedValue <> -9999 Or cboSubject.SelectedValue <> -9998 Then
            strBuildCondition = strBuildCondition & " AND USACourseSubject.CourseSubjectId in (" & cboSubject.Tag & ")"
        End If

        ' Same pattern for assessments: one AssessmentId when a specific item is chosen, otherwise
        ' the IN list from cboAssessment.Tag.
        If cboAssessment.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9998 Then
            strBuildCondition = strBuildCondition & " AND USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue
        ElseIf cboAssessment.SelectedValue = -9999 Or cboAssessment.SelectedValue = -9998 Then
            strBuildCondition = strBuildCondition & " And USACourseSubjectAssessment.AssessmentId IN (" & cboAssessment.Tag & ")"
        End If

        ' Same pattern for trials. The resulting strBuildCondition is spliced into SQL1 between
        ' the term filter and the part filter.
        If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
            strBuildCondition = strBuildCondition & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
        ElseIf cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
            strBuildCondition = strBuildCondition & " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
        End If

        Dim SQL1, SQL2, SQL3 As String

        ' Q1: one row per course-subject-trial for the course, term and part, with max mark,
        ' weightage, trial and assessment names and ordering columns. CourseSubjectId is returned
        ' as CourseSubjectId1 so it does not collide with the CourseSubjectId that Q2 returns.
        SQL1 = _
        "SELECT USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.ShortName, USASubjectMaster.SubjectName,USACourseSubject.SlOrder, USACourseSubjectTrial.MaxMark, USACourseSubject.CourseSubjectId AS CourseSubjectId1, USACourseSubjectAssessment.Weightage , USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USAAssessmentMaster.AssessmentName,USAAssessmentMaster.AssessmentShort,USACourseSubjectAssessment.AssessmentOrder,USACourseSubjectTrial.TrialOrder
                FROM USAAssessmentMaster INNER JOIN (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & strBuildCondition & " AND USACoursePart.PartId=" & cboPart.SelectedValue & " Order By USACourseSubject.SlOrder"

        ' Q2: one row per student mark for students in the selected divisions. When Attendance is
        ' "A", Mark, MarkInPer and GradeName all return the absent text instead. A null Mark
        ' returns an empty string. Later code tells absentees apart by comparing with that same
        ' text.
        SQL2 = "Select Students.DivisionID,Divisions.Description, Divisions.SlOrder AS DivOrder,Students.Name, Students.AdmissionNo, USATrialMarkEntryDet.Attendance, Students.ClassNo, USATrialMarkEntry.TrialEntryId, Students.AdmissionNoActual,Students.GName, USATrialMarkEntryDet.GradeId,IIf([Attendance]=""A""," & mdlGeneral.strSQL(strAbsentShortSETT) & ",IIF(ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark , " &
                "IIf([Attendance]=""A""," & mdlGeneral.strSQL(strAbsentShortSETT) & ",[USATrialMarkEntryDet.MarkInPer]) As MarkInPer, IIf([Attendance]=""A""," & mdlGeneral.strSQL(strAbsentShortSETT) & ",[USAGradeMaster.GradeName]) As GradeName, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, USACourseSubjectTrial.TrialId FROM Divisions INNER JOIN " &
                "((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN (USAGradeMaster RIGHT JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID) WHERE Students.DivisionID In (" & CboDivison.Tag & ") And Students.DivisionID Is Not Null"

        ' Promotion mode changes only SQL3. Its variants keep just assessments whose
        ' ConsiderPromotion is 'y', so the totals count only those assessments.
        If Not chkPromotion.Checked Then

            If rbnConvertToMaxMark.Checked Then

                ' Scaled mode total per student and trial: the sum of Mark / MaxMark ×
                ' lblConvertMaxMark. Example with a label of 50: marks 18/25 and 30/50 give 36 +
                ' 30 = 66. A null mark counts as 0 in Tot_Convertmark, while OLD_Convertmark is ''
                ' when every mark in the group is null.
                SQL3 = "Select USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId," &
                     vbCrLf & "                                  SUM((IIF(ISNULL([USATrialMarkEntryDet].[Mark]),0,[USATrialMarkEntryDet].[Mark]) / [USACourseSubjectTrial].[MaxMark]) * " & lblConvertMaxMark.Text & ") AS Tot_Convertmark," &
                     vbCrLf & "                                  IIF(ISNULL(Sum((([USATrialMarkEntryDet].[Mark] / [USACourseSubjectTrial].[MaxMark]) * " & lblConvertMaxMark.Text & "))),'', Sum((([USATrialMarkEntryDet].[Mark] / [USACourseSubjectTrial].[MaxMark]) *" & lblConvertMaxMark.Text & "))) AS OLD_Convertmark," &
                     vbCrLf & "                                  '' AS TotalGr, '' AS TotalMark, '' AS TotalPer" &
                     vbCrLf & "                                  FROM USATrialMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                  WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")))" &
                     vbCrLf & "                                  GROUP BY USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                  HAVING (((USACourseSubjectTrial.TrialId) In ( " & cboTrial.Tag & ")))"

            ElseIf rbnConToWeightage.Checked Then
                ' Weightage mode total: the sum of Mark / MaxMark × Weightage. Example: 18/25 with
                ' weightage 10 and 30/50 with weightage 20 give 7.2 + 12 = 19.2. TotalGr,
                ' TotalMark and TotalPer come back as empty placeholders and are filled in code
                ' later.
                SQL3 = "SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId," &
                     vbCrLf & "                                     SUM((IIF(ISNULL([USATrialMarkEntryDet].[Mark]),0,[USATrialMarkEntryDet].[Mark]) / [USACourseSubjectTrial].[MaxMark]) * [USACourseSubjectAssessment].[Weightage]) AS Tot_Convertmark," &
                     vbCrLf & "                                    IIF(ISNULL(Sum((([USATrialMarkEntryDet].[Mark] / [USACourseSubjectTrial].[MaxMark]) * [USACourseSubjectAssessment].[Weightage]))),'',Sum((([USATrialMarkEntryDet].[Mark] / [USACourseSubjectTrial].[MaxMark]) * [USACourseSubjectAssessment].[Weightage]))) AS OLD_Convertmark," &
                     vbCrLf & "                                    '' AS TotalGr, '' AS TotalMark, '' AS TotalPer" &
                     vbCrLf & "                                    FROM USATrialMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                    WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")))" &
                     vbCrLf & "                                    GROUP BY USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                    HAVING (((USACourseSubjectTrial.TrialId) In ( " & cboTrial.Tag & ")))"
            Else

                ' Actual mode total is the plain sum of marks for the student and trial, with null
                ' marks counted as 0. Example: 18 and 30 give 48.
                SQL3 = "SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId," &
                     vbCrLf & "                                    SUM(IIF(ISNULL([USATrialMarkEntryDet].[Mark]),0,[USATrialMarkEntryDet].[Mark])) AS Tot_Convertmark," &
                     vbCrLf & "                                    IIF(ISNULL(Sum([USATrialMarkEntryDet].[Mark])),'',Sum([USATrialMarkEntryDet].[Mark])) AS OLD_Convertmark," &
                     vbCrLf & "                                    '' AS TotalGr, '' AS TotalMark, '' AS TotalPer" &
                     vbCrLf & "                                    FROM USATrialMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                    WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")))" &
                     vbCrLf & "                                    GROUP BY USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                    HAVING (((USACourseSubjectTrial.TrialId) In ( " & cboTrial.Tag & ")))"

            End If


            ' Joins structure to marks with LEFT JOINs, so trials with no entered marks still
            ' produce rows. Both Q1 and Q2 carry TrialId and CourseSubjectTrialId, so later code
            ' reads them as Q1.CourseSubjectTrialId and Q2.TrialId, with Q1.TrialId also exposed
            ' as STrialId. ConvertMark attaches by trial and admission number.
            SQL = "Select Q1.*,Q2.*,Q1.TrialId As STrialId,Convertmark.Tot_Convertmark,Convertmark.TotalPer,Convertmark.TotalMark " _
                & " FROM ((" & SQL1 & ")As Q1 " _
                & " left JOIN (" & SQL2 & "  )As Q2 On Q1.CourseSubjectTrialId = Q2.CourseSubjectTrialId)" _
                & " left join (" & SQL3 & ") AS ConvertMark ON (Q2.TrialId = ConvertMark.TrialId) AND (Q2.AdmissionNo = ConvertMark.AdmissionNo)"
        Else
            ' Same three modes as above. These variants add ConsiderPromotion to the SELECT and
            ' the GROUP BY, and require it to be 'y' in the HAVING clause. Because of that filter,
            ' a trial made up only of non-promotion assessments gets no total row.
            If rbnConvertToMaxMark.Checked Then
                SQL3 = "SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion," &
                     vbCrLf & "                                SUM((IIF(ISNULL([USATrialMarkEntryDet].[Mark]),0,[USATrialMarkEntryDet].[Mark]) / [USACourseSubjectTrial].[MaxMark]) * " & lblConvertMaxMark.Text & ") AS Tot_Convertmark," &
                     vbCrLf & "                                '' AS TotalGr, '' AS TotalMark, '' AS TotalPer" &
                     vbCrLf & "                                FROM USATrialMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")))" &
                     vbCrLf & "                                GROUP BY USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion" &
                     vbCrLf & "                                HAVING (((USACourseSubjectTrial.TrialId) In ( " & cboTrial.Tag & ")) AND ((USACourseSubjectAssessment.ConsiderPromotion)='y'))"
            ElseIf rbnConToWeightage.Checked Then
                SQL3 = "SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion," &
                     vbCrLf & "                                     SUM((IIF(ISNULL([USATrialMarkEntryDet].[Mark]),0,[USATrialMarkEntryDet].[Mark]) / [USACourseSubjectTrial].[MaxMark]) * [USACourseSubjectAssessment].[Weightage]) AS Tot_Convertmark," &
                     vbCrLf & "                                    '' AS TotalGr, '' AS TotalMark, '' AS TotalPer" &
                     vbCrLf & "                                    FROM USATrialMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                    WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")))" &
                     vbCrLf & "                                    GROUP BY USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion" &
                     vbCrLf & "                                    HAVING (((USACourseSubjectTrial.TrialId) In ( " & cboTrial.Tag & ")) AND ((USACourseSubjectAssessment.ConsiderPromotion)='y'))"
            Else
                SQL3 = "SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion," &
                     vbCrLf & "                                 SUM(IIF(ISNULL([USATrialMarkEntryDet].[Mark]),0,[USATrialMarkEntryDet].[Mark])) AS Tot_Convertmark," &
                     vbCrLf & "                                    '' AS TotalGr, '' AS TotalMark, '' AS TotalPer" &
                     vbCrLf & "                                    FROM USATrialMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" &
                     vbCrLf & "                                    WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")))" &
                     vbCrLf & "                                    GROUP BY USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion" &
                     vbCrLf & "                                    HAVING (((USACourseSubjectTrial.TrialId) In ( " & cboTrial.Tag & ")) AND ((USACourseSubjectAssessment.ConsiderPromotion)='y'))"
            End If

            ' Same join as the non-promotion path; only the SQL3 text differs.
            SQL = "Select Q1.*,Q2.*,Q1.TrialId As STrialId,Convertmark.Tot_Convertmark,Convertmark.TotalPer,Convertmark.TotalMark " _
                & " FROM ((" & SQL1 & ")As Q1 " _
                & " left JOIN (" & SQL2 & "  )As Q2 On Q1.CourseSubjectTrialId = Q2.CourseSubjectTrialId)" _
                & " left join (" & SQL3 & ") AS ConvertMark ON (Q2.TrialId = ConvertMark.TrialId) AND (Q2.AdmissionNo = ConvertMark.AdmissionNo)"
        End If


        ' P1 lists every student of the course in the selected divisions. Left-joining P2 keeps
        ' students with no marks, as one row of nulls. Each remaining student gets one row per
        ' matched course-subject-trial, ordered by division order, class number and name.
        strSQL = "Select P1.AdmissionNo As AdmissionNo, P1.ClassNo As ClassNo, P1.Name As Name, P1.AdmissionNoActual As AdmissionNoActual, P2.*,'' AS TotalGr" _
                & " FROM(SELECT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.AdmissionNoActual FROM Students" _
                & " WHERE (((Students.CourseID) = " & cboCourse.SelectedValue & ") AND ((Students.DivisionID) Is Not Null)" _
                & " AND ((Students.DivisionID) In (" & CboDivison.Tag & ")))) " _
                & " P1 LEFT JOIN (" & SQL & ") P2 ON P1.AdmissionNo=P2.AdmissionNo" _
                & " ORDER BY P2.DivOrder,P1.ClassNo, P1.Name"

        ' All later steps read dt by column name. The names come from this query's aliases and
        ' from the joined subqueries.
        dt = getDataTable(strSQL, conSchool, Nothing)

        Dim lngDivision As Integer = 0

        If dt.Rows.Count > 0 Then
            ' Students who have no marks come back with a null DivisionID, Description and
            ' DivOrder from P2. The rows are copied, and those three fields are refilled from a
            ' Students–Divisions lookup before being imported back into the emptied dt, which
            ' keeps its columns.
            Dim dtTemp As DataTable = dt.Copy
            dt.Clear()
            Dim dtStudents As DataTable = getDataTable("SELECT  Students.*, Divisions.Description, Divisions.SlOrder AS DivOrder" & vbCrLf _
                                                       & "                                             FROM  Students INNER JOIN" & vbCrLf _
                                                       & "                                             Divisions ON Students.DivisionID = Divisions.DivisionID WHERE (Students.DivisionID) In (" & CboDivison.Tag & ") And Students.DivisionID Is Not Null", conSchool, Nothing)
            For i = 0 To dtTemp.Rows.Count - 1
                ' Matches on AdmissionNo. A dt row whose student is not found in the selected
                ' divisions is not imported, so it drops out of the report.
                Dim drStudent() As DataRow = dtStudents.Select("AdmissionNo = " & dtTemp.Rows(i).Item("AdmissionNo"))
                If drStudent.Length > 0 Then
                    dtTemp.Rows(i).Item("DivisionID") = drStudent(0).Item("DivisionID")
                    dtTemp.Rows(i).Item("Description") = drStudent(0).Item("Description")
                    dtTemp.Rows(i).Item("DivOrder") = drStudent(0).Item("DivOrder")
                    dt.ImportRow(dtTemp.Rows(i))
                End If
            Next
            ' Re-sorts after the division fields are filled, because the SQL ORDER BY used
            ' P2.DivOrder, which was null for students without marks.
            dt.DefaultView.Sort = "DivOrder ASC, ClassNo ASC, Name ASC"

            dt = dt.DefaultView.ToTable

            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1

                    ' Appends the division's full student count to its Description, for use in the
                    ' red header rows. Example: a division of 32 students becomes its description,
                    ' a line break, "(Total Students-", another line break and 32 followed by ")".
                    ' The count is queried again for each dt row.
                    If Not IsDBNull(dt.Rows(i).Item("DivisionID")) Then
                        lngDivision = CInt(dt.Rows(i).Item("DivisionID"))
                        Dim dtTotalStudents As DataTable = getDataTable("SELECT Students.* FROM Students WHERE (DivisionID IN (" & lngDivision & ")) And Students.DivisionID Is Not Null", conSchool, Nothing)
                        dt.Rows(i).Item("Description") = dt.Rows(i).Item("Description") & vbCrLf & "(Total Students-" & vbCrLf & dtTotalStudents.Rows.Count & ")"
                    End If

                Next
            End If

        End If

        ' distinctMaxMark is True only when exactly one non-null MaxMark value appears across dt.
        ' Two different max marks, or none at all, give False.
        Dim dtMM As New DataTable
        dtMM = dt.DefaultView.ToTable(True, "MaxMark")
        Dim dvMM As DataView = dtMM.DefaultView
        dvMM.RowFilter = "MaxMark Is Not NULL"
        dtMM = dvMM.ToTable
        If dtMM.Rows.Count > 0 Then
            If dtMM.Rows.Count > 1 Then
                distinctMaxMark = False
            Else
                distinctMaxMark = True
            End If
        Else
            distinctMaxMark = False
        End If


        ' Weightage mode adds three computed columns per dt row: the mark scaled to the weightage,
        ' its percentage, and the matching grade band. Rows with no structure id or no mark keep
        ' DBNull in these columns.
        If rbnConToWeightage.Checked Then
            Dim weightageMark As Decimal = 0
            Dim weightagePer As Decimal = 0
            If dt.Rows.Count > 0 Then
                dt.Columns.Add("C_WeightageMark")
                dt.Columns.Add("C_WeightagePer")
                dt.Columns.Add("C_WeightageGrade")
                For i = 0 To dt.Rows.Count - 1
                    If Not IsDBNull(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) Then
                        If Not IsDBNull(dt.Rows(i).Item("Mark")) Then
                            If dt.Rows(i).Item("Attendance") <> "A" Then
                                ' Example: Mark 18, MaxMark 25, Weightage 10 gives 7.2. The
                                ' percentage is 7.2 / 10 × 100 = 72, which is passed to ourRound
                                ' before the grade lookup. The mark itself goes through
                                ' getTwoDecimals only after the lookup.
                                weightageMark = dt.Rows(i).Item("Mark") / dt.Rows(i).Item("MaxMark") * dt.Rows(i).Item("Weightage")
                                weightagePer = (weightageMark) / dt.Rows(i).Item("Weightage") * 100
                                weightagePer = ourRound(weightagePer)
                                ' Both band limits are inclusive. If no band contains the
                                ' percentage, C_WeightageGrade stays DBNull.
                                drWeightage = dtWeightage.Select("MinPercentage<=" & weightagePer & " And MaxPercentage>=" & weightagePer)
                                weightageMark = getTwoDecimals(weightageMark)
                                dt.Rows(i).Item("C_WeightageMark") = weightageMark
                                dt.Rows(i).Item("C_WeightagePer") = weightagePer
                                If drWeightage.Count > 0 Then
                                    dt.Rows(i).Item("C_WeightageGrade") = drWeightage(0).Item("GradeName")
                                End If
                            Else
                                ' An absentee row gets the absent text in all three columns. The
                                ' cell-writing code later matches this text to colour those cells
                                ' red.
                                dt.Rows(i).Item("C_WeightageMark") = strAbsentShortSETT
                                dt.Rows(i).Item("C_WeightagePer") = strAbsentShortSETT
                                dt.Rows(i).Item("C_WeightageGrade") = strAbsentShortSETT
                            End If
                        End If
                    End If

                    ' Tot_Convertmark from SQL3 is rounded with getTwoDecimals in place for every
                    ' row that has one.
                    Dim dec As Decimal = 0
                    If Not IsDBNull(dt.Rows(i).Item("Tot_Convertmark")) Then
                        dec = dt.Rows(i).Item("Tot_Convertmark")
                        dt.Rows(i).Item("Tot_Convertmark") = getTwoDecimals(dec)
                    End If
                Next
            End If
        ElseIf rbnConvertToMaxMark.Checked Then
            ' Scaled mode uses the same steps as weightage mode, but scales to lblConvertMaxMark.
            ' Its text is converted implicitly, so it must hold a number.
            Dim sysMaxMark As Decimal = 0
            Dim sysMaxPer As Decimal = 0

            If dt.Rows.Count > 0 Then
                dt.Columns.Add("C_SysMaxMark")
                dt.Columns.Add("C_SysMaxPer")
                dt.Columns.Add("C_SysMaxGrade")
                For i = 0 To dt.Rows.Count - 1

                    If Not IsDBNull(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) Then
                        If Not IsDBNull(dt.Rows(i).Item("Mark")) Then
                            If dt.Rows(i).Item("Attendance") <> "A" Then
                                ' Example with a label of 50: Mark 18 of MaxMark 25 gives 36. The
                                ' percentage is 36 / 50 × 100 = 72 before ourRound and the grade
                                ' band lookup.
                                sysMaxMark = dt.Rows(i).Item("Mark") / dt.Rows(i).Item("MaxMark") * lblConvertMaxMark.Text
                                sysMaxPer = (sysMaxMark) / lblConvertMaxMark.Text * 100
                                sysMaxPer = ourRound(sysMaxPer)
                                drWeightage = dtWeightage.Select("MinPercentage<=" & sysMaxPer & " And MaxPercentage>=" & sysMaxPer)
                                sysMaxMark = getTwoDecimals(sysMaxMark)
                                dt.Rows(i).Item("C_SysMaxMark") = sysMaxMark
                                dt.Rows(i).Item("C_SysMaxPer") = sysMaxPer
                                If drWeightage.Count > 0 Then
                                    dt.Rows(i).Item("C_SysMaxGrade") = drWeightage(0).Item("GradeName")
                                End If
                            Else
                                dt.Rows(i).Item("C_SysMaxMark") = strAbsentShortSETT
                                dt.Rows(i).Item("C_SysMaxPer") = strAbsentShortSETT
                                dt.Rows(i).Item("C_SysMaxGrade") = strAbsentShortSETT
                            End If

                        End If
                    End If

                    Dim dec As Decimal = 0
                    If Not IsDBNull(dt.Rows(i).Item("Tot_Convertmark")) Then
                        dec = dt.Rows(i).Item("Tot_Convertmark")
                        dt.Rows(i).Item("Tot_Convertmark") = getTwoDecimals(dec)
                    End If
                Next
            End If
        ElseIf rbnActualMark.Checked Then
            ' Actual mode adds no computed columns. The mark, MarkInPer and GradeName values from
            ' Q2 are shown as they are, and only the trial totals are rounded.
            For i = 0 To dt.Rows.Count - 1
                Dim dec As Decimal = 0
                If Not IsDBNull(dt.Rows(i).Item("Tot_Convertmark")) Then
                    dec = dt.Rows(i).Item("Tot_Convertmark")
                    dt.Rows(i).Item("Tot_Convertmark") = getTwoDecimals(dec)
                End If
            Next
        End If



        Dim dtTrialId As New DataTable

        ' The structure rows that drive the column layout. They must carry CourseSubjectId,
        ' CourseSubjectTrialId, STrialId, AssessmentId, names, MaxMark, Weightage and order
        ' columns, because the grouping below reads those names.
        dtCoursesubjectId = fillCourseSubject()

        If dtCoursesubjectId.Rows.Count > 0 Then

            ' dtTotalTrial holds one row per distinct assessment, trial and trial name, and each
            ' of its rows later becomes a total column group. dtTrialId holds the distinct trial
            ' ids used for the total mark loop.
            dtTotalTrial = dtCoursesubjectId.DefaultView.ToTable(True, "AssessmentId", "STrialId", "TrialName")

            dtTrialId = dtCoursesubjectId.DefaultView.ToTable(True, "STrialId")


        End If

        Dim SQL4, str4, where As String

        SQL4 = ""
        str4 = " 1 = 1"
        where = ""


        ' SQL4 lists the structure rows that make up each trial's total. In promotion mode only
        ' assessments with ConsiderPromotion 'y' are included, matching the promotion SQL3.
        If chkPromotion.Checked Then

            If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                str4 = str4 & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
            ElseIf cboSubject.SelectedValue = -9999 Then
                ' For -9999 the subject list is rebuilt from the combo's own items, starting at
                ' index 1. Example: items holding ids 11, 12 and 13 after the first item give
                ' "11,12,13". With only the first item present, the list is empty.
                For i = 1 To cboSubject.Items.Count - 1
                    Dim drowSubject As DataRowView = CType(Me.cboSubject.Items(i), DataRowView)

                    If i <> cboSubject.Items.Count - 1 Then
                        where = where & drowSubject.Item("Id") & ","
                    Else
                        where = where & drowSubject.Item("Id")
                    End If
                Next

                str4 = str4 & " AND USACourseSubject.CourseSubjectId IN (" & where & ")"
            ElseIf cboSubject.SelectedValue = -9998 Then
                str4 = str4 & " AND USACourseSubject.CourseSubjectId IN (" & cboSubject.Tag & ")"
            End If

            If cboAssessment.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9998 Then
                str4 = str4 & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue
            Else
                str4 = str4 & " And USACourseSubjectAssessment.AssessmentId IN (" & cboAssessment.Tag & ")"
            End If

            If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                str4 = str4 & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
            Else
                str4 = str4 & " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
            End If

            ' Sorted by subject order, assessment short name and trial name. The totals loop only
            ' filters these rows by trial, so this order does not change any total.
            SQL4 = "SELECT USACourseSubject.CourseSubjectId, USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectTrial.MaxMark, USATrialMaster.TrialName,USACourseSubjectAssessment.AssessmentId, USAAssessmentMaster.AssessmentName,USAAssessmentMaster.AssessmentShort,USACourseSubjectTrial.TrialId As STrialId,USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder, USACourseSubjectAssessment.Weightage,USACourseSubjectAssessment.ConsiderPromotion" & vbCrLf & _
                   "FROM USAAssessmentMaster INNER JOIN (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where " & str4 & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.ConsiderPromotion='y' Order by USACourseSubject.SlOrder,USAAssessmentMaster.AssessmentShort,USATrialMaster.TrialName"
        Else

            If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                str4 = str4 & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
            ElseIf cboSubject.SelectedValue = -9999 Then
                For i = 1 To cboSubject.Items.Count - 1
                    Dim drowSubject As DataRowView = CType(Me.cboSubject.Items(i), DataRowView)

                    If i <> cboSubject.Items.Count - 1 Then
                        where = where & drowSubject.Item("Id") & ","
                    Else
                        where = where & drowSubject.Item("Id")
                    End If
                Next

                str4 = str4 & " AND USACourseSubject.CourseSubjectId IN (" & where & ")"
            ElseIf cboSubject.SelectedValue = -9998 Then
                str4 = str4 & " AND USACourseSubject.CourseSubjectId IN (" & cboSubject.Tag & ")"
            End If

            If cboAssessment.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9998 Then
                str4 = str4 & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue
            Else
                str4 = str4 & " And USACourseSubjectAssessment.AssessmentId IN (" & cboAssessment.Tag & ")"
            End If

            If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                str4 = str4 & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
            Else
                str4 = str4 & " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
            End If

            ' Same query without the ConsiderPromotion filter. When the Tag lists match, its rows
            ' cover the same course subjects and trials as the structure query.
            SQL4 = "SELECT USACourseSubject.CourseSubjectId, USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectTrial.MaxMark, USATrialMaster.TrialName,USACourseSubjectAssessment.AssessmentId, USAAssessmentMaster.AssessmentName,USAAssessmentMaster.AssessmentShort,USACourseSubjectTrial.TrialId As STrialId,USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder, USACourseSubjectAssessment.Weightage,USACourseSubjectAssessment.ConsiderPromotion" & vbCrLf & _
                   "FROM USAAssessmentMaster INNER JOIN (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where " & str4 & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " Order by USACourseSubject.SlOrder,USAAssessmentMaster.AssessmentShort,USATrialMaster.TrialName"
        End If

        Dim dtTotalCoursesubjectId As New DataTable
        Dim dtTemp1 As New DataTable

        dtTotalCoursesubjectId = getDataTable(SQL4, conSchool, Nothing)

        TotalMark = 0
        Dim drr As Integer = dtTotalCoursesubjectId.Rows.Count
        ' For each distinct trial, sums the denominator of its total over the SQL4 rows of that
        ' trial. The sum is written into TotalMark of every dt row with that Q2.TrialId, and the
        ' later percentage divides by it. TotalMark is reset to 0 after each trial.
        For i = 0 To dtTrialId.Rows.Count - 1
            dr = dtTotalCoursesubjectId.Select("STrialId=" & dtTrialId.Rows(i).Item("STrialId"))

            If dr.Count > 0 Then

                If rbnActualMark.Checked Then
                    For j As Integer = 0 To dr.Count - 1
                        ' Actual mode denominator: the sum of MaxMark. Example: two subjects with
                        ' MaxMark 25 and 50 in trial 3 give 75 for every trial 3 row.
                        TotalMark = TotalMark + dr(j).Item("MaxMark")
                    Next

                    For ii As Integer = 0 To dt.Rows.Count - 1
                        If Not IsDBNull(dt.Rows(ii).Item("Q2.TrialId")) Then
                            If dr(0).Item("STrialId") = dt.Rows(ii).Item("Q2.TrialId") Then

                                dt.Rows(ii).Item("TotalMark") = TotalMark

                            End If
                        End If
                    Next

                    ' With a single trial chosen, maxMark keeps that trial's total. The total
                    ' column widths test maxMark against 0.
                    If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                        maxMark = TotalMark
                    End If

                    TotalMark = 0
                ElseIf rbnConvertToMaxMark.Checked Then

                    If chkPromotion.Checked Then
                        ' Scaled mode denominator: lblConvertMaxMark × the number of SQL4 rows for
                        ' the trial. Example: 50 × 2 rows gives 100, so a Tot_Convertmark of 66
                        ' later becomes 66%.
                        TotalMark = CInt(lblConvertMaxMark.Text * dr.Count)
                    Else
                        TotalMark = CInt(lblConvertMaxMark.Text * dr.Count)
                    End If


                    For ii As Integer = 0 To dt.Rows.Count - 1
                        If Not IsDBNull(dt.Rows(ii).Item("Q2.TrialId")) Then
                            If dr(0).Item("STrialId") = dt.Rows(ii).Item("Q2.TrialId") Then
                                dt.Rows(ii).Item("TotalMark") = TotalMark
                            End If
                        End If
                    Next

                    If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                        maxMark = TotalMark
                    End If

                    TotalMark = 0

                ElseIf rbnConToWeightage.Checked Then
                    For j As Integer = 0 To dr.Count - 1
                        ' Weightage mode denominator: the sum of the weightages. Example:
                        ' weightages 10 and 20 give 30, so a Tot_Convertmark of 19.2 later becomes
                        ' 64%.
                        TotalMark = TotalMark + dr(j).Item("Weightage")
                    Next

                    For ii As Integer = 0 To dt.Rows.Count - 1
                        If Not IsDBNull(dt.Rows(ii).Item("Q2.TrialId")) Then
                            If dr(0).Item("STrialId") = dt.Rows(ii).Item("Q2.TrialId") Then
                                dt.Rows(ii).Item("TotalMark") = TotalMark
                            End If
                        End If
                    Next

                    If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                        maxMark = TotalMark
                    End If

                    TotalMark = 0
                End If
            Else
                ' A trial with no SQL4 rows sets maxMark to 0. That zeroes several total column
                ' widths when the header is laid out.
                maxMark = 0
            End If

        Next

        ' Records how many structure rows each trial has. Both columns are added without a type.
        dtTrialCount = New DataTable
        dtTrialCount.Columns.Add("STrialId")
        dtTrialCount.Columns.Add("Count")

        For i = 0 To dtTrialId.Rows.Count - 1
            dr = dtCoursesubjectId.Select("STrialId=" & dtTrialId.Rows(i).Item("STrialId"))
            If dr.Count > 0 Then
                dtTrialCount.Rows.Add()
                dtTrialCount.Rows(dtTrialCount.Rows.Count - 1).Item("STrialId") = dtTrialId.Rows(i).Item("STrialId")
                dtTrialCount.Rows(dtTrialCount.Rows.Count - 1).Item("Count") = dr.Count
            End If
        Next
        ' Everything below runs only when the query returned data. Otherwise the grid is reset and
        ' a message is shown.
        If dt.Rows.Count > 0 Then

            ShowHeaders = True
            Dim lngRecs As Rectangle
            dgvTrialMarkEntryRpt.Columns.Clear()
            ' The checkbox column is inserted at index 0, ahead of the generated columns. Because
            ' of this, each grid column index is one more than its HeaderList position and equals
            ' its dblArr position.
            Dim dgvcbl As New DataGridViewCheckBoxColumn
            dgvTrialMarkEntryRpt.Columns.Insert(0, dgvcbl)
            dgvcbl.HeaderText = ""
            udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 0)

            ' Report options are stored as "YES"/"NO" strings in form fields. This method only
            ' sets them.
            If chkAdmission.Checked Then
                StrAdmissionNo = "YES"
            Else
                StrAdmissionNo = "NO"
            End If

            ' The mode is encoded twice: ConvertToWeight is 3 for weightage, 2 for actual and 1
            ' for scaled, and ConvertToVisible is "W", "A" or "S" for the same modes.
            If rbnConToWeightage.Checked Then
                ConvertToWeight = 3
                ConvertToVisible = "W"
            ElseIf rbnActualMark.Checked Then
                ConvertToWeight = 2
                ConvertToVisible = "A"
            ElseIf rbnConvertToMaxMark.Checked Then
                ConvertToVisible = "S"
                ConvertToWeight = 1
            End If
            If chkMarkOnly.Checked Then
                StrMarkOnly = "YES"
            Else
                StrMarkOnly = "NO"
            End If

            ' The grade is shown whenever chkGrade is checked. The total grade is enabled only
            ' when a single subject and a single trial are both chosen.
            If chkGrade.Checked And (cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998) And cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                StrGrade = "YES"
                StrTotalGrade = "NO"
            ElseIf chkGrade.Checked And (cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998) And cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                StrGrade = "YES"
                StrTotalGrade = "YES"
            ElseIf chkGrade.Checked Then
                StrGrade = "YES"
                StrTotalGrade = "NO"
            Else
                StrGrade = "NO"
                StrTotalGrade = "NO"
            End If

            ' Captions copied from the combo texts. StrDivision takes its text from cboCourse.
            StrAssessement = cboAssessment.Text

            StrDivision = cboCourse.Text
            StrCourse = cboCourse.Text

            StrTerm = cboTerm.Text
            StrTrail = cboTrial.Text
            StrPart = cboPart.Text

            ' StrTotalShown is "Yes" only for a single subject. StrSubject is updated only in that
            ' case, so otherwise it keeps whatever it held before.
            If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                StrSubject = cboSubject.Text
                StrTotalShown = "Yes"
            Else
                StrTotalShown = "No"
            End If

            dgvTrialMarkEntryRpt.Columns(0).Visible = True
            With dgvTrialMarkEntryRpt
                dblArr.Clear()
                ' Widths for grid columns 0–2 (checkbox, TrialEntryId, class number). TrialEntryId
                ' gets 0. The single-subject layout is narrowest, and the default is widest.
                If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                    dblArr.Add(20D)
                    dblArr.Add(0D)
                    dblArr.Add(40D)
                ElseIf chkGrade.Checked Then
                    dblArr.Add(40D)
                    dblArr.Add(0D)
                    dblArr.Add(60D)
                ElseIf chkMarkOnly.Checked Then
                    dblArr.Add(40D)
                    dblArr.Add(0D)
                    dblArr.Add(60D)
                Else
                    dblArr.Add(70D)
                    dblArr.Add(0D)
                    dblArr.Add(100D)
                End If

                ' Header texts for grid columns 1–6, then three per trial group and three per
                ' total group. uDgdfillHeader receives them in this order.
                HeaderList.Clear()
                HeaderList.Add("TrailEnryId")    'total number of columns is 3
                HeaderList.Add("Cl No.")         'in above values as the admission no column is invisible we have taken first 7 columns reading ie 6 columns.


                dblColumnCount.Clear()
                ' Width of the Admn No. column, which shows AdmissionNoActual. It is 0 unless
                ' chkAdmission is checked.
                If chkAdmission.Checked Then
                    If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                        dblArr.Add(40D)
                    ElseIf chkGrade.Checked Then

                        dblArr.Add(60D)
                    ElseIf chkMarkOnly.Checked Then
                        dblArr.Add(60D)
                    Else
                        dblArr.Add(100D)
                    End If
                Else
                    dblArr.Add(0D)
                End If


                ' The Name column gets 300 in every case.
                If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                    dblArr.Add(300D)
                ElseIf chkGrade.Checked Then
                    dblArr.Add(300D)
                ElseIf chkMarkOnly.Checked Then
                    dblArr.Add(300D)
                Else
                    dblArr.Add(300D)
                End If
                ' Columns 5 and 6, which hold AdmissionNo and GName, get width 0. The width loop
                ' below covers only columns 7 and up, so these zeros go to uDgdSetColumnWidthAuto.
                dblArr.Add(0D)
                dblArr.Add(0D)


                Information3List.Clear()
                InformationTrialList.Clear()

                HeaderList.Add("Admn No.")       'Added five as if we add two more columns here then it would conflict with the Mark and Gr columns in loop.
                HeaderList.Add("Name")              'and also the admission columns are hidden at end
                HeaderList.Add("Admn No.Primary")
                HeaderList.Add("GName")
                Dim colcount As Integer
                ' Trial column groups start at grid column 7, right after the checkbox and the six
                ' fixed columns.
                colcount = 6
                colcount = colcount + 1
                If dtCoursesubjectId.Rows.Count > 0 Then

                    ' dtSubject drives the order of the column groups. dtCourseSubjectTrial and
                    ' the other tables are distinct projections kept in form fields.
                    dtSubject = dtCoursesubjectId.DefaultView.ToTable(True, "CourseSubjectId", "SubjectName", "SlOrder", "ShortName")
                    dtAssessment = dtCoursesubjectId.DefaultView.ToTable(True, "CourseSubjectId", "AssessmentId", "AssessmentShort")
                    dtTrial = dt.DefaultView.ToTable(True, "CourseSubjectId", "AssessmentId", "Q1.TrialId")
                    dtCourseSubjectTrial = dtCoursesubjectId.DefaultView.ToTable(True, "CourseSubjectId", "AssessmentId", "STrialId", "SubjectName", "AssessmentShort", "TrialName", "MaxMark", "SlOrder", "AssessmentOrder", "TrialOrder", "Weightage")
                    Dim newCaption As Object = dtCoursesubjectId.Rows(0).Item("MaxMark")
                    ' For each subject, in dtSubject order, every structure row of that subject
                    ' adds three columns: mark, % and grade.
                    For i = 0 To dtSubject.Rows.Count - 1
                        dr = dtCoursesubjectId.Select("CourseSubjectId=" & dtSubject.Rows(i).Item("CourseSubjectId"))

                        lngCount = 0
                        For intAssess As Integer = 0 To dr.Count - 1

                            dblColumnCount.Add(CInt(dr(intAssess).Item("CourseSubjectTrialId")))
                            InformationTrialList.Add(CStr(dr(intAssess).Item("TrialName")))        'this is for header of trial name during print.
                            ' The mark header shows that column's out-of value: the weightage, the
                            ' scaled maximum, or the row's MaxMark, depending on the mode.
                            If rbnConToWeightage.Checked Then
                                HeaderList.Add(dr(intAssess).Item("Weightage"))
                            ElseIf rbnConvertToMaxMark.Checked Then
                                HeaderList.Add(lblConvertMaxMark.Text)
                            Else
                                HeaderList.Add(dr(intAssess).Item("MaxMark"))
                            End If
                            HeaderList.Add("%")
                            HeaderList.Add("   Gr.")
                            ' Maps the CourseSubjectTrialId to the first column of its group.
                            ' Example: a first subject with two trials gets columns 7 and 10, and
                            ' the next group starts at 13. Add throws if an id repeats, so each id
                            ' must appear only once in the structure rows.
                            htTrial.Add(dr(intAssess).Item("CourseSubjectTrialId"), colcount)

                            ' Per-group widths: a grade-only view leaves just the grade column
                            ' wide, a mark-only view leaves just the mark column wide, and
                            ' otherwise all three get 40.
                            If chkGrade.Checked Then
                                dblArr.Add(0D)
                                dblArr.Add(0D)
                                dblArr.Add(115D)
                            ElseIf chkMarkOnly.Checked Then
                                dblArr.Add(115D)
                                dblArr.Add(0D)
                                dblArr.Add(0D)
                            Else
                                dblArr.Add(40D)
                                dblArr.Add(40D)
                                dblArr.Add(40D)
                            End If
                            intIndex = intIndex + 1
                            colcount = colcount + 3
                            lngCount = lngCount + 3
                        Next

                        ' Records how many columns each subject occupies, which is three times its
                        ' structure rows. Example: two trials give 6.
                        hashTable.Add(dtSubject.Rows(i).Item("CourseSubjectId"), lngCount)
                        Information3List.Add(CStr(dtSubject.Rows(i).Item("ShortName")))
                    Next
                    dtTotalSubject = dtSubject.DefaultView.ToTable(True, "SlOrder", "CourseSubjectId", "SubjectName")
                    dtTotalAssessment = dtAssessment.DefaultView.ToTable(True, "AssessmentId", "AssessmentShort")

                    ' An empty filter returns every dtTotalTrial row. Each row adds a total group
                    ' of TotalMark, % and grade.
                    dr = dtTotalTrial.Select("")
                    lngCount = 0
                    For intTTrial As Integer = 0 To dr.Count - 1
                        HeaderList.Add("TotalMark")
                        HeaderList.Add("%")
                        HeaderList.Add("   Gr.")
                        ' Maps STrialId to the first column of its total group. Add throws if
                        ' dtTotalTrial holds the same STrialId under two assessments, so each
                        ' trial must appear in only one row.
                        htTrial2.Add(dr(intTTrial).Item("STrialId"), colcount)
                        ' Widths of the total group are taken from the first matching case. A
                        ' width of 0 collapses the column, and maxMark = 0 zeroes all three.
                        If chkGrade.Checked And (cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998) And (cboTrial.SelectedValue <> -9999 Or cboTrial.SelectedValue <> -9998) Then
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                            dblArr.Add(0D)

                        ElseIf chkGrade.Checked And (cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998) And (cboTrial.SelectedValue <> -9999 Or cboTrial.SelectedValue <> -9998) And maxMark = 0 Then
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                        ElseIf chkGrade.Checked And (cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998) And (cboTrial.SelectedValue <> -9999 Or cboTrial.SelectedValue <> -9998) Then
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                            dblArr.Add(45D)
                        ElseIf chkGrade.Checked Then
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                            dblArr.Add(45D)
                        ElseIf chkMarkOnly.Checked And (cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998) Then
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                        ElseIf chkMarkOnly.Checked And maxMark = 0 Then
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                        ElseIf chkMarkOnly.Checked Then
                            dblArr.Add(45D)
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                        ElseIf (cboTrial.SelectedValue <> -9999 Or cboTrial.SelectedValue <> -9998) And (cboSubject.SelectedValue <> -9999 Or cboSubject.SelectedValue <> -9998) And maxMark = 0 Then
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                        ElseIf cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                            dblArr.Add(0D)
                        Else
                            dblArr.Add(40D)
                            dblArr.Add(40D)
                            dblArr.Add(45D)
                        End If
                        intIndex = intIndex + 1   'this is for colcount in index
                        colcount = colcount + 3
                        lngCount = lngCount + 3      'for dblArr list header widths is needed for all 3 columns and for header list only 1
                    Next

                    Dim arrHeader() As String
                    Dim arrWidth() As Double
                    ' HeaderList and dblArr must grow together. dblArr holds one extra leading
                    ' entry for the checkbox column, so entry i is the width of grid column i.
                    arrHeader = HeaderList.ToArray
                    arrWidth = dblArr.ToArray

                    uDgdfillHeader(dgvTrialMarkEntryRpt, arrHeader)
                    uDgdSetColumnWidthAuto(dgvTrialMarkEntryRpt, arrWidth)
                    udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, 4)
                    udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 2, 3)
                    udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 1)
                    ' Columns from 7 onward are centred, read-only and not sortable. Math.Max
                    ' raises any width of 0 to the column's MinimumWidth.
                    For i = 7 To colcount - 1
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                        .Columns(i).ReadOnly = True
                        .Columns(i).Width = Math.Max(arrWidth(i), .Columns(i).MinimumWidth)
                    Next
                    dgvTrialMarkEntryRpt.Columns(1).ReadOnly = True
                    dgvTrialMarkEntryRpt.Columns(2).ReadOnly = True
                    dgvTrialMarkEntryRpt.Columns(4).ReadOnly = True
                    dgvTrialMarkEntryRpt.Columns(3).ReadOnly = True
                    dgvTrialMarkEntryRpt.Columns(5).ReadOnly = True
                    dgvTrialMarkEntryRpt.Columns(6).ReadOnly = True
                    ' Freezing a DataGridView column also freezes every column to its left, so
                    ' columns 0–4 stay in place while the trial columns scroll.
                    dgvTrialMarkEntryRpt.Columns(0).Frozen = True
                    dgvTrialMarkEntryRpt.Columns(3).Frozen = True
                    dgvTrialMarkEntryRpt.Columns(2).Frozen = True
                    dgvTrialMarkEntryRpt.Columns(4).Frozen = True
                    udgdColumnNotSortable(dgvTrialMarkEntryRpt, 2, 4, 3)
                    dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Bold)
                    lngRecs = dgvTrialMarkEntryRpt.DisplayRectangle
                    ' Repaints a strip at the top of the grid, one quarter of the current header
                    ' height tall, before the header height is fixed at 80 and resizing is
                    ' disabled.
                    lngRecs.Height = dgvTrialMarkEntryRpt.ColumnHeadersHeight / 4
                    dgvTrialMarkEntryRpt.Invalidate(lngRecs)
                    dgvTrialMarkEntryRpt.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    If dgvTrialMarkEntryRpt.Rows.Count > 0 Then dgvTrialMarkEntryRpt.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToFirstHeader)
                    dgvTrialMarkEntryRpt.ColumnHeadersHeight = 80
                    dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Rows.Clear()

                    lngCount = 0
                    ' Row 0 is added before the loop. It becomes either the first division header
                    ' or the first student row.
                    dgvTrialMarkEntryRpt.Rows.Add()
                    Dim dtDivision As DataTable

                    If dt.Rows.Count > 0 Then
                        lngDivision = 0
                        ' Used only to check whether more than one division is selected. Division
                        ' header rows appear only in that case.
                        dtDivision = getDataTable("SELECT DivisionID, Description, SlOrder FROM  Divisions WHERE (DivisionID IN (" & CboDivison.Tag & ")) ORDER BY SlOrder", conSchool, Nothing)
                        For i = 0 To dt.Rows.Count - 1

                            ' Trace for two divisions: row 0 gets the first Description, then
                            ' lngCount becomes 1 and a row is added for the first student. At the
                            ' next division change, a row is added for the header, and the student
                            ' check below adds one more row for the new student.
                            If dtDivision.Rows.Count > 1 Then
                                If lngDivision <> dt.Rows(i).Item("DivisionID") Then

                                    lngDivision = dt.Rows(i).Item("DivisionID")
                                    If lngCount <> 0 Then
                                        lngCount = lngCount + 1
                                        dgvTrialMarkEntryRpt.Rows.Add()
                                    End If
                                    ' A header row shows the division description in the Name
                                    ' column, in red bold, and its checkbox cell is read-only.
                                    dgvTrialMarkEntryRpt.Rows(lngCount).Cells(4).Value = dt.Rows(i).Item("Description")
                                    .Rows(lngCount).Cells(0).ReadOnly = True
                                    .Rows(lngCount).Cells(4).Style.ForeColor = Color.Red
                                    .Rows(lngCount).Cells(4).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 9, FontStyle.Bold)
                                    If lngCount = 0 Then
                                        lngCount = lngCount + 1
                                        dgvTrialMarkEntryRpt.Rows.Add()
                                    End If
                                End If
                            End If

                            ' dt is sorted so that one student's rows are adjacent. A new grid row
                            ' starts only when AdmissionNo changes.
                            If i <> 0 Then
                                If dt.Rows(i).Item("AdmissionNo") <> dt.Rows(i - 1).Item("AdmissionNo") Then
                                    lngCount = lngCount + 1
                                    dgvTrialMarkEntryRpt.Rows.Add()
                                Else
                                    ' For a repeated student, the identity cells are already
                                    ' filled, so execution jumps straight to writing this row's
                                    ' mark group into the same grid row.
                                    GoTo Here
                                End If
                            End If

                            ' Grid columns 1–6 receive TrialEntryId, ClassNo, AdmissionNoActual,
                            ' Name, AdmissionNo and GName. This matches the header order shifted
                            ' one place by the checkbox column.
                            .Rows(lngCount).Cells(1).Value = dt.Rows(i).Item("TrialEntryId")
                            .Rows(lngCount).Cells(5).Value = dt.Rows(i).Item("AdmissionNo")
                            .Rows(lngCount).Cells(2).Value = dt.Rows(i).Item("ClassNo")
                            .Rows(lngCount).Cells(3).Value = dt.Rows(i).Item("AdmissionNoActual")
                            .Rows(lngCount).Cells(4).Value = dt.Rows(i).Item("Name")
                            .Rows(lngCount).Cells(6).Value = dt.Rows(i).Item("GName")

Here:
                            ' Each dt row fills one group located through htTrial: +0 mark, +1
                            ' percentage, +2 grade. Rows with no Q1.CourseSubjectTrialId come from
                            ' students with no marks and fill no group.
                            If rbnConToWeightage.Checked Then
                                If Not IsDBNull(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) Then
                                    ' A value equal to the absent text is shown in red. Percentage
                                    ' and grade cells are otherwise set to black, while null
                                    ' values are written as they are.
                                    If IsDBNull(dt.Rows(i).Item("C_WeightageMark")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("C_WeightageMark")
                                    ElseIf dt.Rows(i).Item("C_WeightageMark") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("C_WeightageMark")
                                    Else

                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("C_WeightageMark")
                                    End If

                                    If IsDBNull(dt.Rows(i).Item("C_WeightagePer")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("C_WeightagePer")
                                    ElseIf dt.Rows(i).Item("C_WeightagePer") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("C_WeightagePer")
                                    Else
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Style.ForeColor = Color.Black

                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("C_WeightagePer")
                                    End If

                                    If IsDBNull(dt.Rows(i).Item("C_WeightageGrade")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("C_WeightageGrade")
                                    ElseIf dt.Rows(i).Item("C_WeightageGrade") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("C_WeightageGrade")
                                    Else
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Style.ForeColor = Color.Black
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("C_WeightageGrade")
                                    End If
                                End If
                            ElseIf rbnConvertToMaxMark.Checked Then

                                ' Scaled mode writes the C_SysMax triple using the same placement
                                ' and colour rules as weightage mode.
                                If Not IsDBNull(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) Then
                                    If IsDBNull(dt.Rows(i).Item("C_SysMaxMark")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("C_SysMaxMark")
                                    ElseIf dt.Rows(i).Item("C_SysMaxMark") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("C_SysMaxMark")
                                    Else
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("C_SysMaxMark")
                                    End If

                                    If IsDBNull(dt.Rows(i).Item("C_SysMaxPer")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("C_SysMaxPer")
                                    ElseIf dt.Rows(i).Item("C_SysMaxPer") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("C_SysMaxPer")
                                    Else
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Style.ForeColor = Color.Black
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("C_SysMaxPer")
                                    End If

                                    If IsDBNull(dt.Rows(i).Item("C_SysMaxGrade")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("C_SysMaxGrade")
                                    ElseIf dt.Rows(i).Item("C_SysMaxGrade") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("C_SysMaxGrade")
                                    Else
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Style.ForeColor = Color.Black
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("C_SysMaxGrade")
                                    End If
                                End If
                            Else

                                ' Actual mode writes Q2's Mark, MarkInPer and GradeName. SQL2
                                ' already replaced these with the absent text for absentees.
                                If Not IsDBNull(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) Then
                                    If IsDBNull(dt.Rows(i).Item("Mark")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("Mark")
                                    ElseIf dt.Rows(i).Item("Mark") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("Mark")
                                    Else
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId"))).Value = dt.Rows(i).Item("Mark")
                                    End If

                                    If IsDBNull(dt.Rows(i).Item("MarkInPer")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("MarkInPer")
                                    ElseIf dt.Rows(i).Item("MarkInPer") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("MarkInPer")
                                    Else
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Style.ForeColor = Color.Black
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(i).Item("MarkInPer")
                                    End If

                                    If IsDBNull(dt.Rows(i).Item("GradeName")) Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("GradeName")
                                    ElseIf dt.Rows(i).Item("GradeName") = strAbsentShortSETT Then
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Style.ForeColor = Color.Red
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("GradeName")
                                    Else
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Style.ForeColor = Color.Black
                                        .Rows(lngCount).Cells(htTrial.Item(dt.Rows(i).Item("Q1.CourseSubjectTrialId")) + 2).Value = dt.Rows(i).Item("GradeName")
                                    End If

                                End If
                            End If

                            ' Writes a student's trial total into the group found through
                            ' htTrial2. The stored TotalPer and TotalGr columns of dt are also
                            ' updated.
                            If Not IsDBNull(dt.Rows(i).Item("Tot_Convertmark").ToString) Or dt.Rows(i).Item("Tot_Convertmark").ToString <> "" Then
                                Dim TotaTotal As Integer
                                Dim TotaPer As Object
                                Dim TotaGrade As String

                                ' Skips to Here1 when the row has no Q2.TrialId, when it repeats
                                ' the previous row's student and trial, or when the previous row
                                ' had no trial and the student is the same. This ensures each
                                ' student and trial pair is totalled once.
                                If i <> 0 Then
                                    If Not IsDBNull(dt.Rows(i).Item("AdmissionNo")) Then

                                        If IsDBNull(dt.Rows(i).Item("Q2.TrialId")) Then
                                            GoTo Here1
                                        ElseIf Not IsDBNull(dt.Rows(i - 1).Item("Q2.TrialId")) Then
                                            If Not (dt.Rows(i).Item("AdmissionNo") <> dt.Rows(i - 1).Item("AdmissionNo") Or dt.Rows(i).Item("Q2.TrialId") <> dt.Rows(i - 1).Item("Q2.TrialId")) Then
                                                GoTo Here1
                                            End If
                                        Else
                                            If Not (dt.Rows(i).Item("AdmissionNo") <> dt.Rows(i - 1).Item("AdmissionNo")) Then
                                                GoTo Here1
                                            End If
                                        End If

                                    End If
                                End If

                                ' The three mode branches run the same steps. They differ only in
                                ' their numbers, because Tot_Convertmark came from that mode's
                                ' SQL3 and TotalMark from that mode's denominator loop.
                                If rbnConvertToMaxMark.Checked Then

                                    If Not IsDBNull(dt.Rows(i).Item("Tot_Convertmark").ToString) And dt.Rows(i).Item("Tot_Convertmark").ToString <> Nothing And Not IsDBNull(dt.Rows(i).Item("Q2.TrialId")) Then
                                        TotaTotal = 0
                                        ' For an absent mark with an empty total and no GradeId,
                                        ' the total becomes 0. When subject, assessment and trial
                                        ' are each a single choice, 0 is shown as both total and
                                        ' percentage, along with findGrade's result for 0.
                                        If dt.Rows(i).Item("Mark") = strAbsentShortSETT And (IsDBNull(dt.Rows(i).Item("Tot_Convertmark").ToString) Or dt.Rows(i).Item("Tot_Convertmark").ToString = "") And IsDBNull(dt.Rows(i).Item("GradeId")) Then
                                            dt.Rows(i).Item("Tot_Convertmark") = TotaTotal

                                            If (cboSubject.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9999) And (cboAssessment.SelectedValue <> -9998) And (cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998) Then

                                                dt.Rows(i).Item("Tot_Convertmark") = TotaTotal

                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                                TotaPer = TotaTotal
                                                dt.Rows(i).Item("TotalPer") = TotaPer
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = TotaPer
                                                TotaGrade = findGrade(TotaPer)
                                                dt.Rows(i).Item("TotalGr") = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                            Else
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                                ' Example: a Tot_Convertmark of 66 against a
                                                ' TotalMark of 100 gives 66%, passed through
                                                ' ourRound twice. The grade comes from findGrade on
                                                ' that value, and the cell shows it through
                                                ' getTwoDecimals.
                                                TotaPer = ourRound((dt.Rows(i).Item("Tot_Convertmark") / dt.Rows(i).Item("TotalMark")) * 100)
                                                TotaPer = ourRound(TotaPer)
                                                dt.Rows(i).Item("TotalPer") = TotaPer
                                                TotaGrade = findGrade(TotaPer)
                                                dt.Rows(i).Item("TotalGr") = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = getTwoDecimals(TotaPer)
                                            End If
                                        ElseIf dt.Rows(i).Item("Tot_Convertmark").ToString <> "" Then
                                            ' This is the usual path when SQL3 supplied a total:
                                            ' show the total, then derive the percentage and grade
                                            ' as above.
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                            TotaPer = ourRound((dt.Rows(i).Item("Tot_Convertmark") / dt.Rows(i).Item("TotalMark")) * 100)
                                            TotaPer = ourRound(TotaPer)
                                            dt.Rows(i).Item("TotalPer") = TotaPer
                                            TotaGrade = findGrade(TotaPer)
                                            dt.Rows(i).Item("TotalGr") = TotaGrade
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = getTwoDecimals(TotaPer)
                                        End If
                                    End If
                                ElseIf rbnConToWeightage.Checked Then
                                    If Not IsDBNull(dt.Rows(i).Item("Tot_Convertmark").ToString) And dt.Rows(i).Item("Tot_Convertmark").ToString <> Nothing And Not IsDBNull(dt.Rows(i).Item("Q2.TrialId")) Then
                                        TotaTotal = 0
                                        ' The weightage branch has the same absent handling. Its
                                        ' totals are in weightage units, so a total of 19.2 out of
                                        ' 30 gives 64%.
                                        If dt.Rows(i).Item("Mark") = strAbsentShortSETT And (IsDBNull(dt.Rows(i).Item("Tot_Convertmark").ToString) Or dt.Rows(i).Item("Tot_Convertmark").ToString = "") And IsDBNull(dt.Rows(i).Item("GradeId")) Then
                                            dt.Rows(i).Item("Tot_Convertmark") = TotaTotal

                                            If (cboSubject.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9999) And (cboAssessment.SelectedValue <> -9998) And (cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998) Then

                                                dt.Rows(i).Item("Tot_Convertmark") = TotaTotal

                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                                TotaPer = TotaTotal
                                                dt.Rows(i).Item("TotalPer") = TotaPer
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = TotaPer
                                                TotaGrade = findGrade(TotaPer)
                                                dt.Rows(i).Item("TotalGr") = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                            Else
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                                TotaPer = ourRound((dt.Rows(i).Item("Tot_Convertmark") / dt.Rows(i).Item("TotalMark")) * 100)
                                                TotaPer = ourRound(TotaPer)
                                                dt.Rows(i).Item("TotalPer") = TotaPer
                                                TotaGrade = findGrade(TotaPer)
                                                dt.Rows(i).Item("TotalGr") = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = getTwoDecimals(TotaPer)
                                            End If
                                        ElseIf dt.Rows(i).Item("Tot_Convertmark").ToString <> "" Then
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                            TotaPer = ourRound((dt.Rows(i).Item("Tot_Convertmark") / dt.Rows(i).Item("TotalMark")) * 100)
                                            TotaPer = ourRound(TotaPer)
                                            dt.Rows(i).Item("TotalPer") = TotaPer
                                            TotaGrade = findGrade(TotaPer)
                                            dt.Rows(i).Item("TotalGr") = TotaGrade
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = getTwoDecimals(TotaPer)
                                        End If
                                    End If
                                ElseIf rbnActualMark.Checked Then
                                    If Not IsDBNull(dt.Rows(i).Item("Tot_Convertmark").ToString) And dt.Rows(i).Item("Tot_Convertmark").ToString <> Nothing And Not IsDBNull(dt.Rows(i).Item("Q2.TrialId")) Then
                                        TotaTotal = 0
                                        ' In actual mode the total is in raw marks. Example: 48
                                        ' out of 75 gives 64%.
                                        If dt.Rows(i).Item("Mark") = strAbsentShortSETT And (IsDBNull(dt.Rows(i).Item("Tot_Convertmark").ToString) Or dt.Rows(i).Item("Tot_Convertmark").ToString = "") And IsDBNull(dt.Rows(i).Item("GradeId")) Then
                                            dt.Rows(i).Item("Tot_Convertmark") = TotaTotal

                                            If (cboSubject.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9999) And (cboAssessment.SelectedValue <> -9998) And (cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998) Then

                                                dt.Rows(i).Item("Tot_Convertmark") = TotaTotal

                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                                TotaPer = TotaTotal
                                                dt.Rows(i).Item("TotalPer") = TotaPer
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = TotaPer
                                                TotaGrade = findGrade(TotaPer)
                                                dt.Rows(i).Item("TotalGr") = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                            Else
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                                TotaPer = ourRound((dt.Rows(i).Item("Tot_Convertmark") / dt.Rows(i).Item("TotalMark")) * 100)
                                                TotaPer = ourRound(TotaPer)
                                                dt.Rows(i).Item("TotalPer") = TotaPer
                                                TotaGrade = findGrade(TotaPer)
                                                dt.Rows(i).Item("TotalGr") = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                                .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = getTwoDecimals(TotaPer)
                                            End If
                                        ElseIf dt.Rows(i).Item("Tot_Convertmark").ToString <> "" Then
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId"))).Value = dt.Rows(i).Item("Tot_Convertmark")
                                            TotaPer = ourRound((dt.Rows(i).Item("Tot_Convertmark") / dt.Rows(i).Item("TotalMark")) * 100)
                                            TotaPer = ourRound(TotaPer)
                                            dt.Rows(i).Item("TotalPer") = TotaPer
                                            TotaGrade = findGrade(TotaPer)
                                            dt.Rows(i).Item("TotalGr") = TotaGrade
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 2).Value = TotaGrade
                                            .Rows(lngCount).Cells(htTrial2.Item(dt.Rows(i).Item("Q2.TrialId")) + 1).Value = getTwoDecimals(TotaPer)
                                        End If
                                    End If
                                End If
                            End If
Here1:
                        Next
                    End If

                End If

            End With

            ' The Select All checkbox is shown only when the grid has rows, which includes
            ' division header rows.
            If dgvTrialMarkEntryRpt.Rows.Count <> 0 Then
                chkSelectAll.Visible = True
            Else
                chkSelectAll.Visible = False
            End If

            ' SMS sending is enabled only when one specific trial is chosen.
            If cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                btnSMS.Enabled = False
            Else
                btnSMS.Enabled = True
            End If

        Else
            ' When no data is found, the grid is cleared and refreshed through initGrid and
            ' refreshGrid before the message is shown.
            ShowHeaders = False
            initGrid()
            refreshGrid()
            dt.Clear()

            Call uMsgE("No Data For Specified Condition")
        End If

        ' Runs whether or not data was found, so the current filter choices are saved either way.
        saveForm_Settings()
    End Sub

End Class
