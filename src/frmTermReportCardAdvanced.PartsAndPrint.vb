' Loads the co-scholastic data for a term report card and then sends the cards to export, print or
' upload. Each part has four loaders: a subject list, a tool list, trial marks and tool marks.
' Each loader builds an Access-style SQL string in the shared strQry field and fills a form-level
' DataTable through getDataTable on conSchool. The queries take their filters from the form's
' controls: course, division, the term list in cbocoScholasticTerm.Tag, the admission numbers in
' strSelCont, and the constants gcnstPart2Id and gcnstPart3Id. ExportOrPrint calls the loaders in
' a fixed order after validation and getData, then chooses an output path from its argument.
Imports System.IO.Compression
Imports Amazon.S3.Transfer
Imports Amazon.S3
Imports eSS.Data
Imports RALLEREL.S3Bucket

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills dtPart2Subjects with the report-card subjects of part 2 for the chosen course and
    ''' terms, one row per distinct trial and subject pair, ordered by the subject's SlOrder and
    ''' then its name.
    ''' </summary>
    Private Sub getPart2Subjects()
        Dim strterm As String
        ' Both branches give the same filter, so either test result builds the same query.
        If (Split(cbocoScholasticTerm.Tag, ",").Length > 1 Or cbocoScholasticTerm.SelectedValue = -9999) Then
            ' The filter ends with one more closing parenthesis than it opens. The extra one
            ' closes the "(((" that starts the WHERE clause, so strterm must stay the last
            ' condition in the query. For example, Tag "3,4" gives
            ' ((USACourseSubjectTrial.TermId)IN(3,4))).
            strterm = "((USACourseSubjectTrial.TermId)IN(" & cbocoScholasticTerm.Tag & "))) "
        Else
            strterm = "((USACourseSubjectTrial.TermId)IN(" & cbocoScholasticTerm.Tag & "))) "
        End If

        ' ReportCardSubject='Y' keeps only subjects marked for the report card. The joins pass
        ' through USACourseSubjectAssessment, so a subject with several assessments pointing to
        ' the same trial would return repeated rows. The de-duplication below removes them.
        strQry = " SELECT USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " &
                 " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " &
                 " INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " &
                 " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " &
                 " ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                 " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") " &
                 " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ReportCardSubject='Y' And " & strterm & " ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
        ' strQry is a shared field and is overwritten by every loader, so it holds only the last
        ' query built.
        dtPart2Subjects = getDataTable(strQry, conSchool, Nothing)
        ' ToTable(True) keeps one copy of each row whose values match in all four columns, in view
        ' order. Two identical TrialId/SubjectId/SubjectName/ShortName rows therefore become one.
        Dim dtNew As DataTable = dtPart2Subjects.DefaultView.ToTable(True)
        dtPart2Subjects.Clear()
        ' The field is pointed at a copy of the distinct table, so later code never sees the
        ' duplicates.
        dtPart2Subjects = dtNew.Copy()

    End Sub

    ''' <summary>
    ''' Fills dtPart2TrialMarks with every part-2 trial mark row for the selected students, division
    ''' and terms, ordered by TermId. Each row carries the mark, percentage, attendance, maximum
    ''' mark, and the term and trial names.
    ''' </summary>
    Private Sub getPart2TrialMarks()
        ' The LEFT JOIN to USAGradeMaster keeps mark rows whose GradeId has no matching grade, and
        ' leaves OverAllGrade null on those rows. strSelCont and the Tag are inserted as-is into
        ' IN lists, so each must be a comma-separated list of values.
        strQry = " SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, " &
                 " USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, " &
                 " USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, " &
                 " USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, " &
                 " USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USAGradeMaster.GradeName AS OverAllGrade, USACourseSubject.SlOrder " &
                 " FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart " &
                 " INNER JOIN (((((USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = " &
                 " USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) " &
                 " INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " &
                 " INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = " &
                 " USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = " &
                 " USACourseSubject.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                 " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) " &
                 " ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " &
                 " WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") And ((USACourseSubjectTrial.TermId) in (" & cbocoScholasticTerm.Tag & ")) And " &
                 " ((USATrialMarkEntryDet.AdmissionNo)in(" & strSelCont & ")) And ((USACoursePart.PartId)=" & gcnstPart2Id & ")) order by USACourseSubjectTrial.TermId"

        ' No distinct pass is applied here, so repeated joins appear as repeated rows.
        dtPart2TrialMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Fills dtPart2Tools with the tools attached to each part-2 trial and subject for the course
    ''' and terms, including the ShowToolInReportCard flag, ordered by ToolOrder and then ToolName.
    ''' </summary>
    Private Sub getPart2Tools()
        Dim strterm As String
        ' Both branches give the same filter. As in the subject query, its final parenthesis
        ' closes the WHERE clause's outer group.
        If (Split(cbocoScholasticTerm.Tag, ",").Length > 1 Or cbocoScholasticTerm.SelectedValue = -9999) Then
            strterm = "((USACourseSubjectTrial.TermId)IN(" & cbocoScholasticTerm.Tag & ")))"
        Else
            strterm = "((USACourseSubjectTrial.TermId)IN(" & cbocoScholasticTerm.Tag & ")))"
        End If

        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " &
                 " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " &
                 " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " &
                 " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                 " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " &
                 " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " &
                 " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " &
                 " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " &
                 " WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & strterm & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        ' ToTable(True) below collapses rows that repeat through multiple assessments, keeping the
        ' first in view order.
        dtPart2Tools = getDataTable(strQry, conSchool, Nothing)
        Dim dtNew As DataTable = dtPart2Tools.DefaultView.ToTable(True)
        dtPart2Tools.Clear()
        dtPart2Tools = dtNew.Copy()
    End Sub

    ''' <summary>
    ''' Fills dtPart2ToolMarks with part-2 trial grades and any tool grades recorded against them,
    ''' for the selected students, division and terms.
    ''' </summary>
    Private Sub getPart2ToolMarks()

        ' USAGradeMaster is INNER JOINed to the trial mark detail, so a trial mark without a
        ' matching grade is dropped. The tool side is attached with LEFT and RIGHT joins, so a
        ' trial mark with no tool entries still appears, with ToolId and ToolGrade null. TermId is
        ' selected twice.
        strQry = " Select USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TermId, USATrialMarkEntryDet.TrialEntryDetId, " &
                 "USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.SubjectId, USACourseSubjectTrial.TrialId, " &
                 " USAGradeMaster.GradeName As OverAllGrade, USACourseSubjectTrialTool.ToolId, USAGradeMaster_1.GradeName As ToolGrade ,USACourseSubjectTrial.TermId " &
                 " FROM ((((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                 " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry On USACourseSubjectTrial.CourseSubjectTrialId = " &
                 " USATrialMarkEntry.CourseSubjectTrialId) On (USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId) And (USACourseSubject.CourseSubjectId = " &
                 " USATrialMarkEntry.CourseSubjectId)) INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = " &
                 " USATrialEntryBy.TrialEntryId) INNER JOIN ((USAGradeMaster INNER JOIN USATrialMarkEntryDet On USAGradeMaster.GradeId = " &
                 " USATrialMarkEntryDet.GradeId) LEFT JOIN (USACourseSubjectTrialTool RIGHT JOIN (USAToolMarkEntryDet " &
                 " LEFT JOIN USAGradeMaster As USAGradeMaster_1 On USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) On " &
                 " USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) On " &
                 " USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) On USATrialMarkEntry.TrialEntryId = " &
                 " USATrialMarkEntryDet.TrialEntryId WHERE (((USATrialMarkEntryDet.AdmissionNo) In (" & strSelCont & ")) And ((USACourseSubjectTrial.TermId) In (" & cbocoScholasticTerm.Tag & ")) And ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") And ((USACoursePart.PartId)=" & gcnstPart2Id & "));"
        dtPart2ToolMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Same as getPart2Subjects but for the part identified by gcnstPart3Id, filling
    ''' dtPart3Subjects.
    ''' </summary>
    Private Sub getPart3Subjects()
        Dim strterm As String
        ' Both branches give the same filter. Its extra closing parenthesis ends the WHERE
        ' clause's outer group, so it must remain the last condition.
        If (Split(cbocoScholasticTerm.Tag, ",").Length > 1 Or cbocoScholasticTerm.SelectedValue = -9999) Then
            strterm = "((USACourseSubjectTrial.TermId)IN(" & cbocoScholasticTerm.Tag & "))) "
        Else
            strterm = "((USACourseSubjectTrial.TermId)IN(" & cbocoScholasticTerm.Tag & "))) "
        End If

        strQry = " Select USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " &
                 " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " &
                 " INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " &
                 " On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " &
                 " On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                 " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") " &
                 " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ReportCardSubject='Y' " &
                 " And " & strterm & " ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "

        ' The distinct pass below removes repeated subject and trial pairs produced by multiple
        ' assessments.
        dtPart3Subjects = getDataTable(strQry, conSchool, Nothing)
        Dim dtNew As DataTable = dtPart3Subjects.DefaultView.ToTable(True)
        dtPart3Subjects.Clear()
        dtPart3Subjects = dtNew.Copy()
    End Sub

    ''' <summary>
    ''' Fills dtPart3TrialMarks with part-3 trial mark rows for the selected students, division and
    ''' terms. The query is a single multi-line string literal, and the interpolated values are
    ''' concatenated into it.
    ''' </summary>
    Private Sub getPart3TrialMarks()

        ' DISTINCT removes repeated rows here at the database, instead of a DataTable pass
        ' afterwards. AdmissionNo is selected twice. There is no ORDER BY, so row order is
        ' whatever the database returns.
        strQry = "Select DISTINCT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, 
                  USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, 
                  USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, 
                  USATrialMaster.TrialName, USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USACourseSubject.SlOrder, 
                  USAGradeMaster.GradeName AS OverAllGrade, USATrialMarkEntryDet.AdmissionNo
                  FROM USATrialMaster INNER JOIN ((USATermMaster INNER JOIN (USASubjectMaster 
                  INNER JOIN (USACoursePart INNER JOIN ((USATrialMarkEntry 
                  INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) 
                  INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) 
                  ON USATermMaster.TermId = USACourseSubjectTrial.TermId) INNER JOIN ((USATrialMarkEntryDet 
                  INNER JOIN USATrialEntryBy ON USATrialMarkEntryDet.TrialEntryId = USATrialEntryBy.TrialEntryId) 
                  LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = 
                  USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                  WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USATrialMarkEntryDet.AdmissionNo)in(" & strSelCont & ")) 
                  AND ((USACourseSubjectTrial.TermId) IN(" & cbocoScholasticTerm.Tag & ")));"

        ' Unlike the part-2 trial marks, these rows are not sorted by TermId.
        dtPart3TrialMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Same as getPart2Tools but for part 3, filling dtPart3Tools with tools per trial and subject
    ''' and their report-card visibility flag.
    ''' </summary>
    Private Sub getPart3Tools()
        Dim strterm As String
        ' Both branches give the same filter, whose final parenthesis closes the WHERE clause's
        ' opening group.
        If (Split(cbocoScholasticTerm.Tag, ",").Length > 1 Or cbocoScholasticTerm.SelectedValue = -9999) Then
            strterm = "((USACourseSubjectTrial.TermId)IN(" & cbocoScholasticTerm.Tag & ")))"
        Else
            strterm = "((USACourseSubjectTrial.TermId)IN(" & cbocoScholasticTerm.Tag & ")))"
        End If

        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " &
                " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " &
                " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " &
                " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " &
                " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " &
                " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " &
                " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " &
                " WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & strterm & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        ' Duplicates from multiple assessments are removed by the ToTable(True) pass that follows.
        dtPart3Tools = getDataTable(strQry, conSchool, Nothing)
        Dim dtNew As DataTable = dtPart3Tools.DefaultView.ToTable(True)
        dtPart3Tools.Clear()
        dtPart3Tools = dtNew.Copy()
    End Sub

    ''' <summary>
    ''' Fills dtPart3ToolMarks with part-3 trial grades paired with tool grades for the selected
    ''' students, division and terms, including PartId and TermId.
    ''' </summary>
    Private Sub getPart3ToolMarks()

        ' Every join here is INNER, so a row appears only when the trial mark has a grade, a tool
        ' mark entry exists, and that tool mark has a grade. This differs from the part-2 tool
        ' query, which keeps trial marks that have no tool marks. The WHERE clause uses
        ' unqualified DivisionId, AdmissionNo and PartId, so each of those names must appear in
        ' only one joined table.
        strQry = " SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " &
                 "USAGradeMaster.GradeName AS OverAllGrade, USAGradeMaster_1.GradeName AS ToolGrade, USACoursePart.PartId,USACourseSubjectTrial.TermId  " &
                 " FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN " &
                 " (((USAGradeMaster INNER JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId) " &
                 " INNER JOIN (((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = " &
                 " USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN (USAToolMarkEntryDet " &
                 " INNER JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) " &
                 " ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON " &
                 " (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) And " &
                 " (USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId)) " &
                 " INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON " &
                 " USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " &
                 " (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) And (USACourseSubject.CourseSubjectId = " &
                 " USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE USACourseSubjectTrial.TermId in (" & cbocoScholasticTerm.Tag & ") And DivisionId=" & cboDivision.SelectedValue & "  And AdmissionNo IN (" & strSelCont & ") And PartId=" & gcnstPart3Id

        dtPart3ToolMarks = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Loads all report-card data and then routes output by val. "E" exports, "eSSOnline" exports
    ''' and uploads to the online service, and "U" exports and then reports the upload status. Any
    ''' other value, such as "P", prints through export(True, "P"). Nothing is loaded or output
    ''' unless isValidExport returns true.
    ''' </summary>
    Private Sub ExportOrPrint(ByVal val As String)
        ' These logo paths are built from gDataPath before getPath refreshes it below.
        CbscLogoPath = gDataPath & "LOGOS\USACBSELogo"
        schoolLogoPath = gDataPath & "LOGOS\USALogo"
        signaturePath = gDataPath & "LOGOS\Signature"
        ' The four address parameters are joined with single spaces, so an empty parameter leaves
        ' a double space in address1.
        address1 = getParams("USA_ADDRESS1", conReg, Nothing)
        address1 = address1 & " " & getParams("USA_ADDRESS2", conReg, Nothing)
        address1 = address1 & " " & getParams("USA_ADDRESS3", conReg, Nothing)
        address1 = address1 & " " & getParams("USA_ADDRESS4", conReg, Nothing)
        getClassTeacherDetails()

        If isValidExport() Then
            saveFormValues()
            ' gDataPath is refreshed before dbStudentstr is built, so the student register
            ' reference uses the current path.
            gDataPath = getPath()
            dbStudentstr = "[" & gDataPath & "Register.mdb;pwd=DB_PASSWORD].studentRegister"

            ' getData runs before the co-scholastic loaders. Its result is checked later through
            ' noData.
            getData()


            If chkShowCo_Scholastic_Subjects.Checked Then
                ' Runs before the part loaders, which all read their term list from
                ' cbocoScholasticTerm.Tag.
                getCo_Scholastic_TermId()

                getPart2Subjects()
                getPart2TrialMarks()
                getPart3Subjects()
                getPart3TrialMarks()

                ' Tool lists and tool marks are loaded only when both the co-scholastic box and
                ' the tools box are checked.
                If chkShowTools.Checked Then
                    getPart2Tools()
                    getPart2ToolMarks()
                    getPart3Tools()
                    getPart3ToolMarks()
                End If
            End If

            ' When noData is set, nothing is exported and focus moves to the student selection
            ' button.
            If Not noData Then

                If val = "E" Then
                    export(False, "E")

                ElseIf val = "eSSOnline" Then
                    ' Clearing the upload folder and the Excel staging folder first means the
                    ' export writes into empty folders, so earlier files are not uploaded again.
                    If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\") Then
                        FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If

                    If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TermReportCard\Excel\") Then
                        FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TermReportCard\Excel\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If

                    export(False, "eSSOnline")

                    ' uploadStatus is set to 1 only on a successful upload here. The following
                    ' check reads uploadStatus, so a value already set elsewhere, for example by
                    ' uploaded(), also counts as success.
                    blnSuccessUpload = uploadtoeSSOnline(strFileActionKey)
                    If blnSuccessUpload Then
                        uploadStatus = 1
                    End If
                    ' On success, the progress controls are shown at 100 % and the Excel staging
                    ' folder is cleared again. On failure, the service response is shown and the
                    ' method leaves without any clean-up.
                    If uploadStatus > 0 Then
                        ' UpdateParams and startTimer run only after a successful upload, before
                        ' the progress display is shown.
                        UpdateParams("z†‰‰|z‹")
                        startTimer()
                        lblProgressPercentage.Visible = True
                        lblStudCount.Visible = True
                        pgbTermRC.Visible = True
                        lblProgressPercentage.Text = "100 %"
                        uMsgI("Term Report Card -Multiple uploading completed")


                        If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TermReportCard\Excel\") Then
                            FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TermReportCard\Excel\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                        End If
                    Else
                        showFailedMessage(strOnlineResponse)
                        Exit Sub
                    End If

                ElseIf val = "U" Then
                    ' Both local output folders are deleted after export returns, whether or not
                    ' the upload succeeded.
                    export(False, "U")
                    If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TermReportCard") Then
                        System.IO.Directory.Delete("C:\SCPRN\TermReportCard", True)
                    End If
                    If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard") Then
                        System.IO.Directory.Delete("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard", True)
                    End If
                    ' uploadStatus is not set in this branch; its value comes from earlier code,
                    ' such as uploaded(), and decides which message is shown.
                    If uploadStatus > 0 Then
                        uMsgI("Term Report Card-Multiple uploading completed")
                    Else
                        uMsgI("Termt Report Card-Multiple Upload Failed")
                    End If
                    Exit Sub
                Else
                    ' Any val other than "E", "eSSOnline" or "U" reaches this print path.
                    export(True, "P")
                    Exit Sub
                End If
            Else
                btnSelStudents.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the shared uploadStatus flag to 1, which the "eSSOnline" and "U" branches of
    ''' ExportOrPrint then read as a successful upload.
    ''' </summary>
    Public Sub uploaded()
        uploadStatus = 1
    End Sub



    Private Sub logoDetails()

    End Sub
End Class
