Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the tool list that getCourseSubjectTrialTools and getCourseSubSubjectTools each
    ''' overwrite. toolSubSubjectUpload reads it for the tool headers, the merged title width and
    ''' the mark columns, so whichever of the two ran last decides the layout.
    ''' </summary>
    Dim dttool As DataTable
    Dim subSubjectTool As String = "SubSubjectTool"
    ''' <summary>
    ''' Indexed by position, so Alphabet(0) is "A" and Alphabet(3) is "D". Only single letters
    ''' exist, so any index above 25 is out of range. The sheet below uses index tool count + 2,
    ''' which limits it to 23 tools.
    ''' </summary>
    Dim Alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    ''' <summary>
    ''' Builds and uploads the tool-mark sheet for the current sub-subject. It does this only when
    ''' no upload row with status "Y" matches the selected assessment, term and trial and the
    ''' current division, course subject and sub-subject. Otherwise it reports the subject as
    ''' already uploaded.
    ''' </summary>
    Private Sub SubSubjectToolView(Optional transObj As OleDb.OleDbTransaction = Nothing)

        Dim dt As DataTable = New DataTable
        Dim dtMarkDetails As DataTable = New DataTable
        Dim dtToolMarkDetails As DataTable = New DataTable
        Dim query As String = String.Empty

        getPartId(transObj)
        ' The value left by the previous row is cleared before the lookup. Otherwise the tool-mark
        ' query below could filter on a stale trial id.
        courseSubSubjectTrialId = -1
        getCourseSubSubjectTrialId(transObj)

        query = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
            WHERE (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USAUploadMark.DivisionId)=" & divisionId & ") AND ((USAUploadMark.CourseSubjectId)=" & courseSubid & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus)=""Y"") AND ((USAUploadMark.SubSubjectId)=" & SubSubjectId & "))"

        ' This check runs on conSchool without transObj, even when a transaction is passed.
        If getDataTable(query, conSchool).Rows.Count = 0 Then

            query = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId

            ' When the box is ticked, students whose TerminationStatus is True are left off the
            ' sheet.
            If chkAvoidStudents.Checked = True Then
                query += " AND ((Students.TerminationStatus)=False)"
            End If

            ' This ordering becomes the row order of the sheet, since students are written in
            ' table order from row 6.
            query += " ORDER BY ClassNo,Name "

            If transObj Is Nothing Then
                dt = getDataTable(query, conSchool)
            Else
                dt = getDataTable(query, conSchool, transObj)
            End If

            ' With no students, no sheet is built and the status label is left unchanged.
            If dt.Rows.Count > 0 Then

                'Tool Level
                query = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectToolMarkEntryDet.SubSubjectToolEntryDetId, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntryDet.Attendance, 
                      CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.Mark),"""",USASubSubjectTrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.MarkInPer),"""",USASubSubjectTrialMarkEntryDet.MarkInPer)) AS Percentage, 
                      USASubSubjectTrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId, CStr(IIf(IsNull(USASubSubjectToolMarkEntryDet.Mark),"""",USASubSubjectToolMarkEntryDet.Mark)) AS ToolMark, 
                      CStr(IIf(IsNull(USASubSubjectToolMarkEntryDet.MarkInPer),"""",USASubSubjectToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USASubSubjectToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName
                    FROM (((USASubSubjectTrialMarkEntry INNER JOIN (USAGradeMaster RIGHT JOIN USASubSubjectTrialMarkEntryDet ON USAGradeMaster.GradeId = USASubSubjectTrialMarkEntryDet.GradeId) ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId) INNER JOIN Students ON USASubSubjectTrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USASubSubjectToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId
                    WHERE (((Students.DivisionID)=" & divisionId & ")  AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & courseSubid & "))"
                ' The query above returns one row per student per tool mark, matched to students
                ' by admission number. Null marks and percentages come back as empty strings, so a
                ' missing mark shows as a blank cell rather than an error.
                If transObj Is Nothing Then
                    dtToolMarkDetails = getDataTable(query, conSchool)
                Else
                    dtToolMarkDetails = getDataTable(query, conSchool, transObj)
                End If

                toolSubSubjectUpload(dt, dtToolMarkDetails)

            End If

        Else

            lblUser.Text = userName & " - " & subName & " Already Uploaded"

        End If

    End Sub
    ''' <summary>
    ''' Builds an Excel workbook with two sheets that share row numbers. The tool sheet holds class
    ''' number, name, attendance and one column per tool, and the details sheet holds admission
    ''' numbers in column A. The workbook is saved under a name built from division, subject,
    ''' sub-subject, term and assessment, then sent through toWeb. The file is deleted afterwards
    ''' and uploadCount is raised.
    ''' </summary>
    Private Sub toolSubSubjectUpload(dtStud As DataTable, dtToolMarkDetails As DataTable, Optional ByVal transObj As OleDb.OleDbTransaction = Nothing)

        ' The names are cleared so the lookups below refill them for the current row. A lookup
        ' that finds nothing then leaves Nothing rather than the previous row's name.
        divName = Nothing
        subName = Nothing
        optsubname = Nothing
        termName = Nothing
        assessmentName = Nothing
        subSubjectName = Nothing
        Dim FileNames As Object = System.Reflection.Missing.Value
        Dim wsToolMark As Excel.Worksheet
        Dim wsToolMarkDetails As Excel.Worksheet
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer

        appXL = CreateObject("Excel.Application")

        wbXl = appXL.Workbooks.Add

        'remove all sheets except 1
        Dim wss As Excel.Sheets = wbXl.Worksheets

        Dim count As Integer = wss.Count ' it's important to evaluate and store number of worksheets before loop
        ' Always deleting the first sheet, count - 1 times, leaves exactly one sheet. For example,
        ' three default sheets give two deletions.
        For i = 1 To count - 1
            wss(1).Delete()
        Next

        ' Sheets.Add inserts before the sheet it is given. After both adds, the order is the
        ' details sheet, the tool sheet, then the sheet that was left.
        wsToolMark = wss.Add(wss(1))
        wsToolMarkDetails = wss.Add(wss(1))
        wsToolMark.Cells.Font.Name = "Cambria"
        wsToolMarkDetails.Cells.Font.Name = "Cambria"
        Dim path As String = My.Application.Info.DirectoryPath
        Dim colWidth As List(Of Double)
        colWidth = New List(Of Double)
        xRow = 1

        ' Column widths are consumed in column order: A for class number, B for name, C for
        ' attendance (added below), then 18 for each tool.
        colWidth.Clear()
        colWidth.Add(10)
        colWidth.Add(48.29)

        getPartId()
        getSubName()
        getTermName()
        getAssessmentName()
        getDivName()
        getMaxMark()

        ' Without a sub-subject, subSubjectName stays Nothing. The save block below then skips the
        ' upload and only releases Excel.
        If SubSubjectId > 0 Then
            getSubSubjectName()
        Else
            subSubjectName = Nothing
        End If

        ' This must run before the headers, because dttool fixes how many columns the title and
        ' borders span.
        getCourseSubSubjectTools(transObj)

        'School
        setCellValues(wsToolMark, "A" & xRow, Alphabet(dttool.Rows.Count() + 2) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True)
        ' The title is merged from A to the last tool column. With 4 tools, Alphabet(4 + 2) is
        ' "G", and the tools occupy D to G.
        setCellValues(wsToolMark, "A" & xRow + 1, Alphabet(dttool.Rows.Count() + 2) & xRow + 1, True, True, 13, True, subName & " (" & subSubjectName & ") -" & cboTrial.Text & "(" & divName & ") " & gAcademicYearDesc, True)

        setCellValues(wsToolMark, "A" & xRow + 2, Alphabet(dttool.Rows.Count() + 2) & xRow + 2, True, True, 13, True, "", True)
        wsToolMark.Rows(xRow + 3).RowHeight = 76.5
        ' The admission number header sits in the same rows 4 and 5 as "Class No." on the tool
        ' sheet. This keeps the two sheets aligned row for row.
        setCellValues(wsToolMarkDetails, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Admn No.", True)
        setCellValues(wsToolMark, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Class No.", True)
        setCellValues(wsToolMark, "B" & xRow + 3, "B" & xRow + 4, True, True, 11, False, "Name", True)
        setCellValues(wsToolMark, "C" & xRow + 3, "C" & xRow + 4, True, True, 11, True, "Attendance", True)
        colWidth.Add(13.71)

        ' Tool i goes in column i + 3, so the first tool is in D. Row 4 holds the tool name turned
        ' 90 degrees, and row 5 holds its maximum mark in blue.
        For i = 0 To dttool.Rows.Count - 1
            setCellValues(wsToolMark, Alphabet(i + 3) & xRow + 3, Alphabet(i + 3) & xRow + 3, True, True, 11, True, dttool.Rows(i)("ToolName").ToString(), True)
            setCellValues(wsToolMark, Alphabet(i + 3) & xRow + 4, Alphabet(i + 3) & xRow + 4, True, True, 11, True, dttool.Rows(i)("MaxMark").ToString(), True)
            wsToolMark.Range(Alphabet(i + 3) & xRow + 3).Orientation = 90
            wsToolMark.Range(Alphabet(i + 3) & xRow + 4).Font.Color = ColorTranslator.ToOle(Color.Blue)
            colWidth.Add(18)
        Next

        xlSetColumnWidth(wsToolMark, 1, colWidth.ToArray)

        ' Student rows start at 6, right under the two header rows.
        xRow = 6

        For j = 0 To dtStud.Rows.Count - 1
            setCellValues(wsToolMarkDetails, "A" & xRow + j, "A" & xRow + j, False, False, 11, True, dtStud.Rows(j)("AdmissionNo").ToString(), True)
            setCellValues(wsToolMark, "A" & xRow + j, "A" & xRow + j, False, False, 11, True, dtStud.Rows(j)("ClassNo").ToString(), True)
            setCellValues(wsToolMark, "B" & xRow + j, "B" & xRow + j, False, False, 11, False, dtStud.Rows(j)("Name").ToString(), True)
            ' "P" is the default attendance. It is overwritten below only when the student has a
            ' mark row.
            setCellValues(wsToolMark, "C" & xRow + j, "C" & xRow + j, False, False, 11, True, "P", True)

            ' Every mark row is scanned for every student, so the work grows as students × mark
            ' rows × tools.
            For k = 0 To dtToolMarkDetails.Rows.Count - 1
                If dtToolMarkDetails.Rows(k)("AdmissionNo") = dtStud.Rows(j)("AdmissionNo") Then
                    setCellValues(wsToolMark, "C" & xRow + j, "C" & xRow + j, False, False, 11, True, dtToolMarkDetails.Rows(k)("Attendance").ToString(), True)
                    ' m starts at column D and advances for every tool, matched or not. This keeps
                    ' each mark under its own tool header.
                    m = 3
                    For i = 0 To dttool.Rows.Count - 1
                        If dtToolMarkDetails.Rows(k)("CourseSubSubjectTrialToolId") = dttool.Rows(i)("CourseSubSubjectTrialToolId") Then
                            setCellValues(wsToolMark, Alphabet(m) & xRow + j, Alphabet(m) & xRow + j, False, False, 11, True, dtToolMarkDetails.Rows(k)("ToolMark").ToString(), True)
                        End If
                        m = m + 1
                    Next
                End If
            Next
        Next
        ' Borders run from header row 4 to the last student row, which is 4 + count + 1. For 30
        ' students that gives rows 4 to 35, since the last student sits at 6 + 29. The columns run
        ' from 1 to tool count + 3.
        xRow = 4

        xlDrawLines(wsToolMark, xRow, xRow + dtStud.Rows.Count() + 1, 1, dttool.Rows.Count() + 3, 1, True, True, True, True, True, True, True, Excel.XlBorderWeight.xlThin, "0, 0, 0")

        With wsToolMark.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False

        End With

        With wsToolMarkDetails.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False

        End With
        ' Any failure while saving or uploading still releases the Excel objects before the error
        ' is reported.
        Try
            Dim Sheet_Names As New List(Of String)
            For Each Sheet As Object In appXL.Sheets
                Exit For
            Next

            ' Each folder level is created in turn, so the path exists even on a fresh machine.
            If Not DirectoryExists("C:\SCPRN") Then
                CreateDirectory("C:\SCPRN")
            End If
            If Not DirectoryExists("C:\SCPRN\TOWEB") Then
                CreateDirectory("C:\SCPRN\TOWEB")
            End If
            If Not DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") Then
                CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
            End If
            If Not DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markUpload") Then
                CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markUpload")
            End If
            path = "C:\SCPRN\TOWEB\RALLEREL\markUpload"

            ' "/" is replaced because it cannot appear in a Windows file name. "&" is replaced
            ' because it separates the fields in the parameter string passed to toWeb.
            subName = subName.Replace("&", "And")
            subName = subName.Replace("/", "-")
            ' A Nothing string equals "" in VB, so an empty sub-subject name is treated the same
            ' as a missing one.
            If subSubjectName <> Nothing Then
                subSubjectName = subSubjectName.Replace("&", "And")
                subSubjectName = subSubjectName.Replace("/", "-")
            End If
            assessmentName = assessmentName.Replace("&", "And")
            assessmentName = assessmentName.Replace("/", "-")

            If subSubjectName <> Nothing Then
                ' Any earlier file with the same name is removed first, so the save writes a new
                ' file. A name takes the form
                ' division_subject(subsubject)_term_assessment_SubSubjectTool.xlsx.
                If Dir(path & "\" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubjectTool & ".xlsx") <> "" Then
                    Kill(path & "\" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubjectTool & ".xlsx")
                End If
                wsToolMark.SaveAs(path & "\" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubjectTool & ".xlsx", System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)

                wbXl = appXL.Workbooks.Open(path & "\" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubjectTool & ".xlsx", False, False)
                clearExcelObjects(appXL, wbXl, wsToolMark, wsToolMarkDetails, FileNames)
                ' The file is sent with EntryType=5 and the user's id, name and password. It is
                ' deleted right after toWeb returns.
                toWeb("Mark Entry Upload", path & "\" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubjectTool & ".xlsx", "&EntryType=5&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & subName & "(" & subSubjectName & ")&Term=" & termName & "&Assessment=" & assessmentName)
                If Dir(path & "\" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubjectTool & ".xlsx") <> "" Then
                    Kill(path & "\" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubjectTool & ".xlsx")
                End If
                ' This is the only place uploadCount rises. getSubjects uses it to decide whether
                ' to show "No data for specified condition".
                uploadCount += 1
            Else
                clearExcelObjects(appXL, wbXl, wsToolMark, wsToolMarkDetails, FileNames)
            End If


        Catch ex As Exception
            clearExcelObjects(appXL, wbXl, wsToolMark, wsToolMarkDetails, FileNames)
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' TempCouSubTrTool is a comma list of trial-tool ids, for example "12,15", that narrows the
    ''' tools. Nothing or "" returns every tool for the trial. The result is also left in dttool.
    ''' </summary>
    Private Function getCourseSubjectTrialTools(Optional TempCouSubTrTool As String = Nothing, Optional transObj As OleDb.OleDbTransaction = Nothing) As DataTable

        Dim q As String = String.Empty

        getCourseSubjectTrialId(transObj)
        If TempCouSubTrTool = "" Then
            q = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark  " &
                 "FROM USACourseSubjectTrialTool INNER JOIN USAToolMaster ON USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId  " &
                 "WHERE USACourseSubjectTrialTool.CourseSubjectTrialId=" & courseSubjectTrialId & " ORDER BY USACourseSubjectTrialTool.ToolOrder,ToolName"
        Else
            q = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark  " &
                 "FROM USACourseSubjectTrialTool INNER JOIN USAToolMaster ON USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId  " &
                 "WHERE USACourseSubjectTrialTool.CourseSubjectTrialId=" & courseSubjectTrialId & " AND USACourseSubjectTrialTool.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & ") ORDER BY USACourseSubjectTrialTool.ToolOrder,ToolName"

        End If

        If transObj Is Nothing Then
            dttool = getDataTable(q, conSchool)
        Else
            dttool = getDataTable(q, conSchool, transObj)
        End If

        Return dttool

    End Function
    ''' <summary>
    ''' Returns the sub-subject's tools ordered by ToolOrder, then name. This order becomes the
    ''' left-to-right column order of the tool sheet.
    ''' </summary>
    Private Function getCourseSubSubjectTools(Optional transObj As OleDb.OleDbTransaction = Nothing) As DataTable
        Dim q As String = String.Empty
        getCourseSubSubjectTrialId(transObj)
        q = "SELECT USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId, USACourseSubSubjectTrialTool.MaxMark, USAToolMaster.ToolName
                    FROM USAToolMaster INNER JOIN USACourseSubSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubSubjectTrialTool.ToolId
                    WHERE (((USACourseSubSubjectTrialTool.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & "))
                    ORDER BY USACourseSubSubjectTrialTool.ToolOrder, USAToolMaster.ToolName"
        If transObj Is Nothing Then
            dttool = getDataTable(q, conSchool)
        Else
            dttool = getDataTable(q, conSchool, transObj)
        End If
        Return dttool
    End Function
    ''' <summary>
    ''' Returns False when the course subject's subject has status 'O', and True otherwise.
    ''' </summary>
    Private Function chkIfOptSub()

        Dim q As String = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus
                      FROM  USACourseSubject INNER JOIN
                      USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId
                      WHERE (USASubjectMaster.SubjectStatus = 'O') AND (USACourseSubject.CourseSubjectId = " & courseSubid & ")"

        ' This writes the shared dt field, replacing whatever another method last left in it.
        dt = getDataTable(q, conSchool)
        If dt.Rows.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
