Imports Microsoft.Office.Interop.Excel

' export of frmTermReportCardAdvanced: none of the first commit's pieces holds it, so it is
' written here from its callers (ExportOrPrint: "E", "P", "U", "eSSOnline"), the way
' frmTermReportCard's export builds, saves, prints and uploads its cards.
Partial Public Class frmTermReportCardAdvanced

    ''' <summary>
    ''' Builds the term report card of each selected student that has marks: the heading, one row
    ''' per subject with the mark of each assessment and the term mark and grade of each chosen
    ''' term, the totals, percentage and grade of each term, attendance, promotion remarks and
    ''' (when chosen) Part 2 and Part 3. "U" and "eSSOnline" make a workbook per student, saved
    ''' and exported as PDF (and for "U" uploaded to S3); otherwise all cards are stacked on one
    ''' sheet that is printed (toPrint) or saved.
    ''' </summary>
    Private Sub export(ByVal toPrint As Boolean, ByVal str As String)
        ' Missing.Value fills the optional COM arguments of the Interop calls below
        ' (Worksheets.Add, SaveAs, Open, ExportAsFixedFormat), so Excel uses its own defaults for
        ' them.
        Dim missing As Object = System.Reflection.Missing.Value
        Dim projectFolder As String = "C:\SCPRN\TermReportCard\Excel"
        Dim uploadfolder As String = ""
        ' perStudent sets the whole layout. When true, each student gets a workbook that is closed
        ' after its PDF is written. When false, every card is stacked on one sheet that stays open
        ' until the loop ends.
        Dim perStudent As Boolean = (str = "U" Or str = "eSSOnline")
        If str = "U" Then uploadfolder = "C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard"
        If str = "eSSOnline" Then uploadfolder = "C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
        ' Only per-student runs save temp workbooks and write PDFs, so only they need the two
        ' folders; CreateDirectory does nothing when a folder already exists.
        If perStudent Then
            FileIO.FileSystem.CreateDirectory(projectFolder)
            FileIO.FileSystem.CreateDirectory(uploadfolder)
        End If
        dtGrade = getGrade()
        Dim shXl As Worksheet = Nothing, shXL2 As Worksheet = Nothing
        ' xRow is the shared row cursor for the sheet; part2OrPart3 receives it and hands back the
        ' last row it used.
        xRow = 1
        For s As Integer = 0 To dtStudentPersonalDetails.Rows.Count - 1
            Dim admNo As String = dtStudentPersonalDetails.Rows(s)("AdmissionNo")
            ' Students with no row in dtStudentMarkDetails get no card, and because Continue For
            ' jumps past the progress label, they are not reported there either.
            If dtStudentMarkDetails.Select("AdmissionNo=" & admNo).Length = 0 Then Continue For
            ' When perStudent is true, a new Excel instance and workbook are made for every
            ' student; otherwise only for the first student with marks, since shXl stays set
            ' afterwards. Adding shXL2 before sheet 1 moves the original sheet to position 2, and
            ' shXl is then inserted before it.
            If perStudent Or shXl Is Nothing Then
                appXL = New Microsoft.Office.Interop.Excel.Application
                wbXl = appXL.Workbooks.Add
                shXL2 = wbXl.Worksheets.Add(wbXl.Worksheets(1), missing, missing, missing)
                shXl = wbXl.Worksheets.Add(wbXl.Worksheets(2), missing, missing, missing)
                shXl.Cells.Font.Name = "Cambria"
                ' Each new workbook starts at row 1. In stacked mode this runs once, so later
                ' cards continue below the previous card's page break.
                xRow = 1
            End If
            rgbColor = ""
            ' Column 3 is C, which holds the subject name, so data columns start at D (xCol 4).
            Dim xCol As Integer = 3
            setCellValues(shXl, "C" & xRow, "P" & xRow, True, True, 16, True, gSchoolFirstName & " " & gSchoolSecondName, False, rgbColor)
            xRow += 1
            setCellValues(shXl, "C" & xRow, "P" & xRow, True, True, 12, True, "REPORT CARD " & termString & " (" & gAcademicYearDesc & ")", False, rgbColor)
            xRow += 1
            setCellValues(shXl, "C" & xRow, "I" & xRow, True, False, 10, False, "Name : " & dtStudentPersonalDetails.Rows(s)("Name"), False, rgbColor)
            setCellValues(shXl, "J" & xRow, "P" & xRow, True, False, 10, False, "Class : " & dtStudentPersonalDetails.Rows(s)("Class") & "  Adm. No : " & dtStudentPersonalDetails.Rows(s)("AdmissionNoActual"), False, rgbColor)
            xRow += 1
            ' Heading: subject, then for each term its assessments, the term mark and the grade.
            setCellValues(shXl, "C" & xRow, "C" & xRow, False, True, 10, False, "Subject", False, rgbColor)
            Dim termAssessments As New List(Of DataRow())
            For t As Integer = 0 To termArray.Length - 1
                ' A term's assessments are sorted by AssessmentOrder and grouped by AssessmentId,
                ' keeping the first row, so an assessment listed twice gets one column.
                ' termAssessments keeps the list so the mark rows and total row use the same
                ' columns. For example, a term with two assessments takes D and E, term mark F and
                ' grade G, and the next term starts at H.
                Dim drAss() As DataRow = (From r In dtAssessments.Select("TermId=" & termArray(t), "AssessmentOrder")
                                          Group By k = r.Field(Of Integer)("AssessmentId") Into g = Group Select g.First()).ToArray()
                termAssessments.Add(drAss)
                For Each a As DataRow In drAss
                    xCol += 1
                    setCellValues(shXl, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 9, True, a("AssessmentShort") & " (" & ourRound(a("MaxMark")) & ")", True, rgbColor)
                Next
                setCellValues(shXl, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 1) & xRow, False, True, 9, True, "Term-" & termArray(t), True, rgbColor)
                setCellValues(shXl, getExcelColumnChar(xCol + 2) & xRow, getExcelColumnChar(xCol + 2) & xRow, False, True, 9, True, "Grade", True, rgbColor)
                xCol += 2
            Next
            xRow += 1
            ' These are running sums of term marks and maximum marks over all subjects. They are
            ' declared inside the student loop, so they start at zero for each card.
            Dim termMarkTotal(termArray.Length - 1) As Decimal, termMaxTotal(termArray.Length - 1) As Decimal
            For Each sub1 As DataRow In dtSubjects.Rows
                xCol = 3
                setCellValues(shXl, "C" & xRow, "C" & xRow, False, False, 10, False, sub1("SubjectName"), True, rgbColor)
                For t As Integer = 0 To termArray.Length - 1
                    ' drSub is any row for this subject and term, and supplies TermMark and
                    ' TermGrade; drMark below narrows the match to one assessment.
                    Dim drSub() As DataRow = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND SubjectId=" & sub1("SubjectId") & " AND TermId=" & termArray(t))
                    For Each a As DataRow In termAssessments(t)
                        xCol += 1
                        Dim drMark() As DataRow = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND SubjectId=" & sub1("SubjectId") & " AND TermId=" & termArray(t) & " AND AssessmentId=" & a("AssessmentId"))
                        If drMark.Length > 0 Then
                            ' Attendance "A" shows abValue in place of the mark. A null mark with
                            ' no absence leaves the cell blank, and so does a missing row.
                            If Not IsDBNull(drMark(0)("Attendance")) AndAlso drMark(0)("Attendance") = "A" Then
                                setCellValues(shXl, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, abValue, True, rgbColor)
                            ElseIf Not IsDBNull(drMark(0)("Mark")) Then
                                setCellValues(shXl, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, getOriginalVal(drMark(0)("Mark")), True, rgbColor)
                            End If
                        End If
                    Next
                    ' A subject adds to the term totals only when its TermMark is not null.
                    ' TermMaxMark goes through Val on its string form, so a null adds 0 to the
                    ' maximum.
                    If drSub.Length > 0 AndAlso Not IsDBNull(drSub(0)("TermMark")) Then
                        setCellValues(shXl, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 1) & xRow, False, True, 10, True, getOriginalVal(drSub(0)("TermMark")), True, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(xCol + 2) & xRow, getExcelColumnChar(xCol + 2) & xRow, False, True, 10, True, If(IsDBNull(drSub(0)("TermGrade")), "", drSub(0)("TermGrade")), True, rgbColor)
                        termMarkTotal(t) += drSub(0)("TermMark")
                        termMaxTotal(t) += Val(drSub(0)("TermMaxMark") & "")
                    End If
                    ' The cursor always moves two past the last assessment, even when the term
                    ' mark is blank, so each row stays aligned with the heading.
                    xCol += 2
                Next
                xRow += 1
            Next
            ' Totals, percentage and grade of each term, under its term mark and grade columns.
            setCellValues(shXl, "C" & xRow, "C" & xRow, False, True, 10, False, "Total", False, rgbColor)
            setCellValues(shXl, "C" & xRow + 1, "C" & xRow + 1, False, True, 10, False, "Percentage", False, rgbColor)
            xCol = 3
            For t As Integer = 0 To termArray.Length - 1
                ' Adding the assessment count plus one lands on term t's term-mark column, and the
                ' xCol += 1 at the end steps onto its grade column. With two terms of two
                ' assessments each: 3+3=6 (F), then 7, then 7+3=10 (J), matching the heading's F
                ' and J.
                xCol += termAssessments(t).Length + 1
                setCellValues(shXl, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, getOriginalVal(termMarkTotal(t)) & "/" & getOriginalVal(termMaxTotal(t)), True, rgbColor)
                ' Percentage and grade are written only for a positive maximum, so there is no
                ' division by zero; 360 of 400 gives 90. Both go in the row under the total.
                ' OverallGrandGrade is overwritten per term, so afterwards it holds the last term
                ' that had a maximum.
                If termMaxTotal(t) > 0 Then
                    Dim per As Decimal = termMarkTotal(t) / termMaxTotal(t) * 100
                    OverallGrandGrade = getGrade(per)
                    setCellValues(shXl, getExcelColumnChar(xCol) & xRow + 1, getExcelColumnChar(xCol) & xRow + 1, False, True, 10, True, ourRound(per), True, rgbColor)
                    setCellValues(shXl, getExcelColumnChar(xCol + 1) & xRow + 1, getExcelColumnChar(xCol + 1) & xRow + 1, False, True, 10, True, OverallGrandGrade, True, rgbColor)
                End If
                xCol += 1
            Next
            ' Moves past the Total and Percentage rows.
            xRow += 2
            Dim drAttendance() As DataRow = dtAttendance.Select("AdmissionNo=" & admNo)
            If drAttendance.Length > 0 Then
                ' Only the student's first attendance row is used.
                setCellValues(shXl, "C" & xRow, "P" & xRow, True, False, 10, False, "Attendance : " & getTwoDecimals(drAttendance(0)("NoofDays")) & "/" & getTwoDecimals(drAttendance(0)("MaxDays")) & " (" & drAttendance(0)("AttPercentage") & "%)", False, rgbColor)
                xRow += 1
            End If
            If chkShowPromotionGrade.Checked Then
                setCellValues(shXl, "C" & xRow, "P" & xRow, True, True, 10, False, "Result : " & getPromotionalRemarks(admNo), False, rgbColor)
                xRow += 1
            End If
            If chkShowCo_Scholastic_Subjects.Checked Then
                ' Part 2 and Part 3 are written onto shXl from xRow onward, and the row
                ' part2OrPart3 returns, plus one, becomes the cursor.
                xRow = part2OrPart3(shXl, xRow, admNo, "P", shXL2) + 1
            End If
            ' The break under each card puts every student on a new printed page of the stacked
            ' sheet.
            shXl.HPageBreaks.Add(shXl.Range("A" & xRow))
            If perStudent Then
                pageSetUpSection(shXl)
                ' The sheet is saved as a temp .xls named by admission number and reopened, and
                ' the PDF is exported from the reopened workbook now held in wbXl.
                shXl.SaveAs(projectFolder & "\Temp_" & admNo & ".xls", missing, missing, missing, missing, missing, missing, missing, missing)
                wbXl = appXL.Workbooks.Open(projectFolder & "\Temp_" & admNo & ".xls", False, False, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing)
                ' uploadStatus is reset for each student, so after a "U" run it holds the last
                ' upload's result.
                uploadStatus = 0
                If str = "U" Then
                    wbXl.ExportAsFixedFormat(XlFixedFormatType.xlTypePDF, uploadfolder & "\TermReportCard_" & admNo & ".pdf", XlFixedFormatQuality.xlQualityStandard, True, True, missing, missing, False)
                    ' The Excel objects are released before the upload starts.
                    clearExcelObjects(appXL, wbXl, shXl, shXL2, missing)
                    uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Term Report Card", uploadfolder & "\TermReportCard_" & admNo & ".pdf", admNo & "_TermReportCard")
                Else
                    ' saveReportCardDetails runs before the export, and the PDF name comes from
                    ' the field strFileName rather than admNo. It is appended directly to
                    ' uploadfolder, which already ends in a backslash for eSSOnline.
                    saveReportCardDetails(admNo)
                    wbXl.ExportAsFixedFormat(XlFixedFormatType.xlTypePDF, uploadfolder & strFileName & ".pdf", XlFixedFormatQuality.xlQualityStandard, True, True, missing, missing, False)
                    clearExcelObjects(appXL, wbXl, shXl, shXL2, missing)
                End If
            End If
            ' The count uses the student's position in dtStudentPersonalDetails, skipped students
            ' included. DoEvents lets the label repaint during the long loop.
            lblStudCount.Text = "Pdf Creation of " & s + 1 & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"
            System.Windows.Forms.Application.DoEvents()
        Next
        ' The JSON step runs once, after every eSSOnline PDF is written.
        If str = "eSSOnline" Then generate_Json_ReportCard()
        ' Stacked mode saves or prints only if at least one student had marks, because otherwise
        ' shXl was never created; toPrint is passed on to xlSave.
        If Not perStudent AndAlso shXl IsNot Nothing Then
            pageSetUpSection(shXl)
            xlSave(appXL, wbXl, shXl, toPrint, "Print Preview")
            clearExcelObjects(appXL, wbXl, shXl, shXL2, missing)
        End If
    End Sub

End Class
