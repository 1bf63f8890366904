' Gathers report-card data for the selected course, term, division, students and trials, then
' sends it to Excel export, printing, PDF or one of two upload routes. ExportOrPrint is the entry
' point. It loads logo paths, address parameters and class teacher details, validates the form,
' saves settings, and calls getData to fill the form-level DataTables that the layout routines
' read. It dispatches on its mode string only when noData is False. exporting, printing, uploading
' and exportingPdf all pick a layout by the same rules, using assessmentCount, the both-marks
' option and the grade-only checkbox.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel.XlVAlign
Imports Microsoft.Office.Interop.Excel.XlHAlign
Imports System.Data.OleDb
Imports System.Data

Imports System.IO.Directory
Imports Microsoft.Reporting.WinForms
Imports excel = Microsoft.Office.Interop.Excel          ' add .net (Microsoft Excel 14.0 Object Library) reference in Menu "Project"
Imports vb = Microsoft.VisualBasic
Imports Amazon.S3.Model
Imports Amazon.S3.Transfer
Imports Amazon.S3
Imports Amazon
Imports Amazon.Runtime
Imports eSS
Imports Newtonsoft.Json

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the same join three times: subjects through course parts, assessments and trials. Each
    ''' run filters on the selected course, the gcnstPart1Id part, report-card subjects, the trials
    ''' in strSelAssessment and the selected term. strSelAssessment is spliced into IN(...), so it
    ''' must be a non-empty comma-separated list of numeric trial ids. This first query keeps
    ''' ConsiderPromotion='Y' rows, ordered by SlOrder and then subject name.
    ''' </summary>
    Private Sub getSubjects()
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USACourseSubject.SlOrder  " & _
                " FROM (USASubjectMaster INNER JOIN ((USACoursePart  INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN " & _
                "(USAAssessmentMaster  INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON  USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId =  USACourseSubject.SubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =  USACourseSubjectTrial.CourseSubjectAssessmentId" & _
                " WHERE USACoursePart.CourseId=" & Me.cboCourse.SelectedValue & " AND USACoursePart.PartId= " & gcnstPart1Id & " And USACourseSubject.ReportCardSubject='Y'" & _
                "And TrialId in(" & strSelAssessment & ") And TermId=" & Me.cboTerm.SelectedValue & " and ConsiderPromotion='Y' " & _
                " GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
        dtPromotedSubject = getDataTable(strQry, conSchool, Nothing)

        ' Identical to the first query except for ConsiderPromotion='N'. It fills
        ' dtNotPromotedSubject with subjects shown on the card but flagged as not counting toward
        ' promotion.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USACourseSubject.SlOrder  " & _
                " FROM (USASubjectMaster INNER JOIN ((USACoursePart  INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN " & _
                "(USAAssessmentMaster  INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON  USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId =  USACourseSubject.SubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =  USACourseSubjectTrial.CourseSubjectAssessmentId" & _
                " WHERE USACoursePart.CourseId=" & Me.cboCourse.SelectedValue & " AND USACoursePart.PartId= " & gcnstPart1Id & " And USACourseSubject.ReportCardSubject='Y'" & _
                "And TrialId in(" & strSelAssessment & ") And TermId=" & Me.cboTerm.SelectedValue & " and ConsiderPromotion='N' " & _
                " GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
        dtNotPromotedSubject = getDataTable(strQry, conSchool, Nothing)

        ' Adds TrialName and TrialId to the select and the grouping. A promoted subject therefore
        ' yields one row per selected trial it is set up for. For example, a subject entered for
        ' trials 3 and 5 gives two rows, while dtPromotedSubject holds it once.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, 
                  USASubjectMaster.ShortName, USACourseSubject.SlOrder, USATrialMaster.TrialName, USATrialMaster.TrialId
                  FROM USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster 
                  INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) 
                  ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                  INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                  ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                  WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubject.ReportCardSubject)='Y') 
                  AND ((USACourseSubjectTrial.[TrialId]) In (" & strSelAssessment & ")) AND ((USACourseSubjectTrial.[TermId])=" & cboTerm.SelectedValue & ")) AND ConsiderPromotion='Y'
                  GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, 
                  USACourseSubject.SlOrder, USATrialMaster.TrialName, USATrialMaster.TrialId
                  ORDER BY USACourseSubject.SlOrder, USASubjectMaster.SubjectName;"
        dtPromotedSubjectAssessments = getDataTable(strQry, conSchool, Nothing)

    End Sub

    ''' <summary>
    ''' Loads every table the layout routines need. strSelAssessment, strSelCont and the combo
    ''' selections must already be set, because the loaders splice them into their queries. getRank
    ''' runs last, after showBothMark is set from the radio button.
    ''' </summary>
    Private Sub getData()
        getAssessments()
        getStudentDetails()
        getStudMarkDetails()
        getCourseWiseAssessmentCount()
        getStudOptionSubject()
        getGradeType()
        getGraphValues()
        getRemarks()

        getSubjects()


        ' showBothMark mirrors the "both actual and converted" option so later routines can read a
        ' flag instead of the control.
        If rdbBothActualAnConverted.Checked = True Then
            showBothMark = True
        Else
            showBothMark = False
        End If

        getRank()

    End Sub

    ''' <summary>
    ''' Decides newTabulation only when gAcademicYearDesc is at or past gls2019TabulationMethd. For
    ''' earlier years the field keeps whatever value it already had. ExecuteScalar returns Nothing
    ''' when no row matches, so any USATabulationMethod row for the course sets the flag True.
    ''' conSchool must be open for ExecuteScalar to run.
    ''' </summary>
    Private Sub newTabulationUsedCourses()
        If gAcademicYearDesc >= gls2019TabulationMethd Then
            strQry = "SELECT 1 FROM USATabulationMethod WHERE CourseId=?"
            cmd = New OleDbCommand(strQry, conSchool)
            cmd.Parameters.AddWithValue("@CourseId", Me.cboCourse.SelectedValue)
            Dim dRowBT As Object = cmd.ExecuteScalar

            If (dRowBT Is Nothing) = False Then
                Me.newTabulation = True
            Else
                Me.newTabulation = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads remarks for every admission number in strSelCont across the selected trials of the
    ''' current term. Rows come in TrialId order, so a student's remarks appear in trial order.
    ''' </summary>
    Private Sub getRemarks()
        strQry = "SELECT USATrialRemarksEntry.AdmissionNo, USATrialRemarksEntry.TrialRemarks, USATrialRemarksEntry.TrialId, USATrialMaster.TrialName
                  FROM USATrialMaster INNER JOIN USATrialRemarksEntry ON USATrialMaster.TrialId = USATrialRemarksEntry.TrialId
                  WHERE (((USATrialRemarksEntry.AdmissionNo) In (" & Me.strSelCont & ")) AND ((USATrialRemarksEntry.TrialId) In (" & strSelAssessment & ")) AND ((USATrialRemarksEntry.[TermId])=" & Me.cboTerm.SelectedValue & ")) order by USATrialRemarksEntry.TrialId;"
        dtRemarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Returns False when the course has no promotion setting row. Otherwise it turns the stored
    ''' method code into a display label in promotionMethod and sets subjectWisePromotionMethod:
    ''' OverAll clears it, and both Internal variants set it. A code that matches none of the three
    ''' keeps its raw value, leaves the flag unchanged, and still returns True.
    ''' </summary>
    Private Function setPromotionSetting() As Boolean
        Dim dtPromotion As New DataTable
        dtPromotion = getDataTable("SELECT PromotionMethod FROM USACoursePromotionSetting WHERE CourseId=" & Me.cboCourse.SelectedValue, conSchool, Nothing)
        If dtPromotion.Rows.Count > 0 Then
            promotionMethod = dtPromotion.Rows(0)("PromotionMethod")
            If promotionMethod = Val(genumPromotionMethod.proMtOverAll) Then
                promotionMethod = "OverAll"
                subjectWisePromotionMethod = False
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                promotionMethod = "Internal+Terminal"
                subjectWisePromotionMethod = True
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                promotionMethod = "Internal/Terminal"
                subjectWisePromotionMethod = True
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads one student's attendance for the selected division, term and trials into dtAttendance.
    ''' Each call replaces the table, so the caller must read it before moving to the next student.
    ''' </summary>
    Private Sub getStudentAttendance(AdmnNo As Long)
        strQry = "SELECT USAAttendanceMaster.DivisionId, USAAttendanceMaster.MaxDays, USAAttendanceMaster.TermId, 
                  USAAttendanceDet.AdmissionNo, USAAttendanceDet.NoofDays, USAAttendanceDet.AttPercentage, USAAttendanceMaster.TrialId
                  FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId
                  WHERE (((USAAttendanceMaster.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAAttendanceDet.AdmissionNo)=" & AdmnNo & ") AND ((USAAttendanceMaster.TermId)=" & cboTerm.SelectedValue & ") AND ((USAAttendanceMaster.TrialId)IN(" & strSelAssessment & ")))"
        dtAttendance = New DataTable
        dtAttendance = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Loads rank rows for the whole course and term across the selected trials. It joins Students
    ''' so each row carries DivisionID and can be filtered by division.
    ''' </summary>
    Private Sub getRank()
        Dim strRank As String
        Dim rows() As DataRow

        strRank = "SELECT USATrialRankList.CourseId, USATrialRankList.AdmissionNo, USATrialRankList.TrialId,USATrialRankList.TermId, USATrialRankList.DivisionRank, USATrialRankList.CourseRank, USATrialRankList.DivisionPercRank, USATrialRankList.CoursePercRank, Students.DivisionID
                  FROM USATrialRankList INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                  WHERE (((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ")) and TrialId in(" & strSelAssessment & ");"
        dtRank = getDataTable(strRank, conSchool, Nothing)

        Dim strAssessmentArray As String() = strSelAssessment.Split(",")

        ' Both branches exit on the first pass, so studentCount counts only rows for the first
        ' trial in strSelAssessment. For example, with "3,5", 40 course rows for trial 3 and 20 of
        ' them in the chosen division, studentCount is 40 for course-wise rank and 20 otherwise.
        For count As Integer = 0 To UBound(strAssessmentArray)
            If rdbCourseWiseRank.Checked Then
                rows = dtRank.Select("TrialId=" & strAssessmentArray(count))

                studentCount = rows.Length
                Exit For
            Else
                rows = dtRank.Select("DivisionId=" & cboDivision.SelectedValue & " And TrialId=" & strAssessmentArray(count))

                studentCount = rows.Length
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sends values with a fractional part through formatToCurrency and returns whole values
    ''' unchanged, so 45 stays 45 while 45.678 is formatted. Int floors, so -2.5 gives a whole part
    ''' of -3 and a positive difference of 0.5, and it is formatted too.
    ''' </summary>
    Private Function twoDecimal(fig As Decimal) As Decimal
        Dim figure As Double, wholePart As Double
        Dim result As Decimal
        figure = CDbl(fig)
        wholePart = Int(figure)

        If figure - wholePart > 0 Then
            result = formatToCurrency(figure)
        Else
            result = figure
        End If
        Return result
    End Function

    ''' <summary>
    ''' Writes and styles the single cell at rowNum, colNum. Vertical centering is always applied;
    ''' horizontal centering happens only when HAlign is True. rgbColors must hold three
    ''' comma-separated components such as "255,255,255", because all three indexes are read.
    ''' </summary>
    Private Sub setCellValues(xlsheet As excel.Worksheet, rowNum As String, colNum As String, merge As Boolean,
                              bold As Boolean, fontSize As Integer, HAlign As Boolean, val As String, Optional wrap As Boolean = False, Optional rgbColors As String = "", Optional italics As Boolean = False)
        Dim Range As excel.Range
        Range = xlsheet.Cells(rowNum, colNum)
        If merge Then
            Range.Merge()
        End If
        If bold Then
            Range.Font.Bold = True
        End If
        Range.Font.Size = fontSize

        If HAlign Then
            Range.HorizontalAlignment = excel.Constants.xlCenter
        End If
        Range.VerticalAlignment = excel.Constants.xlCenter
        Range.Value = val
        If wrap Then
            Range.WrapText = True
        End If
        Dim rgbColor As String()
        rgbColor = Split(rgbColors, ",")
        ' VB's RGB packs red + green*256 + blue*65536, which is the order Excel's Interior.Color
        ' expects. For example, "0,0,255" gives 16711680, a blue fill.
        Range.Interior.Color = RGB(rgbColor(0), rgbColor(1), rgbColor(2))
        ' Drops this routine's reference to the Range COM object once the cell is done.
        Range = Nothing

    End Sub

    ''' <summary>
    ''' val selects the output: "E" Excel file, "P" print, "eSSOnline" online upload, "U" upload,
    ''' "Pdf" PDF. Any other value loads data and then does nothing.
    ''' </summary>
    Private Sub ExportOrPrint(val As String)

        ' These paths use gDataPath as it stands before getPath reassigns it further down.
        Me.CbscLogoPath = gDataPath & "LOGOS\USACBSELogo"
        Me.schoolLogoPath = gDataPath & "LOGOS\USALogo"
        Me.signaturePath = gDataPath & "LOGOS\Signature"
        Me.address1 = getParams("USA_ADDRESS1", conReg, Nothing)
        Me.address2 = getParams("USA_ADDRESS2", conReg, Nothing)
        Me.address3 = getParams("USA_ADDRESS3", conReg, Nothing)
        Me.address4 = getParams("USA_ADDRESS4", conReg, Nothing)
        getClassTeacherDetails()

        ' Validation runs after the logos and address are loaded. An invalid form exits before
        ' settings are saved or any data is queried.
        If isValidExport() = False Then
            Exit Sub
        End If
        saveFormValues()
        gDataPath = getPath()
        ' Builds the bracketed external-database table reference from the refreshed gDataPath, for
        ' use by queries that read the student register.
        Me.dbStudentstr = "[" & gDataPath & "Register.mdb;pwd=YOUR_DB_PASSWORD].studentRegister"

        getData()

        ' noData is read after getData has run. When it is True, no output routine runs; only the
        ' error is shown and focus moves to the student selection button.
        If Me.noData = False Then
            If val = "E" Then
                exporting()
            ElseIf val = "P" Then
                printing()
            ElseIf val = "eSSOnline" Then
                ' Clears both staging folders before generating, so only files produced in this
                ' run are uploaded.
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\") Then
                    FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\AssessmentReportCard\Excel\") Then
                    FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\AssessmentReportCard\Excel\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
                uploadToeSS("eSSOnline")
                Me.lblStudPer.Visible = True
                Me.lblStudPer.Text = "uploading started..."
                ' This routine only ever raises uploadStatus, so the check below also sees a
                ' success recorded through the public uploaded method.
                Me.blnSuccessUpload = uploadtoeSSOnline(strFileActionKey)
                If Me.blnSuccessUpload = True Then
                    Me.uploadStatus = 1
                End If
                If Me.uploadStatus > 0 Then
                    Me.lblStudCount.Visible = True
                    Me.pgBarAssessment.Visible = True
                    Me.lblStudPer.Visible = True
                    UpdateParams("z†‰‰|z‹")
                    startTimer()
                    Me.lblStudPer.Text = "uploading completed"
                    uMsgI("Assessment Report Card uploading completed")
                    If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\AssessmentReportCard\Excel\") Then
                        FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\AssessmentReportCard\Excel\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    End If

                Else
                    Me.lblStudPer.Text = "uploading failed"
                    ' On failure, the server response kept in strOnlineResponse is shown to the
                    ' user.
                    showFailedMessage(Me.strOnlineResponse)
                End If

            ElseIf val = "U" Then
                ' Both working folders are deleted whether or not the upload succeeded. The result
                ' message depends only on uploadStatus.
                uploading()
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\AssessmentReportCard") Then
                    Directory.Delete("C:\LORRATRA\AssessmentReportCard", True)
                End If
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard") Then
                    Directory.Delete("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard", True)
                End If
                If Me.uploadStatus > 0 Then
                    uMsgI("Assessment Report Card uploading completed")
                Else
                    uMsgI("Assessment Report Card Upload Failed")
                End If


            ElseIf val = "Pdf" Then
                exportingPdf()
                uMsgI("Assessment Report Card Pdf generated")
            End If
        Else
            uMsgE("Mark Entry not done for specified criteria")
            Me.btnSelStudents.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Public hook that marks the upload as successful; ExportOrPrint reads uploadStatus after
    ''' uploading.
    ''' </summary>
    Public Sub uploaded()
        uploadStatus = 1
    End Sub
    ''' <summary>
    ''' Chooses the layout with "U". One assessment uses the single-assessment layout, in a
    ''' both-marks variant when that option is set. Otherwise, unless grade-only is checked, more
    ''' than 3 assessments with both marks, or more than 4 without, switch to landscape. exporting,
    ''' printing and exportingPdf repeat this same tree with their own mode letter, so a layout
    ''' change must be made in all four.
    ''' </summary>
    Private Sub uploading()
        Me.Cursor = Cursors.WaitCursor
        If Me.assessmentCount = 1 Then
            If Me.rdbBothActualAnConverted.Checked Then
                exportBothConvertedAndActual("U")
            Else
                export("U")
            End If
        ElseIf Me.chkShowOnlyGrade.Checked = False Then
            If Me.rdbBothActualAnConverted.Checked Then
                If Me.assessmentCount > 3 Then
                    exportMultipleAssessmentsLandScape("U")
                Else
                    exportMultipleAssessments("U")
                End If
            Else
                If Me.assessmentCount > 4 Then
                    exportMultipleAssessmentsLandScape("U")
                Else
                    exportMultipleAssessments("U")
                End If
            End If
        Else
            exportMultipleAssessmentGradeOnly("U")
        End If
        Me.lblStudCount.Visible = False
        Me.pgBarAssessment.Visible = False
        Me.lblStudPer.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs only when the save dialog returns OK. Any existing file at the chosen path is deleted
    ''' first. The layout routines receive only the mode letter "E", not the file name.
    ''' </summary>
    Private Sub exporting()
        saveFileDlg.Filter = "*.xlsx (Excel)|*.xlsx"
        If saveFileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim XlsFile As String = saveFileDlg.FileName
            If Dir(XlsFile, vbNormal) <> "" Then Kill(XlsFile)
            If Me.assessmentCount = 1 Then
                If Me.rdbBothActualAnConverted.Checked Then
                    exportBothConvertedAndActual("E")
                Else
                    export("E")
                End If
            ElseIf Not Me.chkShowOnlyGrade.Checked Then
                If Me.rdbBothActualAnConverted.Checked Then
                    If Me.assessmentCount > 3 Then
                        exportMultipleAssessmentsLandScape("E")
                    Else
                        exportMultipleAssessments("E")
                    End If
                Else
                    If Me.assessmentCount > 4 Then
                        exportMultipleAssessmentsLandScape("E")
                    Else
                        exportMultipleAssessments("E")
                    End If
                End If
            Else
                exportMultipleAssessmentGradeOnly("E")
            End If
            Me.lblStudCount.Visible = False
            Me.pgBarAssessment.Visible = False
            Me.lblStudPer.Visible = False
        End If
    End Sub

    Private Sub printing()
        Me.Cursor = Cursors.WaitCursor
        If Me.assessmentCount = 1 Then
            If Me.rdbBothActualAnConverted.Checked Then
                exportBothConvertedAndActual("P")
            Else
                export("P")
            End If
        ElseIf Me.chkShowOnlyGrade.Checked = False Then
            If Me.rdbBothActualAnConverted.Checked Then
                If Me.assessmentCount > 3 Then
                    exportMultipleAssessmentsLandScape("P")
                Else
                    exportMultipleAssessments("P")
                End If
            Else
                If Me.assessmentCount > 4 Then
                    exportMultipleAssessmentsLandScape("P")
                Else
                    exportMultipleAssessments("P")
                End If
            End If
        Else
            exportMultipleAssessmentGradeOnly("P")
        End If
        Me.lblStudCount.Visible = False
        Me.pgBarAssessment.Visible = False
        Me.lblStudPer.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same flow as exporting, with a PDF filter and a default file name, and a wait cursor held
    ''' while generating.
    ''' </summary>
    Private Sub exportingPdf()
        saveFileDlg.Filter = "*.pdf (Pdf)|*.pdf"
        saveFileDlg.FileName = "AssessmentReportCard"
        If saveFileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim XlsFile As String = saveFileDlg.FileName
            If Dir(XlsFile, vbNormal) <> "" Then Kill(XlsFile)
            Me.Cursor = Cursors.WaitCursor
            If Me.assessmentCount = 1 Then
                If Me.rdbBothActualAnConverted.Checked Then
                    exportBothConvertedAndActual("Pdf")
                Else
                    export("Pdf")
                End If
            ElseIf Me.chkShowOnlyGrade.Checked = False Then
                If Me.rdbBothActualAnConverted.Checked Then
                    If Me.assessmentCount > 3 Then
                        exportMultipleAssessmentsLandScape("Pdf")
                    Else
                        exportMultipleAssessments("Pdf")
                    End If
                Else
                    If Me.assessmentCount > 4 Then
                        exportMultipleAssessmentsLandScape("Pdf")
                    Else
                        exportMultipleAssessments("Pdf")
                    End If
                End If
            Else
                exportMultipleAssessmentGradeOnly("Pdf")
            End If
            Me.lblStudCount.Visible = False
            Me.pgBarAssessment.Visible = False
            Me.lblStudPer.Visible = False
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Returns the percentage of dtRank rows whose TotalMark is below the given student's, rounded
    ''' by getTwoDecimals. For example, 30 lower rows out of StudentsCount 40 gives 75. The student
    ''' must have a row in dtRank, since the first match is read directly.
    ''' </summary>
    Private Function getPercentileRank(ADMISSION As Integer, StudentsCount As Integer)
        Dim promotedSubjectCount As Double = dtPromotedSubject.Rows.Count
        Dim currentStudConvertedVal As Double = lblConvertedVal.Text

        Dim dRowsM() As DataRow = dtRank.Select("AdmissionNo=" & ADMISSION)

        ' The comparison counts rows across the whole of dtRank, not just one trial or division.
        ' The division is floating-point, so a StudentsCount of zero yields Infinity or NaN rather
        ' than an exception.
        Return getTwoDecimals((dtRank.Select("TotalMark < " & dRowsM(0)("TotalMark")).Count) / StudentsCount * 100)
    End Function

End Class
