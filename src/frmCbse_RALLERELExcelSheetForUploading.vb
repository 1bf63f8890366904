' Builds an Excel sheet for upload in which each student of the selected course who has a
' CBSERegNo gets one row: the school number, the registration number, the name, and then two
' columns per subject holding a subject code and an internal mark for the chosen term. Loading
' fills the course combo, and the term combo is then filled from the selected course. Generate
' checks the three inputs, shows the admin login dialog, and runs GenerateConvertedMarks only when
' that dialog reports pwdValid = 1. GenerateConvertedMarks queries students, options, marks and
' subject settings, stops with a message on empty results or blank subject codes, writes cells
' through setCellValues, and saves into the browsed folder.
Imports RALLEREL.mdlCombo
Imports RALLEREL.mdlConnection
Imports RALLEREL.mdlDatabase
Imports RALLEREL.mdlForm
Imports RALLEREL.mdlExcel
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlMsgBox
Imports RALLEREL.mdlTextbox
Imports RALLEREL.mdlStart
Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Math
Imports System.ComponentModel
Public Class frmCbse_RALLERELExcelSheetForUploading
    ''' <summary>
    ''' Holds the distinct SubjectId, SubjectName and SubjectCode rows taken from the students'
    ''' options during generation; it is replaced on each run.
    ''' </summary>
    Dim dt As New DataTable
    Dim dtSubject As New DataTable
    Dim dtMark As New DataTable
    ''' <summary>
    ''' Excel automation objects created for each generation and handed to clearExcelObjects after a
    ''' save or after error 1004.
    ''' </summary>
    Dim appXL As Excel.Application
    Dim wbXl As Excel.Workbook
    Dim wsXl As Excel.Worksheet
    ''' <summary>
    ''' Row and column cursor of the sheet being written; subjects start at column 4 (D) and each
    ''' takes two columns.
    ''' </summary>
    Dim xRow, xCol As Long
    Dim fileName As String
    ''' <summary>
    ''' Passed to the admin login dialog as FromForm.
    ''' </summary>
    Dim cnstFormCaption As String = "Generate CBSE - RALLEREL Data Excel Sheet For Uploading"

    ''' <summary>
    ''' initForm runs first, then refreshForm.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Clears the folder box, so the user has to browse again before isValidGenerate will pass.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        uTxtClear(txtBrowse)
        cboCourse.Select()
    End Sub

    ''' <summary>
    ''' Course has to be filled before term, because fillTerm reads cboCourse.SelectedValue.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillTerm()
    End Sub

    Private Sub fillCourse()
        ' DataSource is cleared first because WinForms refuses Items.Clear on a bound ComboBox.
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ' Lists only courses whose ConfirmCourse equals gcnstCourseTen, sorted by CourseOrder
        ' ascending; selecting the first row gives fillTerm a SelectedValue to use.
        ucboFillBySort("CourseID", "Description", "Courses WHERE (((Courses.ConfirmCourse)=" & strSQL(gcnstCourseTen) & "))", Me.cboCourse, conSchool, False, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
        If cboCourse.Items.Count > 0 Then
            cboCourse.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Terms offered are those with a trial row on any assessment of any subject in part
    ''' gcnstPart1Id of the selected course; DISTINCT collapses the repeats from the joins.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' With no course the term list stays empty, and isValidGenerate then rejects the request.
        If cboCourse.Items.Count > 0 Then
            Dim tblName As String = "USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId"
            Dim whereExpr As String = "WHERE (((USACoursePart.PartId)=" & gcnstPart1Id & ") "

            whereExpr = whereExpr & "AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") "
            ' Closes the last of the three parentheses opened after WHERE; the two conditions each
            ' close their own pairs.
            whereExpr = whereExpr + " ) "

            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", tblName & " " & whereExpr, Me.cboTerm, conSchool, False, False, False, False, False, "2", "Asc", "", Nothing)
            If cboTerm.Items.Count > 0 Then
                cboTerm.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks course, term and folder in that order; the first failure shows a message, moves focus
    ''' and returns False. Item counts are enough, because both fill methods select index 0 whenever
    ''' rows exist. VB compares a string to Nothing as an empty string, so an empty folder box
    ''' fails.
    ''' </summary>
    Private Function isValidGenerate() As Boolean
        If cboCourse.Items.Count = 0 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            isValidGenerate = False
            Exit Function
        ElseIf cboTerm.Items.Count = 0 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            isValidGenerate = False
            Exit Function
        ElseIf txtBrowse.Text = Nothing Then
            uMsgE("Select Folder")
            btnBrowse.Focus()
            isValidGenerate = False
            Exit Function
        End If
        isValidGenerate = True
    End Function

    ''' <summary>
    ''' Each query runs only if the one before it returned rows; students, then marks, then subject
    ''' settings. Each empty result ends the method with its own message.
    ''' </summary>
    Private Sub GenerateConvertedMarks()

        Dim dtStudent As New DataTable
        Dim dtSubject As New DataTable
        Dim dtMark As New DataTable
        Dim dtSubMark As New DataTable
        Dim dtAllOptions As New DataTable

        Dim drSubjectCode() As DataRow
        Dim drMark() As DataRow
        Dim drAllOptions() As DataRow
        Dim Message As String

        ' Blank registration numbers are excluded, and sorting by CBSERegNo fixes the order of the
        ' sheet rows.
        dtStudent = getDataTable("SELECT Students.AdmissionNo, Students.CBSERegNo, Students.Name, Students.CourseID, Students.TerminationStatus
                  FROM Students WHERE ((Not (Students.CBSERegNo)=" & Chr(34) & Chr(34) & ") AND ((Students.CourseID)=" & cboCourse.SelectedValue & ")) ORDER BY Students.CBSERegNo ", conSchool, Nothing)
        ' Every option a student chose in any part of the course; used for the blank-code check
        ' and, for subjects with SubjectStatus "O", to find each student's own subject code.
        dtAllOptions = getDataTable("SELECT USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectName, USASubjectMaster.SubjectCode, USAStudentOptions.CourseSubjectId, USASubjectMaster.SubjectId
                  FROM USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN 
                  USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                  WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, Nothing)

        If dtStudent.Rows.Count > 0 Then
            ' Marks for the selected term from assessments with ConsiderPromotion = "Y"; if one
            ' student has several rows for a subject, only the first row found is written.
            dtMark = getDataTable("SELECT DISTINCT USACourseFinalOverAll.AdmissionNo, Students.CourseID, USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.InternalMark
                      FROM (((Students INNER JOIN USACourseFinalOverAll ON Students.AdmissionNo = USACourseFinalOverAll.AdmissionNo) INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN 
                      USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) INNER JOIN USACourseSubjectAssessment ON (USACourseFinalAssessment.AssessmentId = USACourseSubjectAssessment.AssessmentId) AND (USACourseFinalOverAll.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)
                      WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)=""Y"")) ", conSchool, Nothing)
            If dtMark.Rows.Count > 0 Then
                ' One row per course subject that has final settings for this term on an
                ' assessment of type "I" in part gcnstPart1Id; SlOrder fixes the SUB1, SUB2 column
                ' order.
                dtSubMark = getDataTable("Select DISTINCT USACourseSubjectAssessment.CourseSubjectId, USASubjectMaster.SubjectCode, USACourseSubject.SlOrder, USASubjectMaster.SubjectName,USASubjectMaster.SubjectStatus
                                FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN 
                                USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON 
                                USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                                WHERE (((USACourseFinalSetting.TermId)=" & cboTerm.SelectedValue & ") AND ((USAAssessmentMaster.AssessmentType)=""I"") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)=""Y""))
                                ORDER BY USACourseSubject.SlOrder", conSchool, Nothing)
                If dtSubMark.Rows.Count > 0 Then
                    dt = dtAllOptions.DefaultView.ToTable(True, "SubjectId", "SubjectName", "SubjectCode")
                    ' A blank code here means exactly one space; subjects with status "O" are
                    ' skipped in the second check because their codes come from each student's
                    ' option row.
                    drSubjectCode = dt.Select("SubjectCode=' '")
                    drMark = dtSubMark.Select("SubjectCode=' ' AND SubjectStatus<>'O'")
                    ' Any blank code stops the run before Excel is started, and every affected
                    ' subject name is listed.
                    If drMark.Count > 0 Or drSubjectCode.Count > 0 Then
                        Message = "Subject code is not set for the following subjects "
                        For i = 0 To drMark.Count - 1
                            Message &= vbCrLf & " " & drMark(i)("SubjectName") & ","
                        Next i
                        For i = 0 To drSubjectCode.Count - 1
                            Message &= vbCrLf & " " & drSubjectCode(i)("SubjectName") & ","
                        Next
                        ' Removes only the comma after the last name; commas between names stay.
                        Message = Message.TrimEnd(CChar(","))
                        uMsgE(Message)
                        Exit Sub
                    End If
                    ' Written to column A on every row and used in the file name.
                    Dim SchoolNo As String = getParams("SCHOOLNO", conReg, Nothing)

                    Dim missingValue As Object = System.Reflection.Missing.Value
                    appXL = CreateObject("Excel.Application")
                    wbXl = appXL.Workbooks.Add
                    Dim wss As Excel.Sheets
                    wss = wbXl.Worksheets
                    ' Both sheets are inserted before the first existing sheet, so ws, added last,
                    ' ends up first; ws1 is only passed to cleanup.
                    Dim ws1 As Excel.Worksheet = wss.Add(wss.Item(1))
                    Dim ws As Excel.Worksheet = wss.Add(wss.Item(1))
                    ' Widths in column order from column 1: three fixed widths, then two per
                    ' subject. With 3 subjects that is 9 entries, for A to I.
                    Dim sWidth As List(Of Double) = New List(Of Double)
                    sWidth.Clear()
                    ws.Cells.Font.Name = "Arial"
                    ws.Columns.WrapText = True
                    Dim xAppPath As String = My.Application.Info.DirectoryPath
                    ''Column Headings
                    xRow = 1
                    Call setCellValues(ws, "A" & CStr(xRow), "A" & CStr(xRow), False, True, 10, 1, "SCH_NO", True, "192,192,192")
                    Call setCellValues(ws, "B" & CStr(xRow), "B" & CStr(xRow), False, True, 10, 1, "CANDID", True, "192,192,192")
                    Call setCellValues(ws, "C" & CStr(xRow), "C" & CStr(xRow), False, True, 10, 1, "CNAME", True, "192,192,192")
                    xCol = 4
                    sWidth.Add(8.43)
                    sWidth.Add(8.43)
                    sWidth.Add(27)
                    For i = 0 To dtSubMark.Rows.Count - 1
                        Call setCellValues(ws, getExcelColumnChar(xCol) & CStr(xRow), getExcelColumnChar(xCol) & CStr(xRow), False, True, 10, 1, "SUB" & (i + 1), True, "192,192,192")
                        Call setCellValues(ws, getExcelColumnChar(xCol + 1) & CStr(xRow), getExcelColumnChar(xCol + 1) & CStr(xRow), False, False, 10, 1, "SUB" & (i + 1) & "_IA", True, "255,255,0")
                        xCol = xCol + 2
                        sWidth.Add(8.43)
                        sWidth.Add(8.43)
                    Next i
                    xlSetColumnWidth(ws, 1, sWidth.ToArray)

                    'Data
                    For irow = 0 To dtStudent.Rows.Count - 1
                        ' Data starts on row 2, one row per student.
                        xRow = xRow + 1
                        ' The leading apostrophe makes Excel store the value as text, which keeps
                        ' leading zeros.
                        Call setCellValues(ws, "A" & CStr(xRow), "A" & CStr(xRow), False, False, 10, 1, "'" & SchoolNo, True, "")
                        Call setCellValues(ws, "B" & CStr(xRow), "B" & CStr(xRow), False, False, 10, 1, "'" & dtStudent.Rows(irow)("CBSERegNo"), True, "")
                        Call setCellValues(ws, "C" & CStr(xRow), "C" & CStr(xRow), False, False, 10, 1, dtStudent.Rows(irow)("Name"), True, "")
                        ' An empty result sends the student to the else branch, which writes codes
                        ' with zero marks; CopyToDataTable needs at least one row, so it is
                        ' guarded by the count.
                        drMark = dtMark.Select("AdmissionNo=" & dtStudent.Rows(irow)("AdmissionNo"))
                        If drMark.Count > 0 Then
                            dtSubject = drMark.CopyToDataTable()
                            xCol = 4
                            For subI = 0 To dtSubMark.Rows.Count - 1
                                ' Despite the name, this holds the student's mark rows for the
                                ' current subject.
                                drAllOptions = dtSubject.Select("CourseSubjectId=" & dtSubMark.Rows.Item(subI)("CourseSubjectId"))
                                ' For status "O" the code comes from the student's option row. A
                                ' student without that option gets both cells blank, and the jump
                                ' skips the mark cell.
                                If dtSubMark.Rows(subI)("SubjectStatus") = "O" Then
                                    drSubjectCode = dtAllOptions.Select("AdmissionNo=" & dtStudent.Rows(irow)("AdmissionNo") & " AND CourseSubjectId=" & dtSubMark.Rows(subI)("CourseSubjectId"))
                                    If drSubjectCode.Count > 0 Then
                                        Call setCellValues(ws, getExcelColumnChar(xCol) & CStr(xRow), getExcelColumnChar(xCol) & CStr(xRow), False, False, 10, 1, "'" & drSubjectCode(0)("SubjectCode"), True, "")
                                    Else
                                        Call setCellValues(ws, getExcelColumnChar(xCol) & CStr(xRow), getExcelColumnChar(xCol) & CStr(xRow), False, False, 10, 1, "", True, "")
                                        Call setCellValues(ws, getExcelColumnChar(xCol + 1) & CStr(xRow), getExcelColumnChar(xCol + 1) & CStr(xRow), False, False, 10, 2, "", True, "")
                                        GoTo nextSub
                                    End If
                                Else
                                    Call setCellValues(ws, getExcelColumnChar(xCol) & CStr(xRow), getExcelColumnChar(xCol) & CStr(xRow), False, False, 10, 1, "'" & dtSubMark.Rows(subI)("SubjectCode"), True, "")
                                End If
                                ' A missing mark row or a DBNull mark is written as the text
                                ' "0.0".
                                If drAllOptions.Count > 0 Then
                                    If Not IsDBNull(drAllOptions(0)("InternalMark")) Then
                                        Call setCellValues(ws, getExcelColumnChar(xCol + 1) & CStr(xRow), getExcelColumnChar(xCol + 1) & CStr(xRow), False, False, 10, 2, drAllOptions(0)("InternalMark"), True, "")
                                    Else
                                        Call setCellValues(ws, getExcelColumnChar(xCol + 1) & CStr(xRow), getExcelColumnChar(xCol + 1) & CStr(xRow), False, False, 10, 2, "'0.0", True, "")
                                    End If
                                Else
                                    Call setCellValues(ws, getExcelColumnChar(xCol + 1) & CStr(xRow), getExcelColumnChar(xCol + 1) & CStr(xRow), False, False, 10, 2, "'0.0", True, "")
                                End If
' The label sits before the increment, so skipped optional subjects still move on two columns.
nextSub:
                                xCol = xCol + 2
                            Next subI
                        Else
                            ' Same layout without marks: "0.0" for every subject the student has,
                            ' and two blanks for optional subjects the student did not choose.
                            xCol = 4
                            For subI = 0 To dtSubMark.Rows.Count - 1
                                If dtSubMark.Rows(subI)("SubjectStatus") = "O" Then
                                    drSubjectCode = dtAllOptions.Select("AdmissionNo=" & dtStudent.Rows(irow)("AdmissionNo") & " AND CourseSubjectId=" & dtSubMark.Rows(subI)("CourseSubjectId"))
                                    If drSubjectCode.Count > 0 Then
                                        Call setCellValues(ws, getExcelColumnChar(xCol) & CStr(xRow), getExcelColumnChar(xCol) & CStr(xRow), False, False, 10, 1, "'" & drSubjectCode(0)("SubjectCode"), True, "")
                                        Call setCellValues(ws, getExcelColumnChar(xCol + 1) & CStr(xRow), getExcelColumnChar(xCol + 1) & CStr(xRow), False, False, 10, 2, "'0.0", True, "")
                                    Else
                                        Call setCellValues(ws, getExcelColumnChar(xCol) & CStr(xRow), getExcelColumnChar(xCol) & CStr(xRow), False, False, 10, 1, "", True, "")
                                        Call setCellValues(ws, getExcelColumnChar(xCol + 1) & CStr(xRow), getExcelColumnChar(xCol + 1) & CStr(xRow), False, False, 10, 2, "", True, "")
                                    End If
                                Else
                                    Call setCellValues(ws, getExcelColumnChar(xCol) & CStr(xRow), getExcelColumnChar(xCol) & CStr(xRow), False, False, 10, 1, "'" & dtSubMark.Rows(subI)("SubjectCode"), True, "")
                                    Call setCellValues(ws, getExcelColumnChar(xCol + 1) & CStr(xRow), getExcelColumnChar(xCol + 1) & CStr(xRow), False, False, 10, 2, "'0.0", True, "")
                                End If
                                xCol = xCol + 2
                            Next subI
                        End If
                    Next irow
                    ' Sheet name and file name share the "X_" & getConShort(gAcademicYearDesc) &
                    ' "_IA" part; the file name begins with a backslash, so it joins straight onto
                    ' the folder path.
                    ws.Name = "X_" & getConShort(gAcademicYearDesc) & "_IA"
                    fileName = "\L" & SchoolNo & "_" & "X_" & getConShort(gAcademicYearDesc) & "_IA"
                    Dim filepath As String

                    filepath = txtBrowse.Text & fileName
                    ' The handler covers only the delete, the save and the cleanup; errors raised
                    ' earlier go up to the Try in btnGenerate_Click.
                    On Error GoTo Err_Display
                    ' Any file with the same path is deleted first, so SaveAs finds no file of
                    ' that name.
                    If Dir(filepath) <> "" Then Kill(filepath)
                    ws.SaveAs(filepath)
                    clearExcelObjects(appXL, wbXl, ws, ws1, missingValue, Nothing)
                    uMsgI("Generated Successfully")
' A successful save also falls through to here with Err.Number 0, so nothing more runs. Error 1004
' is reported as the file being open, and the Excel objects are released.
Err_Display:
                    If Err.Number = 1004 Then
                        uMsgE("Excel file is opened, close and generate again")
                        clearExcelObjects(appXL, wbXl, ws, ws1, missingValue, Nothing)
                    End If
                Else
                    uMsgE("Final Settings not done")
                    Exit Sub
                End If
            Else
                uMsgE("Mark entry not generated")
                Exit Sub
            End If
        Else
            uMsgE("No Data For Specified Condition")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Despite their names, rowNum and colNum are the two corner addresses of the range, and every
    ''' call here passes one cell twice. HAlign 0 centres, 1 left-aligns and 2 right-aligns; other
    ''' values leave the alignment alone.
    ''' </summary>
    Private Sub setCellValues _
(ByVal xlsheet As Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, _
ByVal bold As Boolean, ByVal fontSize As Integer, ByVal HAlign As Integer, _
ByVal val As String, ByVal wrap As Boolean, ByVal rgbColors As String, _
Optional ByVal italics As Boolean = False)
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
        Select Case HAlign
            Case 0
                rng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Case 1
                rng.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Case 2
                rng.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        End Select
        rng.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        ' A Nothing value is written as an empty cell.
        If val Is Nothing Then
            rng.Value = ""
        Else
            rng.Value = val
        End If
        If wrap Then
            rng.WrapText = True
        End If
        ' rgbColors is "r,g,b", such as "192,192,192", which RGB gets as three parts; an empty
        ' string means no fill, and fewer than three parts throws.
        If rgbColors <> "" Then
            Dim rgbColor As String()
            rgbColor = Split(rgbColors, ",")
            rng.Interior.Color = RGB(rgbColor(0), rgbColor(1), rgbColor(2))
        End If
        rng = Nothing
    End Sub

    ''' <summary>
    ''' Errors from filling the combos are reported through errorTrap rather than stopping the form.
    ''' </summary>
    Private Sub frmCbse_RALLERELExcelSheetForUploading_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim fDlg As New FolderBrowserDialog
        ' Cancelling keeps whatever path was there before.
        If Not fDlg.ShowDialog() = DialogResult.OK Then Exit Sub
        txtBrowse.Text = fDlg.SelectedPath
    End Sub
    ''' <summary>
    ''' The cursor is reset both after a normal run and in the handler, so it never stays on wait.
    ''' </summary>
    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        Try
            If Not isValidGenerate() Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' Settings go onto the dialog's default instance before ShowDialog, and pwdValid is
            ' read after it closes; only the value 1 starts generation.
            frmSystemAdminLogin.FromForm = cnstFormCaption
            frmSystemAdminLogin.generatePwd = "1234"
            frmSystemAdminLogin.ShowDialog()
            frmSystemAdminLogin.BringToFront()
            If frmSystemAdminLogin.pwdValid = 1 Then
                GenerateConvertedMarks()
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the fixed document address with the system's default handler; failures go to
    ''' errorTrap.
    ''' </summary>
    Private Sub lnkCbse_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkCbse.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://cbse.nic.in/newsite/attach/ds1018.pdf")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Any key, not only Enter, moves focus to the term combo.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        cboTerm.Focus()
    End Sub

    ''' <summary>
    ''' Any key in the term combo moves focus to the browse button.
    ''' </summary>
    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        btnBrowse.Focus()
    End Sub

    ''' <summary>
    ''' Reloads both combos and clears the folder box.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Call refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Close failures are reported through errorTrap, and the cursor is reset.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
