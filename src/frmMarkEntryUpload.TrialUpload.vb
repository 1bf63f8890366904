Option Strict Off
Imports Microsoft.Office.Interop
Imports System.IO

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

#Region "Module Wise Declarations"
    ''' <summary>
    ''' This is the last part of the saved file name, so every trialUpload file ends in
    ''' _Assessment.xlsx.
    ''' </summary>
    Dim trial As String = "Assessment"
    ''' <summary>
    ''' Shown in the Part 1 header of trialUpload as Mark (maxMark).
    ''' </summary>
    Dim maxMark As Integer
    ''' <summary>
    ''' Selects the USAGradeMaster rows whose highest GradePoint is shown as the maximum in the mark
    ''' method headers of both uploads.
    ''' </summary>
    Dim gradeTypeId As Integer
    ''' <summary>
    ''' Outside Part 1, M selects numeric marks. trialUpload calls getGrade only for G and writes
    ''' the Grade column for any other value, while toolUpload treats every value except M as
    ''' grades.
    ''' </summary>
    Dim entryMethod As String
#End Region

#Region "Office Control Declarations"
    ''' <summary>
    ''' Shared by trialUpload and toolUpload. Each call starts a new Excel instance and workbook and
    ''' overwrites these, and wbXl is reassigned again when the saved file is reopened.
    ''' </summary>
    Dim appXL As Excel.Application
    Dim wbXl As Excel.Workbook
#End Region

#Region "Global Variables"
    ''' <summary>
    ''' This row cursor is shared by both uploads; each sets it before use, first for the titles and
    ''' then for the first student row.
    ''' </summary>
    Dim xRow As Long
    ''' <summary>
    ''' These are cleared at the start of each upload and filled by the getters. After "/" and
    ''' "&amp;" are replaced, they form the file name and the query parameters.
    ''' </summary>
    Dim divName As String
    Dim optsubname As String
    Dim termName As String
    Dim assessmentName As String
#End Region

#Region "Controls"
#End Region

#Region "Excel Subs"
    ''' <summary>
    ''' Builds a single-value entry sheet per student for the assessment chosen in cboTrial, saves
    ''' it, sends it through toWeb with EntryType=1 and removes the local file. dtStud carries
    ''' AdmissionNo, ClassNo and Name, plus Attendance and Mark, Mark, or Grade as the layout needs.
    ''' Errors while building the sheet are not caught here; only the save and upload step reports
    ''' through errorTrap.
    ''' </summary>
    Private Sub trialUpload(ByVal dtStud As DataTable, Optional ByVal tranObj As OleDb.OleDbTransaction = Nothing)
        divName = Nothing
        subName = Nothing
        optsubname = Nothing
        termName = Nothing
        assessmentName = Nothing
        ' Counts the students actually written; this count sets the lower edge of the borders.
        Dim attPresentCount As Integer = 0
        Dim miss As Object = System.Reflection.Missing.Value
        '------------------------
        'Create Excel Object
        '------------------------
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add
        Dim xlEntrySheet As Excel.Worksheet, xlStudSheet As Excel.Worksheet
        With wbXl.Worksheets
            '----------------------------
            'Delete extra worksheets 
            '----------------------------
            For i As Integer = 1 To .Count - 1
                ' Always deleting the first sheet leaves exactly one default sheet.
                .Item(1).Delete()
            Next
1001:
            '---------------------------------------------------------
            'Worksheets(1) - Entry
            'Worksheets(2) - Validation of Marks
            '---------------------------------------------------------
            xlEntrySheet = .Add(.Item(1), Type.Missing, Type.Missing, Type.Missing)
            ' Both Adds insert before the current first sheet, so xlStudSheet, added last, becomes
            ' the first sheet and xlEntrySheet the second.
            xlStudSheet = .Add(.Item(1), Type.Missing, Type.Missing, Type.Missing)
        End With
        '----------------------
        'Set the font for Excel
        '----------------------
        xlEntrySheet.Cells.Font.Name = "Cambria"
        ' WrapText keeps long names and titles inside their set column widths.
        xlEntrySheet.Columns.WrapText = True
        '----------------------------------------
        xlStudSheet.Cells.Font.Name = "Cambria"
        xlStudSheet.Columns.WrapText = True
        '----------------------
        Dim strPath As String = My.Application.Info.DirectoryPath
        ' These getters must run before any title is written, because the titles and the file name
        ' use their results.
        getPartId(Nothing)
        getSubName()
        getTermName()
        getAssessmentName()
        getDivName()
        '----------------------
        getMaxMark()
        '----------------
        'Place values on the cells
        '---------------------------
        'Header rows
        '-------------
        If optSubId > 0 Then
            getOptSubName()
        Else
            optsubname = Nothing
        End If
        xRow = 1
        ' Part 1 uses four columns, A to D (Class No., Name, Attendance, Mark), so its titles span
        ' A to D; other parts use three columns, A to C.
        If cboPart.Tag = gcnstPart1Id Then
            setCellValues(xlEntrySheet, "A" & xRow, "D" & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            ' Here the bracketed optional subject name follows subName and comes before the
            ' assessment text.
            If optsubname <> Nothing Then
                setCellValues(xlEntrySheet, "A" & xRow + 1, "D" & xRow + 1, True, True, 13, True, subName & "(" & optsubname & ") " & "-" & cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
            Else
                setCellValues(xlEntrySheet, "A" & xRow + 1, "D" & xRow + 1, True, True, 13, True, subName & " " & "-" & cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
            End If
            setCellValues(xlEntrySheet, "A" & xRow + 2, "D" & xRow + 2, True, True, 13, True, "", True, False)
            '-------------------
            'Set column widths
            '-------------------
            xlSetColumnWidth(xlEntrySheet, 1, {10, 48.29, 13.71, 14.43})
        Else
            setCellValues(xlEntrySheet, "A" & xRow, "C" & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(xlEntrySheet, "A" & xRow + 1, "C" & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
            setCellValues(xlEntrySheet, "A" & xRow + 2, "C" & xRow + 2, True, True, 13, True, "", True, False)
            '-------------------
            'Set column widths
            '-------------------
            xlSetColumnWidth(xlEntrySheet, 1, {10, 48.29, 14.43})
            ' getGrade is called only for entryMethod G outside Part 1.
            If entryMethod = "G" Then getGrade(Nothing)
        End If
        '-----------------
        setCellValues(xlStudSheet, "A" & xRow + 3, "A" & xRow + 3, True, True, 11, True, "Admn No.", True, False)
        setCellValues(xlEntrySheet, "A" & xRow + 3, "A" & xRow + 3, True, True, 11, True, "Class No.", True, False)
        setCellValues(xlEntrySheet, "B" & xRow + 3, "B" & xRow + 3, True, True, 11, False, "Name", True, False)
        If cboPart.Tag = gcnstPart1Id Then
            setCellValues(xlEntrySheet, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Attendance", True, False)
            setCellValues(xlEntrySheet, "D" & xRow + 3, "D" & xRow + 3, True, True, 11, True, "Mark" & " " & "(" & maxMark & ")", True, False)
        Else
            If entryMethod = "M" Then
                Dim mstrSQL As String
                ' The mark method header shows the highest GradePoint for gradeTypeId; for
                ' example, Mark (4) when that maximum is 4.
                mstrSQL = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
                dt = getDataTable(mstrSQL, conSchool, Nothing)
                setCellValues(xlEntrySheet, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Mark" & " " & "(" & dt.Rows(0).Item(0).ToString & ")", True, False)
            Else
                setCellValues(xlEntrySheet, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Grade", True, False)
            End If
        End If
        ' Students start on row 5, directly under the single header row, and student stdIndx goes
        ' to row 5 + stdIndx on both sheets.
        xRow = 5
        For stdIndx As Integer = 0 To dtStud.Rows.Count - 1
            ' Rows with a null AdmissionNo are skipped. Row placement still follows stdIndx, so a
            ' skipped student leaves its row blank.
            If Not IsDBNull(dtStud.Rows(stdIndx)("AdmissionNo")) Then
                attPresentCount = attPresentCount + 1
                setCellValues(xlStudSheet, "A" & xRow + stdIndx, "A" & xRow + stdIndx, False, False, 11, True, dtStud.Rows(stdIndx)("AdmissionNo").ToString, True, False)
                setCellValues(xlEntrySheet, "A" & xRow + stdIndx, "A" & xRow + stdIndx, False, False, 11, True, dtStud.Rows(stdIndx)("ClassNo").ToString, True, False)
                setCellValues(xlEntrySheet, "B" & xRow + stdIndx, "B" & xRow + stdIndx, False, False, 11, False, dtStud.Rows(stdIndx)("Name").ToString, True, False)
                If cboPart.Tag = gcnstPart1Id Then
                    ' The P default is written and then replaced at once by the Attendance value
                    ' from dtStud.
                    setCellValues(xlEntrySheet, "C" & xRow + stdIndx, "C" & xRow + stdIndx, False, False, 11, True, "P", True, False)
                End If
                If cboPart.Tag = gcnstPart1Id Then
                    setCellValues(xlEntrySheet, "C" & xRow + stdIndx, "C" & xRow + stdIndx, False, False, 11, True, dtStud.Rows(stdIndx)("Attendance").ToString, True, False)
                    setCellValues(xlEntrySheet, "D" & xRow + stdIndx, "D" & xRow + stdIndx, False, False, 11, True, dtStud.Rows(stdIndx)("Mark").ToString, True, False)
                ElseIf entryMethod = "M" Then
                    setCellValues(xlEntrySheet, "C" & xRow + stdIndx, "C" & xRow + stdIndx, False, False, 11, True, dtStud.Rows(stdIndx)("Mark").ToString, True, False)
                Else
                    setCellValues(xlEntrySheet, "C" & xRow + stdIndx, "C" & xRow + stdIndx, False, False, 11, True, dtStud.Rows(stdIndx)("Grade").ToString, True, False)
                End If
            End If
        Next
        If cboPart.Tag = gcnstPart1Id Then
            ' The borders run from header row 4 to 4 + written students. With 25 students all
            ' written, that is row 29, the last filled row (5 + 24); Part 1 uses four columns and
            ' other parts three.
            xlDrawLines(xlEntrySheet, xRow - 1, xRow + attPresentCount - 1, 1, 4, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        Else
            xlDrawLines(xlEntrySheet, xRow - 1, xRow + attPresentCount - 1, 1, 3, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        End If
        '-------------------
        'Page Setup Options
        '-------------------
        With xlEntrySheet.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With
        '----------------------------
        'Page Setup Options
        '----------------------------
        With xlStudSheet.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With
2002:
        Try
            Dim path As New List(Of String)
            Dim item As Object
            For Each item In appXL.Sheets
                Exit For
            Next item
            '----------
            'Save File
            '----------
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN") = False Then FileIO.FileSystem.CreateDirectory("C:\SCPRN")
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB") = False Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB")
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") = False Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markUpload") = False Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markUpload")
            ' The names below are changed before they are used: "/" becomes "-" because it is a
            ' path separator in the file name, and "&" becomes "And" because it separates
            ' parameters in the query string.
            Dim dirPath As String = "C:\SCPRN\TOWEB\RALLEREL\markUpload"

            '-----
            'save filename: Division_Subject_Term_Assessment_Trial
            '-----
            subName = subName.Replace("/", "-")
            subName = subName.Replace("&", "And")
            If optsubname <> Nothing Then
                optsubname = optsubname.Replace("/", "-")
                optsubname = optsubname.Replace("&", "And")
            End If
            assessmentName = assessmentName.Replace("/", "-")
            assessmentName = assessmentName.Replace("&", "And")
            Dim misValue As Object = Type.Missing
            Dim optMissing As Object = Type.Missing


            ' The file is named division_subject_term_assessment_Assessment.xlsx. Any older copy
            ' is deleted first, so SaveAs never meets an existing file.
            If optsubname <> Nothing Then
                If Dir(dirPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx") <> "" Then
                    Kill(dirPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx")
                End If
                xlEntrySheet.SaveAs(dirPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx")
                ' The steps run in order: save, reopen, clearExcelObjects, toWeb with EntryType=1,
                ' then delete. The file stays on disk only for the upload, and SubjectName carries
                ' optsubname when it is set.
                wbXl = appXL.Workbooks.Open(dirPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx", False, False)
                clearExcelObjects(appXL, wbXl, xlEntrySheet, xlStudSheet, miss, Nothing)
                toWeb("Mark Entry Upload", dirPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx", "&EntryType=1" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & optsubname & "&Term=" & termName & "&Assessment=" & assessmentName)
                If Dir(dirPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx") <> "" Then
                    Kill(dirPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx")
                End If
            Else
                If Dir(dirPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx") <> "" Then
                    Kill(dirPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx")
                End If
                xlEntrySheet.SaveAs(dirPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx")
                wbXl = appXL.Workbooks.Open(dirPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx", False, False)
                clearExcelObjects(appXL, wbXl, xlEntrySheet, xlStudSheet, miss, Nothing)
                toWeb("Mark Entry Upload", dirPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx", "&EntryType=1" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & subName & "&Term=" & termName & "&Assessment=" & assessmentName)
                If Dir(dirPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx") <> "" Then
                    Kill(dirPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & trial & ".xlsx")
                End If
            End If
            ' The upload is counted only when saving and uploading finish without an exception. A
            ' failure clears the Excel objects, reports through errorTrap and leaves the sub.
            uploadCount = uploadCount + 1
            '------------------------
        Catch ex As Exception
            clearExcelObjects(appXL, wbXl, xlEntrySheet, xlStudSheet, miss, Nothing)
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try

    End Sub

#End Region

End Class
