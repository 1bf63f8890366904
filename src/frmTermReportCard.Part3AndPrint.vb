' Builds the co-scholastic Part 3 data for the term report card and runs the chosen output
' (export, print or one of two upload modes). Each getPart3 method builds a SQL string from the
' form's selections: the course and division combos, the co-scholastic term combo's value and its
' Tag, and the selected admission numbers in strSelCont. It loads the result into a form-level
' DataTable for export to read. ExportOrPrint sets paths and the address, validates, saves
' settings and loads the base data. When co-scholastic subjects are shown, it fills the Part 2 and
' Part 3 tables after resolving term ids, then branches on the requested mode.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb
Imports Newtonsoft.Json

Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the Part 3 report-card subjects of the selected course together with their trials for
    ''' one term. When the term combo holds either of the two negative special values, the first
    ''' term's id is used instead. Rows are ordered by SlOrder and then by subject name.
    ''' </summary>
    Private Sub getPart3Subjects()

        Dim strTerm As String

        If cbocoScholasticTerm.SelectedValue = -9998 Or cbocoScholasticTerm.SelectedValue = -9999 Then
            ' The trailing "))" closes the parenthesis opened after WHERE, so strTerm has to stay
            ' the last condition in the query.
            strTerm = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "

        Else
            strTerm = "((USACourseSubjectTrial.TermId)=" & cbocoScholasticTerm.SelectedValue & ")) "
        End If

        ' Because every join is an inner join, a subject with no assessment or trial rows is left
        ' out. A subject with several trials in the term appears once per trial.
        strQry = " Select USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " _
            & " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " _
            & " INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " _
            & " On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " _
            & " On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
            & " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
            & " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") " _
            & " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseSubject.ReportCardSubject)='Y') And " & strTerm _
            & " ORDER BY  USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
        dtPart3Subjects = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Loads the trial marks of the selected students in the selected division for every term id
    ''' listed in the term combo's Tag. The Tag is used as a comma-separated list inside IN. The
    ''' grade table is left-joined, so marks with no grade still come back, with a null
    ''' OverAllGrade. The course is not filtered here, only the part, division and students.
    ''' </summary>
    Private Sub getPart3TrialMarks()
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

        dtPart3TrialMarks = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Loads the tools set up for each Part 3 trial of the course, with their show-in-report-card
    ''' flag, ordered by ToolOrder and then tool name. The tool layout comes from a single term. If
    ''' the Tag lists more than one id, for example "3,4", which splits into two items, the first
    ''' term is used. Otherwise the Tag's single id is used, so a Tag of "4" gives term 4.
    ''' </summary>
    Private Sub getPart3Tools()
        Dim strTerm As String
        If (Split(cbocoScholasticTerm.Tag, ",").Length > 1 Or cbocoScholasticTerm.SelectedValue = -9999) Then
            strTerm = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"
        Else
            ' Reached only when the Tag splits into a single item, so the equality comparison gets
            ' exactly one id.
            strTerm = "((USACourseSubjectTrial.TermId)=" & cbocoScholasticTerm.Tag & "))"
        End If
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " _
            & " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " _
            & " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " _
            & " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " _
            & " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " _
            & " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
            & " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " _
            & " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " _
            & " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " _
            & " WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & strTerm _
            & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        dtPart3Tools = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Loads each selected student's tool grades with the trial's overall grade, for every term in
    ''' the Tag. The grade table is joined twice: under its own name for the trial grade and as
    ''' USAGradeMaster_1 for the tool grade. Both are inner joins, so a row needs both grades to
    ''' appear.
    ''' </summary>
    Private Sub getPart3ToolMarks()
        strQry = " SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId," _
            & " USACourseSubjectTrial.TrialId, USAGradeMaster.GradeName AS OverAllGrade," _
            & " USAGradeMaster_1.GradeName AS ToolGrade, USACoursePart.PartId,USACourseSubjectTrial.TermId  " _
            & " FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN " _
            & " (((USAGradeMaster INNER JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId) " _
            & " INNER JOIN (((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = " _
            & " USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId =" _
            & " USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN (USAToolMarkEntryDet " _
            & " INNER JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) " _
            & " ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON " _
            & " (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) And " _
            & " (USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId)) " _
            & " INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON " _
            & " USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " _
            & " (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) And (USACourseSubject.CourseSubjectId = " _
            & " USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" _
            & " WHERE USACourseSubjectTrial.TermId in (" & cbocoScholasticTerm.Tag & ") And DivisionId=" & cboDivision.SelectedValue _
            & "  And AdmissionNo IN (" & strSelCont & ") And PartId=" & gcnstPart3Id

        dtPart3ToolMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' val picks the output: "E" exports, "eSSOnline" exports and uploads, "U" exports and reports
    ''' the upload status, and any other value prints.
    ''' </summary>
    Private Sub ExportOrPrint(ByVal val As String)
        ' These paths use gDataPath as it stands on entry; gDataPath is reassigned from getPath()
        ' further down, after they are built.
        CbscLogoPath = gDataPath & "LOGOS\" & "USACBSELogo"
        schoolLogoPath = gDataPath & "LOGOS\" & "USALogo"
        signaturePath = gDataPath & "LOGOS\" & "Signature"
        ' The four address parameters are joined with single spaces, so an empty parameter leaves
        ' a doubled space.
        address1 = getParams("USA_ADDRESS1", conReg, Nothing)
        address1 += " " & getParams("USA_ADDRESS2", conReg, Nothing)
        address1 += " " & getParams("USA_ADDRESS3", conReg, Nothing)
        address1 += " " & getParams("USA_ADDRESS4", conReg, Nothing)


        getClassTeacherDetails()

        ' An invalid selection stops here, before form values are saved or any data is queried.
        If isValidExport() = False Then Exit Sub

        saveFormValues()
        gDataPath = getPath()
        ' Refers to the studentRegister table inside Register.mdb in the data folder, using the
        ' bracketed external-database form that Jet SQL accepts.
        dbStudentstr = "[" & gDataPath & "Register.mdb;pwd=<db-password>].studentRegister"
        getData()

        ' Term ids are resolved first because the Part 2 and Part 3 queries read the term combo.
        ' Tool tables are loaded only when tools are shown as well.
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            getCo_Scholastic_TermId()
            getPart2Subjects()
            getPart2TrialMarks()
            getPart3Subjects()
            getPart3TrialMarks()
            If chkShowTools.Checked = True Then
                getPart2Tools()
                getPart2ToolMarks()
                getPart3Tools()
                getPart3ToolMarks()
            End If
        End If

        If noData = False Then
            If val = "E" Then
                export(False, "E")
            ElseIf val = "eSSOnline" Then

                ' Clears this installation's upload folder and the local Excel folder before
                ' exporting, so only files from this run are uploaded.
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\") Then
                    FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If

                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TermReportCard\Excel\") Then
                    FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TermReportCard\Excel\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If

                export(False, "eSSOnline")

                lblProgressPercentage.Visible = True
                lblProgressPercentage.Text = "uploading started..."
                ' uploadStatus is only set here, never cleared, so a positive value set earlier,
                ' for example by uploaded(), also leads to the completed branch.
                blnSuccessUpload = uploadtoeSSOnline(strFileActionKey)

                If blnSuccessUpload = True Then
                    uploadStatus = 1
                End If

                If uploadStatus > 0 Then
                    UpdateParams("z†‰‰|z‹")
                    startTimer()
                    lblStudCount.Visible = True
                    lblProgressPercentage.Visible = True
                    pgbTermRC.Visible = True
                    lblProgressPercentage.Text = "uploading completed"
                    uMsgI("Term Report Card uploading completed")
                    ' The Excel folder is removed again only after success; after a failure it
                    ' stays in place.
                    If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TermReportCard\Excel\") Then
                        FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TermReportCard\Excel\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If
                Else
                    lblProgressPercentage.Text = "uploading failed"
                    ' Shows the response text kept from the upload attempt.
                    showFailedMessage(strOnlineResponse)
                End If

            ElseIf val = "U" Then
                ' The local working folders are deleted whatever the outcome. The message then
                ' depends on uploadStatus, which uploaded() sets to 1.
                export(False, "U")
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TermReportCard") Then
                    System.IO.Directory.Delete("C:\LORRATRA\TermReportCard", True)
                End If
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\uploadTermReportCard") Then
                    System.IO.Directory.Delete("C:\LORRATRA\TOWEB\RALLEREL\uploadTermReportCard", True)
                End If
                If uploadStatus > 0 Then
                    uMsgI("Term Report Card uploading completed")
                Else
                    uMsgI("Term Report Card Upload Failed")
                End If

            Else
                ' Print mode is the only call that passes True as export's first argument.
                export(True, "P")
            End If
        Else
            ' Shown when noData is set after getData, and focus goes back to student selection.
            uMsgE("Mark Entry not generated")
            btnSelStudents.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Marks the upload as done; the "U" and "eSSOnline" branches read any value above 0 as
    ''' success.
    ''' </summary>
    Sub uploaded()
        uploadStatus = 1
    End Sub

    ''' <summary>
    ''' Converts a processed count into a whole percentage with ourRound, for example 30 of 120
    ''' gives 25, so the bar shows 25 and the label shows "25%".
    ''' </summary>
    Private Sub setProgressBar(totCnt As Long, curTot As Decimal)
        Dim intProgress As Decimal

        ' A totCnt of 0 makes this Decimal division throw DivideByZeroException.
        intProgress = ourRound(curTot / totCnt * 100)
        ' ProgressBar.Value throws ArgumentOutOfRangeException outside the bar's Minimum to
        ' Maximum range, so the percentage has to fit that range.
        pgbTermRC.Value = intProgress
        lblProgressPercentage.Text = ourRound(intProgress) & "%"
    End Sub
End Class
