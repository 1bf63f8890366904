Imports Microsoft.Office.Interop
Imports System.IO
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the downloaded workbook, validates it and writes one trial detail row per student.
    ''' Values for each row go to saveTrialMarkEntryDet through shared form fields (attendance,
    ''' mark, markPer, grade, admnno, dt), so each one must be set before its save call. Every
    ''' branch inside the found-file case ends at GoTo2, which deletes the file, unless an exception
    ''' leaves the method first.
    ''' </summary>
    Private Sub TrialImport(ByVal tranObj As OleDb.OleDbTransaction)
        maxMark = 0

        Dim c As Integer
        Dim part As Integer = 0
        Dim sheet As Excel.Worksheet
        Dim sheetCount As Integer
        Dim dr() As DataRow
        Dim x1 As Object
        Dim strQuery As String

        ' These shared fields are cleared once here, not per row, so a row only changes the fields
        ' its own branch sets.
        mark = Nothing
        attendance = Nothing
        markPer = Nothing
        admnno = Nothing
        grade = Nothing
        ' The dialog is never shown. It only carries the path that getToolFile builds into
        ' markImportExcelDir, so getToolFile must run first.
        Dim fd As OpenFileDialog = New OpenFileDialog()
        fd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        fd.Filter = "Excel files (*.xlsx)|*.xlsx"
        fd.FileName = markImportExcelDir

        ' Dir returns an empty string when the file is absent, which leads to the "didn't get"
        ' status row at the end.
        If Dir(fd.FileName) <> "" Then
            appXL = New Excel.Application
            lblUser.Text = " "
            lblUser.Text = userName + " - " + subName + " Importing"
            wbXl = appXL.Workbooks.Open(fd.FileName)

            ' The first loop stops with sheetCount = 2, so wsXl is the second sheet.
            For Each sheet In appXL.Sheets
                sheetCount = sheetCount + 1
                If sheetCount = 2 Then
                    wsXl = wbXl.Worksheets(sheet.Name)
                    Exit For
                End If
            Next
            ' sheetCount is not reset, so the first sheet already makes it 3 and wsXl2 is the
            ' first sheet, the one the admission-number message calls Sheet1. With a one-sheet
            ' workbook the count only reaches 2 and wsXl2 is not assigned.
            For Each sheet In appXL.Sheets
                sheetCount = sheetCount + 1
                If sheetCount = 3 Then
                    wsXl2 = wbXl.Worksheets(sheet.Name)
                    Exit For
                End If
            Next

            If checkValidExcel(wsXl) Then
                If checkValidExcelAdmn(wsXl2) Then

                    If validImport(wsXl, tranObj) Then

                        ' Header records are written before the loop, so the detail rows saved
                        ' below follow them in the same transaction.
                        If delConversionChecking(tranObj) = True Then
                            deleteConversion(tranObj)
                        End If

                        saveTrialMarkEntry(tranObj)
                        saveTrialMarkentryBy(tranObj)


                        ' Student data starts at row 5 on both sheets. Row c of the second sheet
                        ' is paired with row c of the first sheet, which supplies the admission
                        ' number.
                        For c = 5 To wsXl.UsedRange.Rows.Count
                            classno = wsXl.Cells(c, 1).value
                            studName = wsXl.Cells(c, 2).value

                            admnno = wsXl2.Cells(c, 1).value
                            strQuery = "Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " _
                                        & " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" + CStr(courseSubjectTrialId) + ") And ((USATrialMarkEntryDet.AdmissionNo) =" + CStr(admnno) + " )) "

                            ' A detail row found here means this student already has an entry for
                            ' this course subject trial.
                            dt = getDataTable(strQuery, conSchool, tranObj)
                            If dt.Rows.Count > 0 Then
                                ' When the replace box is unchecked, an existing entry is left
                                ' alone and nothing is saved for this student.
                                If chkRplceMrkEntry.Checked = True Then
                                    ' deleteTrial reloads the shared dt, and the Select below
                                    ' expects grade columns, so it relies on getGrade leaving
                                    ' grade rows in dt.
                                    deleteTrial(tranObj)

                                    If cboPart.Tag = gcnstPart1Id Then
                                        If wsXl.Cells(c, 3).value = "A" Or wsXl.Cells(c, 3).value = "a" Then
                                            attendance = "A"

                                            ' part tells the save call which branch filled the
                                            ' fields: 1 absent, 2 Part 1 mark, 3 grade point, 4
                                            ' grade name.
                                            part = 1
                                            saveTrialMarkEntryDet(part, tranObj)

                                        Else

                                            attendance = "P"
                                            ' A present student with an empty mark cell gets no
                                            ' detail row.
                                            If wsXl.Cells(c, 4).value IsNot Nothing Then
                                                mark = wsXl.Cells(c, 4).value
                                                ' The percentage is mark divided by maxMark, times
                                                ' 100, before ourRound. For example, 18 out of 25
                                                ' gives 72. maxMark is zeroed on entry, so the calls
                                                ' in between must set it above zero, or the Decimal
                                                ' division throws.
                                                markPer = ourRound(((Convert.ToDecimal(wsXl.Cells(c, 4).value) / maxMark) * 100))

                                                getGrade(tranObj)
                                                ' Both band limits are inclusive. If no band
                                                ' matches, grade is not assigned for this row.
                                                dr = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                If dr.Count > 0 Then
                                                    grade = dr(0)("GradeId")
                                                End If
                                                part = 2
                                                saveTrialMarkEntryDet(part, tranObj)
                                            End If

                                        End If
                                    Else
                                        If entryMethod = "M" Then

                                            If wsXl.Cells(c, 3).value IsNot Nothing Then
                                                mark = wsXl.Cells(c, 3).value
                                                markPer = wsXl.Cells(c, 3).value
                                                ' The point is rounded up to a whole number, and
                                                ' zero becomes 1. For example, 2.3 gives 3, 3 stays
                                                ' 3, and 0 gives 1.
                                                If markPer = 0 Or markPer - Int(markPer) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If

                                                getGrade(tranObj)

                                                ' The rounded point must equal a GradePoint exactly
                                                ' to pick a grade.
                                                dr = dt.Select("GradePoint=" & markPer)
                                                If dr.Count > 0 Then
                                                    grade = dr(0)("GradeId")
                                                End If
                                                attendance = "P"
                                                part = 3
                                                saveTrialMarkEntryDet(part, tranObj)
                                            End If

                                        Else
                                            If wsXl.Cells(c, 3).value IsNot Nothing Then

                                                getGrade(tranObj)

                                                ' Any other entry method reads the cell as a grade
                                                ' name. A student is saved only when that name
                                                ' matches a row, so an unknown name saves nothing.
                                                dr = dt.Select("GradeName=" & strSQL(wsXl.Cells(c, 3).value))
                                                If dr.Count > 0 Then
                                                    grade = dr(0)("GradeId")
                                                    attendance = "P"
                                                    part = 4
                                                    saveTrialMarkEntryDet(part, tranObj)
                                                End If

                                            End If
                                        End If
                                    End If
                                End If
                            Else

                                deleteTrial(tranObj)
                                If cboPart.Tag = gcnstPart1Id Then
                                    If wsXl.Cells(c, 3).value = "A" Or wsXl.Cells(c, 3).value = "a" Then
                                        attendance = "A"

                                        part = 1
                                        saveTrialMarkEntryDet(part, tranObj)

                                    Else

                                        attendance = "P"
                                        If wsXl.Cells(c, 4).value IsNot Nothing Then
                                            mark = wsXl.Cells(c, 4).value
                                            markPer = ourRound(((Convert.ToDecimal(wsXl.Cells(c, 4).value) / maxMark) * 100))

                                            getGrade(tranObj)
                                            dr = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                            If dr.Count > 0 Then
                                                grade = dr(0)("GradeId")
                                            End If
                                            part = 2
                                            saveTrialMarkEntryDet(part, tranObj)
                                        End If

                                    End If
                                Else
                                    If entryMethod = "M" Then

                                        If wsXl.Cells(c, 3).value IsNot Nothing Then
                                            mark = wsXl.Cells(c, 3).value
                                            markPer = wsXl.Cells(c, 3).value
                                            If markPer = 0 Or markPer - Int(markPer) > 0 Then
                                                markPer = Int(markPer) + 1
                                            End If

                                            getGrade(tranObj)

                                            dr = dt.Select("GradePoint=" & markPer)
                                            If dr.Count > 0 Then
                                                grade = dr(0)("GradeId")
                                            End If
                                            attendance = "P"
                                            part = 3
                                            saveTrialMarkEntryDet(part, tranObj)
                                        End If

                                    Else
                                        If wsXl.Cells(c, 3).value IsNot Nothing Then

                                            getGrade(tranObj)

                                            dr = dt.Select("GradeName=" & strSQL(wsXl.Cells(c, 3).value))

                                            If dr.Count > 0 Then
                                                grade = dr(0)("GradeId")
                                                attendance = "P"
                                                part = 4
                                                saveTrialMarkEntryDet(part, tranObj)
                                            End If

                                        End If
                                    End If
                                End If

                            End If

                        Next

                        x1 = Reflection.Missing.Value
                        appXL.DisplayAlerts = False

                        ' Reached only after every student row is processed. GoTo1 then releases
                        ' the Excel objects, and GoTo2 removes the file.
                        UpdtUploadMark(tranObj, Nothing)
                        imported()
                        GoTo GoTo1
                    Else
                        x1 = Reflection.Missing.Value
                        appXL.DisplayAlerts = False

                        ' From here on, a runtime error in SaveAs or in the cleanup jumps to GoTo0
                        ' instead of leaving the method.
                        On Error GoTo GoTo0

                        wsXl.SaveAs(fd.FileName, Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value,
                            Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value)


                        clearExcelObjects(appXL, wbXl, wsXl, Nothing, x1, Nothing)

GoTo0:
                        ' Without an error, execution falls through to this label with Err.Number
                        ' at 0 and skips the second cleanup. After an error, GoTo1 releases the
                        ' objects.
                        If Err.Number <> 0 Then GoTo GoTo1

                        GoTo GoTo2
                    End If
                Else

                    ' A failed admission-number sheet records a status row, releases the objects
                    ' and skips straight to file deletion.
                    If optSubId = 0 Then
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Assessment file")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Assessment file")
                    End If
                    Dim x As Object = Reflection.Missing.Value

                    clearExcelObjects(appXL, wbXl, wsXl, Nothing, x, Nothing)
                    GoTo GoTo2

                End If
            Else 'If checkValidExcel(wsXl) = True Then
                ' An invalid first check falls through to GoTo1, so the objects are released and
                ' the file is still deleted.
                If optSubId = 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Assessment file excel sheet not valid")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Assessment file excel sheet not valid")
                End If
            End If
GoTo1:
            Dim y As Object = Reflection.Missing.Value

            clearExcelObjects(appXL, wbXl, wsXl, Nothing, y, Nothing)
GoTo2:
            ' The downloaded file is removed whatever the outcome, so a later import needs a fresh
            ' copy, including one placed there for offline import.
            If Dir(markImportExcelDir) <> "" Then
                Kill(markImportExcelDir)
            End If
        Else

            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Assessment file didn't get")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Assessment file didn't get")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the shared courseSubjectTrialId and admnno of the current row, and replaces the shared
    ''' dt with its lookup result.
    ''' </summary>
    Private Sub deleteTrial(ByVal tranObj As OleDb.OleDbTransaction)
        Dim query As String
        query = "Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " _
           & " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" + CStr(courseSubjectTrialId) + ") And ((USATrialMarkEntryDet.AdmissionNo) =" + CStr(admnno) + " )) "

        dt = getDataTable(query, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            ' Only the first matching detail row is deleted, even when the lookup returns several.
            deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" & dt.Rows(0)("TrialEntryDetId"), conSchool, tranObj)
        End If
    End Sub

    Private Sub getToolFile()

        'this code creates a folder if not exist at the below given path, where the user will put RALLEREL file and will import.
        If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA") Then
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA")
        End If

        If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB") Then
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB")
        End If
        'this code creates a folder if not exist at the below given path, where the user will put RALLEREL file and will import.
        If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL") Then
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL")
        End If
        'this code creates a folder if not exist at the below given path, where the user will put RALLEREL file and will import.
        If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\markImport") Then
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL\markImport")
        End If
        ' "/" would act as a path separator in the file name built below, and "&" would begin a
        ' new parameter in the query string passed to toWeb.
        subName = subName.Replace("&", "And")
        subName = subName.Replace("/", "-")
        ' In VB, a string compared with Nothing is compared as an empty string, so an empty
        ' optional subject name is also left unchanged.
        If optsubname <> Nothing Then
            optsubname = optsubname.Replace("&", "And")
            optsubname = optsubname.Replace("/", "-")
        End If

        assessmentName = assessmentName.Replace("&", "And")
        assessmentName = assessmentName.Replace("/", "-")
        'this code will download the format of RALLEREL from web to application which needs to be imported
        If optSubId > 0 Then
            ' The name is division_subject_term_assessment_Tool.xlsx, with the optional subject
            ' name used when optSubId is above 0. For example, "5A", "Maths & Science", "Term1"
            ' and "Test 1" give "5A_Maths And Science_Term1_Test 1_Tool.xlsx".
            markImportExcelDir = "C:\LORRATRA\TOWEB\RALLEREL\markImport\" + divName + "_" + optsubname + "_" + termName + "_" + assessmentName + "_Tool.xlsx"
            ' In online mode any stale copy is deleted before the download is requested, so
            ' TrialImport's Dir check sees only a newly fetched file. In offline mode the file
            ' already in the folder is used as it is.
            If chkOfflineImport.Checked = False Then
                If Dir(markImportExcelDir) <> "" Then
                    Kill(markImportExcelDir)
                End If
                ' The file name sent to toWeb is built from the same parts as the local path, so
                ' the downloaded file lands where TrialImport looks for it.
                toWeb("Mark Entry Import", "&EntryType=2&UserId=" + CStr(userId) + "&UserName=" + userName + "&Password=" + userPswrd + "&filename=" + divName + "_" + optsubname + "_" + termName + "_" + assessmentName + "_Tool.xlsx" + "&rand=55", "")
            End If
        Else
            ' Without an optional subject, the main subject name takes its place in the same
            ' pattern.
            markImportExcelDir = "C:\LORRATRA\TOWEB\RALLEREL\markImport\" + divName + "_" + subName + "_" + termName + "_" + assessmentName + "_Tool.xlsx"
            If chkOfflineImport.Checked = False Then
                If Dir(markImportExcelDir) <> "" Then
                    Kill(markImportExcelDir)
                End If
                toWeb("Mark Entry Import", "&EntryType=2&UserId=" + CStr(userId) + "&UserName=" + userName + "&Password=" + userPswrd + "&filename=" + divName + "_" + subName + "_" + termName + "_" + assessmentName + "_Tool.xlsx" + "&rand=55", "")
            End If
        End If
    End Sub
End Class
