' Validates an imported Excel criteria worksheet before its marks or grades are accepted, and
' loads the part, trial and student lookups those checks rely on. validCriteriaImport runs the
' checks in a fixed ElseIf order and stops at the first failure, which it records as a message in
' strError and a status row in dtSubjectStatus. The checks share form-level state. entryMethod and
' cboPart.Tag, set by getPartId, choose between numeric-mark checks and grade-name checks; dtStud
' gives the number of student rows; dtToolDet and dtCriteriaDet give the expected columns. Student
' data is read from column 3 onward, starting at row 7 in the criteria checks.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region


    ''' <summary>
    ''' Returns True only when the sheet has at least one filled grade cell and none of the filled
    ''' cells matches a GradeName. A sheet with some valid grades, or with no filled cells, returns
    ''' False. Student rows start at row 6 here, one row above the criteria version further down.
    ''' </summary>
    Private Function ValidateGradeEntry(ByVal xlsheet As Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        Dim blnreturn As Integer = 0
        Dim intInvalidGradeCount As Integer = 0
        Dim intTotGradeCount As Integer = 0
        Dim xlGradeSheet As Excel.Worksheet = xlsheet
        ' Grade names are checked only when entryMethod is not "M". For "M" the loops are skipped,
        ' the total stays 0 and the result is False.
        If entryMethod <> "M" Then
            ' One sheet row per student in dtStud, so dtStud must already be loaded; student i is
            ' read from row i + 6.
            For stud = 0 To dtStud.Rows.Count - 1
                For strCol = 3 To xlsheet.UsedRange.Columns.Count
                    If xlGradeSheet.Cells(stud + 6, strCol).value Is Nothing Then
                    Else
                        intTotGradeCount = intTotGradeCount + 1
                        ' getGrade runs before every lookup, and the Select below reads the shared
                        ' dt table; the cell value itself is read through wsXl.
                        getGrade(tranObj)
                        If dt.Select("GradeName=" & strSQL(wsXl.Cells(stud + 6, strCol).value)).Count = 0 Then
                            intInvalidGradeCount = intInvalidGradeCount + 1
                        End If
                    End If
                Next strCol
            Next stud
        End If
        xlGradeSheet = Nothing
        ' Example: 12 filled cells with 12 unmatched sets the flag and returns True; 12 filled
        ' with 11 unmatched returns False.
        If intTotGradeCount > 0 Then
            If intInvalidGradeCount = intTotGradeCount Then
                blnreturn = 1
            End If
        End If
        If blnreturn = 1 Then
            Return (True)
        Else
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' Returns True when every check passes. The checks form one ElseIf chain, so only the first
    ''' failing check is reported: strError holds at most one line and at most one row is added to
    ''' dtSubjectStatus per call.
    ''' </summary>
    Private Function validCriteriaImport(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        ' Cleared first so that the final IsNullOrEmpty test reflects only this call.
        strError = String.Empty
        ' Column count runs first because the later checks walk columns 3 to
        ' UsedRange.Columns.Count and map them to tools, which only lines up once the count
        ' matches.
        If misMatchInCriteriaColumnCount(xlSheet) Then
            strError = strError & "* Mismatch in Column count " & Chr(13) & Chr(10)
            ' With no optional subject (optSubId 0) the status row stores DBNull in the
            ' optional-subject column; otherwise it stores optSubId. The other values are the same
            ' in every branch and only the message differs.
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mismatch in column count in Criteria file")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mismatch in column count in Criteria file")
            End If
        ElseIf checkDecimalCriteriaMark(xlSheet, tranObj) Then
            strError = strError & "* Non Numeric values not allowed " & Chr(13) & Chr(10)
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Criteria file")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Criteria file")
            End If
        ElseIf checkCriteriaMarkEntryIsDone(xlSheet) Then
            strError = strError & "* No mark entry is done " & Chr(13) & Chr(10)
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "No mark entry is done in Criteria file")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "No mark entry is done in Criteria file")
            End If
        ElseIf ValidateCriteriaGradeEntry(xlSheet, tranObj) Then
            strError = strError & "* Grade Entry not valid " & Chr(13) & Chr(10)
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Grade entry not valid in Criteria file")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Grade entry not valid in Criteria file")
            End If
        ElseIf CriteriaDecimalPlaceGreaterThan2(xlSheet) Then
            strError = strError & "* Decimal place must be less than or equal to 2 " & Chr(13) & Chr(10)
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Decimal place must be less than or equal to 2 in Criteria file")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Decimal place must be less than or equal to 2 in Criteria file")
            End If
        ElseIf CriteriamaxMarkChecking(xlSheet, tranObj) Then
            strError = strError & "* Mark  must be less than or equal to Max Mark " & Chr(13) & Chr(10)
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mark  must be less than or equal to maximum mark in Criteria file")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mark  must be less than or equal to maximum mark in Criteria file")
            End If
        ElseIf CriteriaNegativeValuesChecking(xlSheet) Then
            strError = strError & "* Negative values not allowed " & Chr(13) & Chr(10)
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Negative values not allowed in Criteria file")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Negative values not allowed in Criteria file")
            End If
        ElseIf misMatchInToolOrder(xlSheet) Then
            strError = strError & "* Tool or Criteria order different " & Chr(13) & Chr(10)
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool or Criteria order different in Criteria file")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool or Criteria order different in Criteria file")
            End If
        End If
        If String.IsNullOrEmpty(strError) Then
            Return True
        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Runs only for entryMethod "M". It scans every used row from 7 and every column from 3, and
    ''' returns True if any filled cell's Val is below zero; for example, "-2" gives -2. Val reads
    ''' leading numeric text, so a cell without a leading number reads as 0 and is not flagged.
    ''' </summary>
    Private Function CriteriaNegativeValuesChecking(ByVal xlSheet As Excel.Worksheet) As Object
        Dim blnReturn As Integer = 0
        Dim xlcheck As Excel.Worksheet = xlSheet
        If entryMethod = "M" Then
            ' Rows are bounded by the sheet's used range, not by dtStud.
            For stud = 7 To xlSheet.UsedRange.Rows.Count
                For col = 3 To xlSheet.UsedRange.Columns.Count
                    If xlcheck.Cells(stud, col).value Is Nothing Then
                    Else
                        If Val(xlcheck.Cells(stud, col).value) < 0 Then
                            blnReturn = 1
                        End If
                    End If
                Next
            Next
        End If
        xlcheck = Nothing
        If blnReturn = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when any mark exceeds its maximum. For the part whose Tag equals gcnstPart1Id,
    ''' each row's columns are mapped to tools and criteria in dtToolDet order. Otherwise, for
    ''' entryMethod "M", each filled cell is compared with the highest GradePoint of gradeTypeId.
    ''' </summary>
    Private Function CriteriamaxMarkChecking(ByVal xlSheet As Excel.Worksheet, ByVal tranObj As OleDbTransaction) As Object
        Dim blnReturn As Integer = 0
        Dim intCol As Integer
        Dim drToolCriteria() As DataRow
        intCol = 3
        For Row = 7 To xlSheet.UsedRange.Rows.Count
            ' cboPart.Tag is the PartId loaded by getPartId.
            If cboPart.Tag = gcnstPart1Id Then
                ' The column index restarts at 3 for each row. A row whose first mark cell is
                ' empty is skipped entirely.
                intCol = 3
                If wsXl.Cells(Row, intCol).value Is Nothing Then
                Else
                    For tools = 0 To dtToolDet.Rows.Count - 1
                        ' A tool with id -1 takes no column.
                        If dtToolDet.Rows(tools).Item("CourseSubjectTrialToolId") <> -1 Then
                            drToolCriteria = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(tools).Item("CourseSubjectTrialToolId"))
                            ' A tool with criteria takes one column per criterion whose id is not
                            ' -1, checked against that criterion's MaxMark. A tool without
                            ' criteria takes one column, checked against its own MaxMark. Example:
                            ' tool A with two criteria followed by tool B with none maps columns 3
                            ' and 4 to A and column 5 to B.
                            If drToolCriteria.Count > 0 Then
                                For intCriteria = 0 To drToolCriteria.Count - 1
                                    If drToolCriteria(intCriteria).Item("CourseSubjectToolCriteriaId") <> -1 Then
                                        ' Val turns non-numeric text into 0, so such a cell never
                                        ' exceeds the maximum.
                                        mark = Val(wsXl.Cells(Row, intCol).value)
                                        If mark > drToolCriteria(intCriteria).Item("MaxMark") Then
                                            blnReturn = 1
                                        End If
                                        intCol = intCol + 1
                                    End If
                                Next
                            Else
                                mark = Val(wsXl.Cells(Row, intCol).value)
                                If mark > dtToolDet.Rows(tools).Item("MaxMark") Then
                                    blnReturn = 1
                                End If
                                intCol = intCol + 1
                            End If
                        End If
                    Next
                End If
            ElseIf entryMethod = "M" Then
                Dim j As Integer = 0
                For col = 3 To xlSheet.UsedRange.Columns.Count
                    If xlSheet.Cells(Row, col).value Is Nothing Then
                    Else
                        Dim strGradeMaxScore As String
                        ' The maximum GradePoint query runs again for every filled cell and
                        ' reassigns the shared dt and maxMark fields each time.
                        strGradeMaxScore = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
                        dt = getDataTable(strGradeMaxScore, conSchool, tranObj)
                        ' An aggregate query returns a single row, so Rows(0) is present.
                        maxMark = dt.Rows(0).Item(0).ToString
                        mark = Val(xlSheet.Cells(Row, col).value)
                        If mark > maxMark Then
                            blnReturn = 1
                        End If
                    End If
                    j = j + 1
                Next
            End If
        Next
        If blnReturn = 1 Then
            Return (True)
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Runs only for entryMethod "M". It returns True when any filled student cell has more than
    ''' two digits after a single dot. Example: "12.345" splits into "12" and "345", length 3, and
    ''' is flagged, while "12.34" passes. Text with two dots splits into three parts and is not
    ''' checked.
    ''' </summary>
    Private Function CriteriaDecimalPlaceGreaterThan2(ByVal xlSheet As Excel.Worksheet) As Object
        Dim i As Integer = 0
        Dim containsDot() As String
        Dim xlResCheck As Excel.Worksheet = xlSheet
        If entryMethod = "M" Then
            ' Covers rows 7 to dtStud.Rows.Count + 6, one per loaded student.
            For stud = 0 To dtStud.Rows.Count - 1
                For strCol = 3 To xlSheet.UsedRange.Columns.Count
                    If xlResCheck.Cells(stud + 7, strCol).value Is Nothing Then
                    Else
                        containsDot = CStr(xlResCheck.Cells(stud + 7, strCol).value).Split(".")
                        If containsDot.Length = 2 Then
                            If containsDot(1).Length > 2 Then
                                i = 1
                            End If
                        End If
                    End If
                Next strCol
            Next stud
        End If
        xlResCheck = Nothing
        If i = 1 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns True when every expected mark cell is empty, meaning nothing was entered. The
    ''' expected count is the student count times the column total from dtToolDet, where NoOfColumns
    ''' 0 counts as one column, as in misMatchInCriteriaColumnCount. Example: 30 students and tools
    ''' of 3, 0 and 2 columns give 30 × 6 = 180, so 180 empty cells returns True and 179 returns
    ''' False.
    ''' </summary>
    Private Function checkCriteriaMarkEntryIsDone(ByVal xlsheet As Excel.Worksheet) As Object
        Dim blnReturn As Integer = 0
        Dim intEmptyMarkCount As Integer
        intEmptyMarkCount = 0
        Dim columnCount As Integer
        Dim toolsColCount As Integer
        Dim xlMarkCheck As Excel.Worksheet = xlsheet
        ' Empty cells are counted only for entryMethod "M". Otherwise the count stays 0, and the
        ' result is True only when the product below is also 0, for example with no students.
        If entryMethod = "M" Then
            For Student = 0 To dtStud.Rows.Count - 1
                ' Once the column-count check has passed, columns 3 to UsedRange.Columns.Count are
                ' exactly columnCount columns, so the two counts are comparable.
                For scolc = 3 To xlsheet.UsedRange.Columns.Count
                    If xlMarkCheck.Cells(Student + 7, scolc).value Is Nothing Then
                        intEmptyMarkCount = intEmptyMarkCount + 1
                    End If
                Next
            Next
        End If
        xlMarkCheck = Nothing
        columnCount = 0
        toolsColCount = 0
        For strTool = 0 To dtToolDet.Rows.Count - 1
            toolsColCount = 0
            toolsColCount = dtToolDet.Rows(strTool).Item("NoOfColumns")
            If toolsColCount = 0 Then
                toolsColCount = 1
            End If
            columnCount = columnCount + toolsColCount
        Next strTool
        If intEmptyMarkCount = (dtStud.Rows.Count) * (columnCount) Then
            blnReturn = 1
        End If

        If blnReturn = 1 Then
            Return (True)
        Else
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' Reloads dtStud with the students of courseid and divisionId, ordered by ClassNo and Name,
    ''' with empty-string placeholder columns. Then, for entryMethod "M", it returns True if any
    ''' filled cell in the student rows is not numeric.
    ''' </summary>
    Private Function checkDecimalCriteriaMark(ByVal xlsheet As Excel.Worksheet, ByVal tranObj As OleDbTransaction) As Object
        Dim blnReturn As Integer = 0
        Dim intCountInvalidMark As Integer
        intCountInvalidMark = 0
        Dim xlMarkCheck As Excel.Worksheet = xlsheet
        Dim strQuery As String
        strQuery = ("Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId " &
                    "FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId)
        ' An optSubId above 0 limits the list to students recorded in USAStudentOptions for this
        ' course subject and optional subject.
        If optSubId > 0 Then
            strQuery = strQuery & " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
        End If
        strQuery = strQuery & " ORDER BY ClassNo,Name "
        ' Without a transaction, the two-argument getDataTable overload is used.
        If tranObj Is Nothing Then
            dtStud = getDataTable(strQuery, conSchool)
        Else
            dtStud = getDataTable(strQuery, conSchool, tranObj)
        End If
        If entryMethod = "M" Then
            For Student = 0 To dtStud.Rows.Count - 1
                For scolc = 3 To xlsheet.UsedRange.Columns.Count
                    If xlMarkCheck.Cells(Student + 7, scolc).value Is Nothing Then
                    Else
                        If (Not (IsNumeric(xlMarkCheck.Cells(Student + 7, scolc).value))) Then
                            blnReturn = 1
                        End If
                        intCountInvalidMark = intCountInvalidMark + 1
                    End If
                Next
            Next
        End If
        xlMarkCheck = Nothing
        If blnReturn = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True when the sheet's used column count differs from the sum of NoOfColumns over
    ''' dtToolDet plus 2, with 0 counted as 1. Example: tools of 3, 0 and 2 columns expect 3 + 1 + 2
    ''' + 2 = 8 used columns. Both branches of the part test apply the same rule.
    ''' </summary>
    Private Function misMatchInCriteriaColumnCount(ByVal xlSheet As Excel.Worksheet) As Object
        Dim toolsColCounttemp As Integer
        Dim blnmisMatchInColumns As Integer = 0
        toolsColCounttemp = 0
        For strTool = 0 To dtToolDet.Rows.Count - 1
            toolsColCounttemp = 0
            toolsColCounttemp = dtToolDet.Rows(strTool).Item("NoOfColumns")
            If toolsColCounttemp = 0 Then
                toolsColCounttemp = 1
            End If
            blnmisMatchInColumns = blnmisMatchInColumns + toolsColCounttemp
        Next strTool
        If cboPart.Tag = gcnstPart1Id Then
            If (blnmisMatchInColumns + 2) <> xlSheet.UsedRange.Columns.Count Then
                Return True
            Else
                Return False
            End If
        Else
            If (blnmisMatchInColumns + 2) <> xlSheet.UsedRange.Columns.Count Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Reloads dtStud with the same query as checkDecimalCriteriaMark. It returns True when the
    ''' number of students differs from the used rows minus six header rows; for example, 36 used
    ''' rows expect 30 students.
    ''' </summary>
    Private Function misMatchInCriteriaRowCount(ByVal xlSheet As Excel.Worksheet, ByVal tranObj As OleDbTransaction) As Object
        Dim strQuery As String

        strQuery = ("Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId " &
                   "FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId)
        If optSubId > 0 Then
            strQuery = strQuery & " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
        End If
        strQuery = strQuery & " ORDER BY ClassNo,Name "
        If tranObj Is Nothing Then
            dtStud = getDataTable(strQuery, conSchool)
        Else
            dtStud = getDataTable(strQuery, conSchool, tranObj)
        End If

        If dtStud.Rows.Count <> xlSheet.UsedRange.Rows.Count - 6 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same rule as ValidateGradeEntry, but student rows start at row 7. It returns True only when
    ''' there is at least one filled cell and every filled cell fails the GradeName lookup, so
    ''' partly valid or empty sheets pass.
    ''' </summary>
    Private Function ValidateCriteriaGradeEntry(ByVal xlsheet As Excel.Worksheet, ByVal tranObj As OleDbTransaction) As Object
        Dim blnreturn As Integer = 0
        Dim intInvalidGradeCount As Integer = 0
        Dim intTotGradeCount As Integer = 0
        Dim xlGradeSheet As Excel.Worksheet = xlsheet
        If entryMethod <> "M" Then
            For stud = 0 To dtStud.Rows.Count - 1
                For strCol = 3 To xlsheet.UsedRange.Columns.Count
                    If xlGradeSheet.Cells(stud + 7, strCol).value Is Nothing Then
                    Else
                        intTotGradeCount = intTotGradeCount + 1
                        ' The lookup runs on the shared dt table right after getGrade, so dt must
                        ' hold the grade list at this point; the cell is read through wsXl.
                        getGrade(tranObj)
                        If dt.Select("GradeName=" & strSQL(wsXl.Cells(stud + 7, strCol).value)).Count = 0 Then
                            intInvalidGradeCount = intInvalidGradeCount + 1
                        End If
                    End If
                Next strCol
            Next stud
        End If
        xlGradeSheet = Nothing
        If intTotGradeCount > 0 Then
            If intInvalidGradeCount = intTotGradeCount Then
                blnreturn = 1
            End If
        End If
        If blnreturn = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns False when courseSubid belongs to a subject whose SubjectStatus is 'O'. It returns
    ''' True otherwise, including when courseSubid matches no row. The shared dt table is replaced.
    ''' </summary>
    Private Function chkIfOptSub(ByVal tranObj As OleDbTransaction) As Object
        Dim strQuery As String

        strQuery = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus
                      FROM  USACourseSubject INNER JOIN
                      USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId
                      WHERE (USASubjectMaster.SubjectStatus = 'O') AND (USACourseSubject.CourseSubjectId = " & courseSubid & ")"
        dt = getDataTable(strQuery, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Loads PartId, GradeTypeId and EntryMethod for the selected part of courseid into
    ''' cboPart.Tag, gradeTypeId and entryMethod, which the checks above branch on.
    ''' </summary>
    Private Sub getPartId(tranObj As OleDbTransaction)
        ' Cleared first, so a part with no USACoursePart row leaves Tag empty, gradeTypeId at -1
        ' and entryMethod empty. An empty entryMethod sends the checks down the non-"M" grade
        ' path.
        cboPart.Tag = ""
        gradeTypeId = -1
        entryMethod = String.Empty
        Dim strSQLPart As String
        'Use for getting part1Id from the database

        strSQLPart = "Select PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE   USACoursePart.PartId=" & cboPart.SelectedValue & " AND USACoursePart.CourseId =" & courseid
        dtPart = getDataTable(strSQLPart, conSchool, tranObj)
        If dtPart.Rows.Count > 0 Then
            cboPart.Tag = dtPart.Rows(0).Item("PartId")
            gradeTypeId = dtPart.Rows(0)("GradeTypeId")
            entryMethod = dtPart.Rows(0).Item("EntryMethod")
        End If
    End Sub
    ''' <summary>
    ''' Sets courseSubjectTrialId from the trial matching the selected assessment, term and trial
    ''' for courseSubid. At least one row must come back, since Rows(0) raises an exception on an
    ''' empty result; with several rows, only the first is used.
    ''' </summary>
    Private Sub getCourseSubjectTrialId(ByVal tranObj As OleDbTransaction)
        Dim strQuery As String
        strQuery = "Select USACourseSubjectTrial.CourseSubjectTrialId FROM USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId Where  USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue & " AND USACourseSubjectAssessment.CourseSubjectId = " & courseSubid

        If tranObj Is Nothing Then
            dt = getDataTable(strQuery, conSchool)
        Else
            dt = getDataTable(strQuery, conSchool, tranObj)
        End If
        courseSubjectTrialId = dt.Rows(0)("CourseSubjectTrialId")

    End Sub
    ''' <summary>
    ''' Looks up the sub-subject trial for SubSubjectId under courseSubid, the selected assessment,
    ''' term and trial, and the part gcnstPart1Id. Both the sub-subject trial id and its parent
    ''' trial id are set from one query.
    ''' </summary>
    Private Sub getCourseSubSubjectTrialId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim strSQL As String
        ' Reset to -1 so that a lookup with no rows leaves -1, while courseSubSubjectTrialId keeps
        ' whatever value it had before.
        courseSubjectTrialId = -1
        strSQL = "Select USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectTrialId " &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " & vbCrLf &
            "                                   WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & SubSubjectId & "))"
        If tranObj Is Nothing Then
            dt = getDataTable(strSQL, conSchool)
        Else
            dt = getDataTable(strSQL, conSchool, tranObj)
        End If
        ' If several rows match, only the first is used.
        If dt.Rows.Count > 0 Then
            courseSubSubjectTrialId = dt.Rows(0)("CourseSubSubjectTrialId")
            courseSubjectTrialId = dt.Rows(0)("CourseSubjectTrialId")
        End If
    End Sub

End Class
