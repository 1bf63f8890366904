Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Always "SubSubject"; it is the last segment of the file name built in SubSubjectUpload, so
    ''' every file written there ends in "_SubSubject.xlsx".
    ''' </summary>
    Private subSubject As String = "SubSubject"
    ''' <summary>
    ''' Filled by getSubSubjectName and cleared at the start of SubSubjectUpload. After that
    ''' clearing, it stays Nothing when no sub-subject applies, and then the workbook is neither
    ''' saved nor uploaded.
    ''' </summary>
    Private subSubjectName As String

    ''' <summary>
    ''' Runs only when no upload row with status "Y" exists for the selected assessment, division,
    ''' course subject, term, trial and sub-subject. In that case it builds the student roster with
    ''' any saved marks merged in and hands it to SubSubjectUpload. Otherwise it only records the
    ''' item as already uploaded.
    ''' </summary>
    Private Sub SubSubjectView(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim sqlstring As String
        Dim dtStudents As New DataTable
        Dim dtMark As New DataTable
        Dim dtGradeTab As New DataTable
        Dim i As Integer
        ' Reset on each call before getCourseSubSubjectTrialId runs, so the mark query at 144 does
        ' not silently reuse an id from a previously processed sub-subject.
        courseSubSubjectTrialId = -1
        sqlstring = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
            WHERE (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USAUploadMark.DivisionId)=" & divisionId & ") AND ((USAUploadMark.CourseSubjectId)=" & courseSubid & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus)=""Y"") AND ((USAUploadMark.SubSubjectId)=" & SubSubjectId & "))"
        ' This check always runs outside any transaction, even when tranObj is supplied.
        If getDataTable(sqlstring, conSchool, Nothing).Rows.Count = 0 Then
            getCourseSubSubjectTrialId(tranObj)
            ' The empty-string columns are placeholders in the student table, filled per student
            ' in the loop below. Because they start as text, the copied marks and grades land
            ' there as strings.
            sqlstring = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS SubSubjectTrialEntryDetId FROM Students " & _
                        " WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
            ' When the box is ticked, students whose TerminationStatus is True are left off the
            ' sheet.
            If chkAvoidStudents.Checked Then
                sqlstring &= " AND ((Students.TerminationStatus)=False)"
            End If
            sqlstring &= " ORDER BY ClassNo,Name "
            ' Both branches amount to passing tranObj, because a Nothing tranObj gives the same
            ' call as the first branch.
            If tranObj Is Nothing Then
                dtStudents = getDataTable(sqlstring, conSchool, Nothing)
            Else
                dtStudents = getDataTable(sqlstring, conSchool, tranObj)
            End If
            ''1'PRIMARY TAB ALREADY UPLOADED OR NOT
            If dtStudents.Rows.Count > 0 Then
                '2'PRIMARY TAB ALREADY UPLOADED OR NOT
                lblUser.Text = userName & " - " & subName & " Uploading"
                ' Counted when students exist for a not-yet-uploaded item, before the workbook is
                ' built. A later failure in SubSubjectUpload still leaves this counted.
                notUploaded += 1

                ' IIf/IsNull turns a null Mark or MarkInPer into "" so it fits the string
                ' placeholders. The RIGHT JOIN keeps mark rows that have no grade, whose GradeName
                ' and GradeId come back null.
                sqlstring = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId, USASubSubjectTrialEntryBy.SubSubjectTrialEntryById, USASubSubjectTrialEntryBy.StaffId, USASubSubjectTrialEntryBy.EntryDate, USASubSubjectTrialMarkEntryDet.AdmissionNo, CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.Mark),"""",USASubSubjectTrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.MarkInPer),"""",USASubSubjectTrialMarkEntryDet.MarkInPer)) AS MarkPercentage, USAGradeMaster.GradeId, USAGradeMaster.GradeName, USASubSubjectTrialMarkEntryDet.Attendance
                            FROM (USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN (USAGradeMaster RIGHT JOIN USASubSubjectTrialMarkEntryDet ON USAGradeMaster.GradeId = USASubSubjectTrialMarkEntryDet.GradeId) ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                            WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & divisionId & "))"
                If tranObj Is Nothing Then
                    dtMark = getDataTable(sqlstring, conSchool, Nothing)
                Else
                    dtMark = getDataTable(sqlstring, conSchool, tranObj)
                End If

                '2'PRIMARY TAB
                If dtStudents.Rows.Count > 0 Then
                    '3'PRIMARY TAB
                    Dim drMark() As DataRow
                    ' Every student starts as present ("P"). A matching saved mark row then
                    ' replaces attendance, mark, percentage, grade and detail id; students with no
                    ' saved row keep "P" and empty marks.
                    For i = 0 To dtStudents.Rows.Count - 1
                        dtStudents.Rows(i).Item("Attendance") = "P"
                        '4-PRIMARY TAB
                        If dtMark.Rows.Count > 0 Then
                            '4-PRIMARY TAB
                            drMark = dtMark.Select("AdmissionNo=" & dtStudents.Rows(i).Item("AdmissionNo"))
                            ' Only the first row matching the student's AdmissionNo is used; any
                            ' further rows for that student are ignored.
                            If drMark.Count > 0 Then
                                '4.1
                                dtStudents.Rows(i).Item("Attendance") = drMark(0).Item("Attendance")
                                dtStudents.Rows(i).Item("Mark") = drMark(0).Item("Mark")
                                dtStudents.Rows(i).Item("Percentage") = drMark(0).Item("MarkPercentage")
                                dtStudents.Rows(i).Item("Grade") = drMark(0).Item("GradeName")
                                dtStudents.Rows(i).Item("GradeId") = drMark(0).Item("GradeId")
                                dtStudents.Rows(i).Item("SubSubjectTrialEntryDetId") = drMark(0).Item("SubSubjectTrialEntryDetId")
                            End If
                        End If


                    Next

                End If 'END OF 2'
                ' Called without a transaction, so the lookups inside it read outside any caller's
                ' transaction.
                SubSubjectUpload(dtStudents) 'GETTING RID OF DTGRADETAB EVERYWHERE
            End If
        Else
            lblUser.Text = userName & " - " & subName & " Already Uploaded"
            alreadyUploaded += 1
        End If
    End Sub


    ''' <summary>
    ''' Builds a two-sheet workbook: one sheet holds the visible roster (class no., name,
    ''' attendance, mark), and the other holds admission numbers on the same rows. It saves the
    ''' workbook under a name made from division, subject, sub-subject, term and trial names,
    ''' uploads it with toWeb, deletes the local copy and counts the upload.
    ''' </summary>
    Private Sub SubSubjectUpload(ByVal dtStud As DataTable, Optional ByVal tranObj As OleDbTransaction = Nothing)
        'OPENING THE EXCEL SHEET            
        divName = Nothing
        ' The names are cleared first, so a guarded lookup that finds no row leaves Nothing
        ' instead of the previous item's name.
        subName = Nothing
        optsubname = Nothing
        subSubjectName = Nothing
        termName = Nothing
        assessmentName = Nothing
        Dim i, sn As Integer
        ' Passed to clearExcelObjects on every exit path below.
        Dim missVal As Object = System.Reflection.Missing.Value
        ' Starts a new Excel instance through late binding and keeps it in the form-level appXL
        ' and wbXl.
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add()
        Dim xlSheets As Excel.Sheets = wbXl.Worksheets
        'deleting sheets except 1
        For i = 1 To xlSheets.Count - 1
            xlSheets(1).Delete()
        Next
        Dim xlWorkSheet1 As Excel.Worksheet
        Dim WorkSheet2 As Excel.Worksheet
        ' The first argument of Sheets.Add is Before, so each new sheet goes in front. WorkSheet2,
        ' added last, ends up as the first tab, followed by xlWorkSheet1 and then the leftover
        ' sheet.
        xlWorkSheet1 = xlSheets.Add(xlSheets(1))
        WorkSheet2 = xlSheets.Add(xlSheets(1))

        xlWorkSheet1.Cells.Font.Name = "Cambria"
        xlWorkSheet1.Columns.WrapText = True

        WorkSheet2.Cells.Font.Name = "Cambria"
        WorkSheet2.Columns.WrapText = True
        Dim strPath As String = My.Application.Info.DirectoryPath    'server

        ' All lookups run before any cell is written, because the title row and the mark header
        ' use subName, divName, subSubjectName and maxMark. Each lookup overwrites dt, while
        ' getPartId writes dtPart.
        Me.getPartId(Nothing)
        getSubName()
        getTermName()
        getAssessmentName()
        getDivName()
        getSubSubjectMaxMark()
        ' A SubSubjectId of zero or less keeps subSubjectName as Nothing, which later sends
        ' control to the branch that only releases Excel.
        If SubSubjectId > 0 Then
            getSubSubjectName()
        Else
            subSubjectName = Nothing
        End If
        ' excel working
        xRow = 1
        ' Rows 1 to 3 are merged across A:D. For example, subName "Science", subSubjectName
        ' "Physics", trial "Unit Test" and division "8A" give the row 2 title "Science (Physics)
        ' -Unit Test(8A) " followed by the academic year.
        setCellValues(xlWorkSheet1, "A" & xRow, "D" & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True)
        setCellValues(xlWorkSheet1, "A" & xRow + 1, "D" & xRow + 1, True, True, 13, True, subName & " (" & subSubjectName & ") -" & cboTrial.Text & "(" & divName & ") " & gAcademicYearDesc, True)
        setCellValues(xlWorkSheet1, "A" & xRow + 2, "D" & xRow + 2, True, True, 13, True, "", True)
        xlSetColumnWidth(xlWorkSheet1, 1, {10, 48.29, 13.71, 14.43})

        ' Row 4 is the header row; WorkSheet2 gets "Admn No." in A4 so its column lines up with
        ' the roster's headers.
        setCellValues(WorkSheet2, "A" & xRow + 3, "A" & xRow + 3, True, True, 11, True, "Admn No.", True)
        setCellValues(xlWorkSheet1, "A" & xRow + 3, "A" & xRow + 3, True, True, 11, True, "Class No.", True)
        setCellValues(xlWorkSheet1, "B" & xRow + 3, "B" & xRow + 3, True, True, 11, False, "Name", True)
        setCellValues(xlWorkSheet1, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Attendance", True)
        setCellValues(xlWorkSheet1, "D" & xRow + 3, "D" & xRow + 3, True, True, 11, True, "Mark (" & maxMark & ")", True)

        ' Student i is written to row 5 + i on both sheets, so the third student (i = 2) is on row
        ' 7. sn counts the rows written and sets how far the borders below extend.
        xRow = 5
        sn = 0

        For i = 0 To dtStud.Rows.Count - 1
            If Not dtStud.Rows(i).Item("AdmissionNo") Is Nothing Then
                sn += 1
                setCellValues(WorkSheet2, "A" & xRow + i, "A" & xRow + i, False, False, 11, True, dtStud.Rows(i).Item("AdmissionNo").ToString, True)
                setCellValues(xlWorkSheet1, "A" & xRow + i, "A" & xRow + i, False, False, 11, True, dtStud.Rows(i).Item("ClassNo").ToString, True)
                setCellValues(xlWorkSheet1, "B" & xRow + i, "B" & xRow + i, False, False, 11, False, dtStud.Rows(i).Item("Name").ToString, True)
                setCellValues(xlWorkSheet1, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, dtStud.Rows(i).Item("Attendance").ToString, True)
                setCellValues(xlWorkSheet1, "D" & xRow + i, "D" & xRow + i, False, False, 11, True, dtStud.Rows(i).Item("Mark").ToString, True)
            End If
        Next

        'drawing the lines
        xlDrawLines(xlWorkSheet1, xRow - 1, xRow + sn - 1, 1, 4, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")

        ' Both sheets get the same print layout: A4, centred on the page, without gridlines.
        With xlWorkSheet1.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        With WorkSheet2.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        ' Any exception from folder creation, saving or uploading releases the Excel objects and
        ' is reported through errorTrap.
        Try
            'opening the excel file
            Dim sheet As Excel.Sheets = appXL.Sheets
            Dim list As New List(Of String)
            For Each item In sheet
                Exit For
            Next

            ' Each level of the output folder is checked and created in turn before the file is
            ' saved there.
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN")
            End If
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB")
            End If
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
            End If
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markUpload") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markUpload")
            End If

            Dim strPath1 As String = "C:\SCPRN\TOWEB\RALLEREL\markUpload"    'server


            ' The names go into both the file name and the "&"-separated parameter string given to
            ' toWeb. "&" would split that string and "/" would act as a path separator, so both
            ' are replaced. divName and termName are used unchanged.
            subName = subName.Replace("&", "And")
            subName = subName.Replace("/", "-")
            ' Visual Basic treats a Nothing string as equal to "", so this holds only for a
            ' non-empty sub-subject name.
            If subSubjectName <> Nothing Then
                subSubjectName = subSubjectName.Replace("&", "And")
                subSubjectName = subSubjectName.Replace("/", "-")
            End If
            assessmentName = assessmentName.Replace("&", "And")
            assessmentName = assessmentName.Replace("/", "-")


            Dim missvalue = Type.Missing

            If subSubjectName <> Nothing Then
                ' A file already at this path is deleted first so SaveAs writes a fresh one. An
                ' example name is "8A_Science(Physics)_Term 1_Unit Test_SubSubject.xlsx".
                If Dir(strPath1 & "\" & divName & "_" & subName & "(" & subSubjectName & ")" & "_" & termName & "_" & assessmentName & "_" & subSubject & ".xlsx") <> "" Then
                    Kill(strPath1 & "\" & divName & "_" & subName & "(" & subSubjectName & ")" & "_" & termName & "_" & assessmentName & "_" & subSubject & ".xlsx")
                End If
                ' Saving through a worksheet writes its whole workbook, so both sheets go into the
                ' file.
                xlWorkSheet1.SaveAs(strPath1 & "\" & divName & "_" & subName & "(" & subSubjectName & ")" & "_" & termName & "_" & assessmentName & "_" & subSubject & ".xlsx")
                ' The saved file is reopened into wbXl before the objects are released, and the
                ' upload then reads that file from disk.
                wbXl = appXL.Workbooks.Open(strPath1 & "\" & divName & "_" & subName & "(" & subSubjectName & ")" & "_" & termName & "_" & assessmentName & "_" & subSubject & ".xlsx", False, False)
                'clearing excel variables
                clearExcelObjects(appXL, wbXl, xlWorkSheet1, WorkSheet2, missVal, Nothing)

                'uploading the file
                toWeb("Mark Entry Upload", strPath1 & "\" & divName & "_" & subName & "(" & subSubjectName & ")" & "_" & termName & "_" & assessmentName & "_" & subSubject & ".xlsx", "&EntryType=4" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & subName & "(" & subSubjectName & ")" & "&Term=" & termName & "&Assessment=" & assessmentName)
                ''1'PRIMARY TAB

                If Dir(strPath1 & "\" & divName & "_" & subName & "(" & subSubjectName & ")" & "_" & termName & "_" & assessmentName & "_" & subSubject & ".xlsx") <> "" Then
                    Kill(strPath1 & "\" & divName & "_" & subName & "(" & subSubjectName & ")" & "_" & termName & "_" & assessmentName & "_" & subSubject & ".xlsx")
                End If
                ' Incremented only when the upload call returns without an exception.
                uploadCount += 1
            Else
                'clearing excel variables
                clearExcelObjects(appXL, wbXl, xlWorkSheet1, WorkSheet2, missVal, Nothing)
            End If
            ''2'PRIMARY TAB

        Catch ex As Exception
            'clearing excel variables
            clearExcelObjects(appXL, wbXl, xlWorkSheet1, WorkSheet2, missVal, Nothing)
            'catching error
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the form-level uploadStatus flag to 1.
    ''' </summary>
    Public Sub uploaded()
        uploadStatus = 1
    End Sub

    ''' <summary>
    ''' Returns False only when sub-subject mark details and subject-level trial mark details both
    ''' exist for the current course subject, assessment, division, trial and term. If either set is
    ''' empty, for example sub-subject marks with no subject marks yet, it returns True.
    ''' </summary>
    Private Function SubSubjectConversionChecking() As Boolean
        Dim retVal As Boolean
        Dim cnvAlready As Boolean = False
        Dim dtConversionPart As DataTable
        Dim dtConversionSub As DataTable
        ' There is no sub-subject filter, so this checks mark details for every sub-subject of the
        ' course subject together.
        dtConversionPart = getDataTable("SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntry.CourseSubjectId, USACourseSubjectTrial.CourseSubjectAssessmentId, USASubSubjectTrialEntryBy.DivisionId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.SubjectId
                    from ((((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId 
                    WHERE (((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & Me.courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & Me.divisionId & ") AND ((USACourseSubjectTrial.TrialId)=" & Me.cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))", conSchool, Nothing)
        ' The LEFT JOIN keeps subject-level mark rows that have no grade, so those rows still
        ' count toward the result.
        dtConversionSub = getDataTable("SELECT USATrialMarkEntry.TrialEntryId, USATrialEntryBy.TrialEntryById, USATrialMarkEntryDet.TrialEntryDetId, USATrialEntryBy.EntryDate, USATrialEntryBy.StaffId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description
                    FROM USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & Me.courseSubid & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & Me.divisionId & ") AND ((USACourseSubjectTrial.TrialId)=" & Me.cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & Me.cboAssessment.SelectedValue & "))", conSchool, Nothing)

        ' Both tables are already loaded, so the non-short-circuit And has no effect here.
        If dtConversionPart.Rows.Count > 0 And dtConversionSub.Rows.Count > 0 Then
            cnvAlready = True
        End If

        If cnvAlready = True Then
            retVal = False
        Else
            retVal = True
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Despite their names, rowNum and colNum are the first and last cell addresses of the range.
    ''' For example, "A2" and "D2" give A2:D2, which is merged when merge is True. HAlign True
    ''' centres the text and False aligns it left; a Nothing val is written as "".
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, ByVal wrap As Boolean, Optional ByVal italics As Boolean = False)
        Dim rng As Excel.Range

        rng = xlsheet.Range(rowNum, colNum)

        If merge Then
            rng.Merge()
        End If
        If bold Then
            rng.Font.Bold = True
        End If
        If italics Then
            rng.Font.Italic = True
        End If
        rng.Font.Size = fontSize
        If HAlign Then
            rng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Else
            rng.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        End If
        rng.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

        If val Is Nothing Then
            rng.Value = ""
        Else
            rng.Value = val
        End If

        If wrap Then
            rng.WrapText = True
        End If

        ' Drops this method's reference to the range once formatting is done.
        rng = Nothing

    End Sub

    ''' <summary>
    ''' Loads the grade bands for the part's grade type into dt, passing tranObj on to both reads.
    ''' If the part is not found, gradeTypeId stays -1 and the query filters on GradeTypeId = -1. dt
    ''' must be read before another lookup overwrites it.
    ''' </summary>
    Private Sub getGrade(Optional ByVal tranObj As OleDbTransaction = Nothing)
        getPartId(tranObj)
        Dim sqlstring As String
        sqlstring = "SELECT GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage " & _
                    " FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & gradeTypeId
        dt = getDataTable(sqlstring, conSchool, tranObj)
    End Sub

End Class
