Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Reflection

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the current student's (admnno) trial-level entry for courseSubjectTrialId, with its
    ''' tool and criteria rows, inside the caller's transaction. Rows are deleted from the bottom
    ''' up: criteria, then tools, then the trial detail row, because each lower table points at the
    ''' row above by id. Only the first matching trial detail row is handled. The form-level dt,
    ''' trialEntrysDetId and toolEntryDetId are overwritten.
    ''' </summary>
    Private Sub deleteCriteria(ByVal tranObj As OleDbTransaction)
        Dim str As String

        str = "Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId  Where (((USATrialMarkEntry.CourseSubjectTrialId) =" + CStr(courseSubjectTrialId) + ") And ((USATrialMarkEntryDet.AdmissionNo) =" + CStr(admnno) + " )) "
        dt = getDataTable(str, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            trialEntrysDetId = dt.Rows(0).Item(0)
            str = "SELECT USAToolMarkEntryDet.ToolEntryDetId
                    From USAToolMarkEntryDet
                    Where (((USAToolMarkEntryDet.TrialEntryDetId) = " + CStr(trialEntrysDetId) + "))"
            dt = getDataTable(str, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                ' The loop walks the tool ids held in dt. The criteria check below reads into its
                ' own table and does not replace dt, so the rows stay valid while the loop runs.
                For k As Integer = 0 To dt.Rows.Count - 1 Step 1
                    toolEntryDetId = dt.Rows(k)("ToolEntryDetId")
                    str = "Select USACriteriaMarkEntryDet.CriteriaEntryDetId From USACriteriaMarkEntryDet Where (((USACriteriaMarkEntryDet.ToolEntryDetId) =" + CStr(toolEntryDetId) + ")) "
                    If getDataTable(str, conSchool, tranObj).Rows.Count > 0 Then
                        deleteRecords("USACriteriaMarkEntryDet", "ToolEntryDetId=" + CStr(toolEntryDetId), conSchool, tranObj)
                    End If
                Next
                ' All tool rows of the trial detail are removed only after their criteria rows are
                ' gone.
                deleteRecords("USAToolMarkEntryDet", "TrialEntryDetId=" + CStr(trialEntrysDetId), conSchool, tranObj)
            End If
            ' The trial detail row is deleted even when it had no tool rows.
            deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" + CStr(trialEntrysDetId), conSchool, tranObj)
        End If
    End Sub
    ''' <summary>
    ''' Works like deleteCriteria, but removes only the tool rows whose CourseSubjectTrialToolId is
    ''' in TempCouSubTrTool, plus their criteria rows. The trial detail row itself stays.
    ''' TempCouSubTrTool is pasted into an SQL IN list, so it must be a comma-separated list of ids.
    ''' </summary>
    Private Sub deleteTempCriteria(ByVal tranObj As OleDbTransaction, ByVal TempCouSubTrTool As String)
        Dim str As String

        str = "Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId  Where (((USATrialMarkEntry.CourseSubjectTrialId) =" + CStr(courseSubjectTrialId) + ") And ((USATrialMarkEntryDet.AdmissionNo) =" + CStr(admnno) + " )) "
        dt = getDataTable(str, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            trialEntrysDetId = dt.Rows(0).Item(0)
            str = "SELECT USAToolMarkEntryDet.ToolEntryDetId
                    From USAToolMarkEntryDet
                    Where (((USAToolMarkEntryDet.TrialEntryDetId) = " + CStr(trialEntrysDetId) + ") And USAToolMarkEntryDet.CourseSubjectTrialToolId IN(" + TempCouSubTrTool + "))"
            dt = getDataTable(str, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                For k As Integer = 0 To dt.Rows.Count - 1 Step 1
                    toolEntryDetId = dt.Rows(k)("ToolEntryDetId")
                    str = "Select USACriteriaMarkEntryDet.CriteriaEntryDetId From USACriteriaMarkEntryDet Where (((USACriteriaMarkEntryDet.ToolEntryDetId) =" + CStr(toolEntryDetId) + ")) "
                    If getDataTable(str, conSchool, tranObj).Rows.Count > 0 Then
                        deleteRecords("USACriteriaMarkEntryDet", "ToolEntryDetId=" + CStr(toolEntryDetId), conSchool, tranObj)
                    End If
                Next
                ' The same id filter as the select above limits this delete, so tool rows of other
                ' tools under this trial detail remain.
                deleteRecords("USAToolMarkEntryDet", "TrialEntryDetId=" + CStr(trialEntrysDetId) + "And USAToolMarkEntryDet.CourseSubjectTrialToolId IN(" + TempCouSubTrTool + ")", conSchool, tranObj)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Makes sure the folder chain exists, one level at a time, and builds the local path of the
    ''' sub-subject workbook in markImportExcelDir. Unless offline import is chosen, it also removes
    ''' any old copy and requests a new download under the same file name.
    ''' </summary>
    Private Sub getSubSubjectFile()
        If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN") Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN")
        End If
        If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB") Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB")
        End If
        If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
        End If
        If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markImport") Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markImport")
        End If

        ' The replacements change the form-level names in place, so later uses see the cleaned
        ' names. A second run finds nothing left to replace.
        subName = subName.Replace("&", "And")
        subName = subName.Replace("/", "-")
        If subSubjectName <> Nothing Then
            subSubjectName = subSubjectName.Replace("&", "And")
            subSubjectName = subSubjectName.Replace("/", "-")
        End If
        assessmentName = assessmentName.Replace("&", "And")
        assessmentName = assessmentName.Replace("/", "-")
        ' The name ends in _SubSubject.xlsx, which keeps it apart from the tool workbook of the
        ' same division, subject, term and assessment.
        markImportExcelDir = "C:\SCPRN\TOWEB\RALLEREL\markImport\" + divName + "_" + subName + "(" + subSubjectName + ")" + "_" + termName + "_" + assessmentName + "_SubSubject.xlsx"
        If chkOfflineImport.Checked = False Then
            ' With the stale copy gone, a failed download leaves no file. SubSubjectImport then
            ' logs the file as not received instead of reading old marks.
            If Dir(markImportExcelDir) <> "" Then
                Kill(markImportExcelDir)
            End If
            ' EntryType=4 requests this workbook. The filename sent must equal the file part of
            ' markImportExcelDir, or the import will not find the download.
            Call toWeb("Mark Entry Import", "&EntryType=4&UserId=" + CStr(userId) + "&UserName=" + userName + "&Password=" + userPswrd + "&filename=" + divName + "_" + subName + "(" + subSubjectName + ")" + "_" + termName + "_" + assessmentName + "_SubSubject.xlsx&rand=55", "")
        End If
    End Sub

    ''' <summary>
    ''' Imports the marks of one sub-subject workbook inside the caller's transaction. The file is
    ''' opened only if it exists. The sheet, admission-number, import and conversion checks must all
    ''' pass before the trial entry header and the per-student detail rows are saved. A failed check
    ''' either logs a status row or saves the sheet back, and every path that opened the file ends
    ''' with Excel cleanup and deletion of the workbook.
    ''' </summary>
    Private Sub SubSubjectImport(ByVal tranObj As OleDbTransaction)
        'Excel Import for Mark Entry Form

        Dim wsXl3 As Microsoft.Office.Interop.Excel.Worksheet
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet

        Dim drFoundGrades() As DataRow
        Dim i As Integer
        Dim cnt As Integer
        Dim count As Integer
        Dim obj As Object
        ' These values are reset once here, not for each row. Grade, mark and markPer therefore
        ' carry over from one student to the next unless they are reassigned.
        maxMark = 0
        cnt = 0
        mark = Nothing
        attendance = Nothing
        markPer = Nothing
        admnno = 0
        grade = 0

        Dim openFileDialog1 As New OpenFileDialog()

        openFileDialog1.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        openFileDialog1.Filter = "Excel files (*.xlsx)|*.xlsx"

        ' The dialog is never shown and only holds the path. Dir returns an empty string when that
        ' file is missing.
        openFileDialog1.FileName = markImportExcelDir
        Dim filterCriteria1 As String = Dir(openFileDialog1.FileName)
        Call getSubSubjectIds(tranObj)

        If filterCriteria1 <> "" Then
            appXL = New Microsoft.Office.Interop.Excel.Application
            lblUser.Text = " "
            lblUser.Text = userName + " - " + subName + " Importing"
            wbXl = appXL.Workbooks.Open(openFileDialog1.FileName)

            Dim tmp As Microsoft.Office.Interop.Excel.Worksheet
            ' count starts at 0 and is not reset between the two loops. The first loop stops on
            ' the second sheet, which holds the marks and becomes wsXl. The second loop reaches 3
            ' on its first pass, so the first sheet becomes wsXl2, the sheet with the admission
            ' numbers.
            For Each tmp In appXL.Sheets
                count = count + 1
                If count = 2 Then
                    wsXl = wbXl.Worksheets(tmp.Name)
                    Exit For
                End If
            Next
            For Each tmp In appXL.Sheets
                count = count + 1
                If count = 3 Then
                    wsXl2 = wbXl.Worksheets(tmp.Name)
                    Exit For
                End If
            Next

            If checkValidExcel(wsXl) Then
                If checkValidExcelAdmn(wsXl2) Then
                    If validImport(wsXl, tranObj) Then
                        If SubSubjectConversionChecking(tranObj) = True Then
                            saveSubSubjectTrialMarkEntry(tranObj)
                            saveSubSubjectTrialMarkentryBy(tranObj)
                            ' Student rows start at row 5, one row earlier than in the tool
                            ' workbook. Column 1 is the class number, 2 the name, 3 attendance and
                            ' 4 the mark. The admission number is read from the same row of wsXl2,
                            ' so both sheets must list students in the same order.
                            For i = 5 To wsXl.UsedRange.Rows.Count
                                classno = wsXl.Cells(i, 1).value
                                studName = wsXl.Cells(i, 2).value
                                admnno = wsXl2.Cells(i, 1).value

                                Dim str As String
                                str = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId, USASubSubjectTrialMarkEntry.TermId
                                    FROM USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                                    WHERE (((USASubSubjectTrialMarkEntryDet.AdmissionNo)=" & admnno & ") AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
                                dt = mdlDatabase.getDataTable(str, conSchool, tranObj)
                                ' If an entry exists and replace is unchecked, the row is skipped
                                ' and the stored marks stay.
                                If dt.Rows.Count > 0 Then
                                    If chkRplceMrkEntry.Checked = True Then
                                        ' deleteSubSubjectTrial removes only the detail row, and
                                        ' it refills dt, so getGrade below must run before dt is
                                        ' filtered.
                                        Call deleteSubSubjectTrial(tranObj)
                                        If wsXl.Cells(i, 3).value = "A" Or wsXl.Cells(i, 3).value = "a" Then
                                            attendance = "A"
                                            cnt = 1
                                            Call saveSubSubjectTrialMarkEntryDet(cnt, tranObj)
                                        Else
                                            attendance = "P"

                                            ' A present student with an empty mark cell gets no
                                            ' detail row. With replace checked, the old row is
                                            ' already deleted.
                                            If wsXl.Cells(i, 4).value IsNot Nothing Then
                                                mark = wsXl.Cells(i, 4).value
                                                ' Example: mark 42 with maxMark 50 gives 42 / 50 *
                                                ' 100 = 84 before ourRound. A mark that is text and
                                                ' not a number makes Convert.ToDecimal throw, and
                                                ' the exception leaves this method, since no error
                                                ' handler is set on this path.
                                                markPer = ourRound(CDec(Convert.ToDecimal(wsXl.Cells(i, 4).value) / CDec(maxMark)) * 100)
                                                Call getGrade(tranObj)
                                                ' The grade comes from the first band whose
                                                ' MinPercentage and MaxPercentage enclose markPer.
                                                ' If no band matches, grade keeps its earlier value.
                                                drFoundGrades = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                If drFoundGrades.Count > 0 Then
                                                    grade = drFoundGrades(0)("GradeId")
                                                End If

                                                cnt = 2
                                                Call saveSubSubjectTrialMarkEntryDet(cnt, tranObj)
                                            End If
                                        End If
                                    End If

                                Else
                                    ' No entry exists yet, so this delete finds nothing to remove.
                                    ' The student is then stored with the same steps as in the
                                    ' replace branch.
                                    Call deleteSubSubjectTrial(tranObj)
                                    If wsXl.Cells(i, 3).value = "A" Or wsXl.Cells(i, 3).value = "a" Then
                                        attendance = "A"
                                        cnt = 1
                                        Call saveSubSubjectTrialMarkEntryDet(cnt, tranObj)
                                    Else
                                        attendance = "P"

                                        If wsXl.Cells(i, 4).value IsNot Nothing Then
                                            mark = wsXl.Cells(i, 4).value
                                            markPer = ourRound(CDec(Convert.ToDecimal(wsXl.Cells(i, 4).value) / CDec(maxMark)) * 100)
                                            Call getGrade(tranObj)
                                            drFoundGrades = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                            If drFoundGrades.Count > 0 Then
                                                grade = drFoundGrades(0)("GradeId")
                                            End If

                                            cnt = 2
                                            Call saveSubSubjectTrialMarkEntryDet(cnt, tranObj)
                                        End If
                                    End If
                                End If
                            Next
                            obj = Missing.Value
                            appXL.DisplayAlerts = False
                            ' UpdtUploadMark runs once, after all rows. Execution then falls
                            ' through to the shared cleanup at label 2 and the file deletion.
                            Call UpdtUploadMark(tranObj, Nothing)
                            Call imported()
                        Else
                            ' The conversion is already done, so no marks are written. Only the
                            ' status is logged and the sheet is saved over the file.
                            dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Sub Subject Conversion is done")
                            obj = Missing.Value

                            appXL.DisplayAlerts = False
                            ' If SaveAs or the first cleanup fails, control lands on label 4 with
                            ' a nonzero Err.Number and falls through to the cleanup at label 2. On
                            ' success it jumps to label 3, so the Excel objects are not cleaned up
                            ' twice.
                            On Error GoTo 4
                            wsXl.SaveAs(openFileDialog1.FileName)
                            Call clearExcelObjects(appXL, wbXl, wsXl, ws, obj, Nothing)
4:                          If Err.Number = 0 Then
                                GoTo 3
                            End If
                        End If
                    Else
                        ' This branch runs when validImport returns false. No status row is added
                        ' here: the sheet is saved back, and errors are handled through label 5
                        ' the same way as in the conversion branch.
                        obj = Missing.Value

                        appXL.DisplayAlerts = False
                        On Error GoTo 5
                        wsXl.SaveAs(openFileDialog1.FileName)
                        Call clearExcelObjects(appXL, wbXl, wsXl, wsXl3, obj, Nothing)
5:                      If Err.Number = 0 Then
                            GoTo 3
                        End If
                    End If
                Else
                    ' After this cleanup the code jumps past label 2, so the Excel objects are
                    ' released only once.
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Sub Subject file")
                    Dim tmp2 As Object = Missing.Value

                    Call clearExcelObjects(appXL, wbXl, wsXl, ws, tmp2, Nothing)
                    GoTo 3
                End If
            Else
                ' An invalid marks sheet falls through to the cleanup at label 2 and then to the
                ' file deletion.
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Sub Subject file excel sheet not valid")
            End If

            Dim tmp3 As Object = Missing.Value
2:          Call clearExcelObjects(appXL, wbXl, wsXl, ws, tmp3, Nothing)
3:          If Dir(markImportExcelDir) <> "" Then
                Kill(markImportExcelDir)
            End If
        Else
            ' Dir found no file, so nothing is opened and only this status row is added.
            dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Sub Subject file didn't get")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the current student's first detail row for courseSubSubjectTrialId and the selected
    ''' term. Tool rows are not touched, and the form-level dt is replaced by the lookup result.
    ''' </summary>
    Private Sub deleteSubSubjectTrial(ByVal tranObj As OleDbTransaction)
        Dim str As String

        str = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId, USASubSubjectTrialMarkEntry.TermId
                                    FROM USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                                    WHERE (((USASubSubjectTrialMarkEntryDet.AdmissionNo)=" & admnno & ") AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
        dt = mdlDatabase.getDataTable(str, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            deleteRecords("USASubSubjectTrialMarkEntryDet", "SubSubjectTrialEntryDetId=" & dt.Rows(0).Item("SubSubjectTrialEntryDetId"), conSchool, tranObj)
        End If
    End Sub

End Class
