' Imports marks or grades for each criterion from an Excel workbook into the trial mark entry
' tables, running every query and save on the connection and transaction passed in. CriteriaImport
' reads the tool and criterion layout, opens the workbook at markImportExcelDir and validates its
' sheets. It then walks the student rows from row 7 and, for each admission number, skips it,
' replaces an existing entry or inserts a new one. For each student it fills dtCrtMark with one
' row per criterion and dttolMark with one row per tool, derives an overall mark, percentage or
' grade point, and saves the detail, tool and criterion rows in that order. Values pass between
' steps through form-level fields such as mark, markPer, grade and dt, so the order of assignments
' before each save matters; failures become rows in dtSubjectStatus, and the source file is
' deleted at the end.
Imports Microsoft.Office.Interop
Partial Public Class frmMarkEntryImport

#Region "Criteria Import"

    ''' <summary>
    ''' Every lookup, delete and save below receives transObj, so the whole import shares one
    ''' connection and transaction, and committing or rolling back is left to the caller.
    ''' </summary>
    Private Sub CriteriaImport(ByVal transObj As OleDb.OleDbTransaction)

        ' Type code stored with every tool and criterion row. 1 means not entered, with null mark
        ' and grade. 2 is a raw mark in part 1, 3 is a mark with a grade-point lookup in the other
        ' parts, and 4 is a grade entered by name.
        Dim mrkType As Integer
        ' Current spreadsheet column. Data starts at column 3, after the class in column 1 and the
        ' name in column 2, and the column moves right by one for each criterion or criterion-less
        ' tool that is read.
        Dim colSum As Integer
        Dim xlSheet As Excel.Worksheet

        ' Counts sheets across both sheet loops below. It starts at 0 and is not reset between the
        ' loops, and that decides which sheet each loop picks.
        Dim WSNo As Integer

        ' Resets the shared fields before the run, so the first student does not inherit values
        ' from an earlier call; attendance starts as present.
        maxMark = 0
        mrkType = 0
        colSum = 0

        mark = 0
        attendance = "P"
        markPer = 0
        admnno = 0
        grade = 0
        ' Tool details are loaded first because columnsNeeded and the column-count loop below both
        ' read dtToolDet.
        getToolDetails(transObj)
        ' Criteria are later filtered per tool by CourseSubjectTrialToolId. A tool with no
        ' matching criterion row here is read as a single cell by the criterion-less branch of the
        ' import.
        dtCriteriaDet = getCriteriaDetails(transObj, Nothing)
        ' columnsNeeded takes both tables and its result replaces dtToolDet, so the NoOfColumns
        ' values summed next come from what it returns.
        dtToolDet = columnsNeeded(dtToolDet, dtCriteriaDet, transObj)

        Dim j As Integer
        Dim colCntr As Integer
        Dim blankCnt As Integer
        Dim fail As Integer
        Dim sqland As String

        ' colCnt is the number of data cells the layout expects for each student. It is compared
        ' later with the count of unusable cells in a row.
        Dim colCnt As Integer = 0
        Dim c As Integer = 0
        ' Counts the criteria of the current tool whose grade name matched. A tool-level grade is
        ' saved only when this is above zero.
        Dim ignCriteria As Integer = 0
        ' Each tool adds its NoOfColumns, with 0 counted as 1 because a criterion-less tool still
        ' takes one cell; tools with 3, 0 and 2 columns give colCnt = 3 + 1 + 2 = 6. Rows with
        ' tool id -1 are counted here as well.
        For j = 0 To dtToolDet.Rows.Count - 1
            c = 0
            c = dtToolDet.Rows(j)("NoOfColumns")
            If c = 0 Then
                c = 1
            End If
            colCnt = colCnt + c
        Next
        ' op.FileName is set to markImportExcelDir, and that path is the one checked, opened and
        ' possibly saved over below.
        Dim op As New OpenFileDialog()
        op.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        op.Filter = "Excel files (*.xlsx)|*.xlsx"
        op.FileName = markImportExcelDir


        ' Dir returns an empty string when no file exists at the path, which sends control to the
        ' final Else that records a missing-file status.
        If Dir(op.FileName, vbNormal) <> "" Then
            ' A new Excel instance is started for this import. After this point it is released
            ' through clearExcelObjects on the success, invalid-sheet and error paths.
            appXL = New Excel.Application
            lblUser.Text = " "
            lblUser.Text = userName & " - " & subName & " Importing"

            wbXl = appXL.Workbooks.Open(op.FileName)

            ' Selects the workbook's second sheet as the marks sheet wsXl. The loop stops with
            ' WSNo at 2.
            For Each xlSheet In appXL.Sheets
                WSNo = WSNo + 1
                If WSNo = 2 Then
                    wsXl = wbXl.Worksheets(xlSheet.Name)
                    Exit For
                End If
            Next
            ' WSNo carries on from 2, so the first sheet visited already makes it 3. wsXl2 is
            ' therefore the workbook's first sheet, which supplies admission numbers from column 1
            ' and matches the Sheet1 wording of the status message below.
            For Each xlSheet In appXL.Sheets
                WSNo = WSNo + 1
                If WSNo = 3 Then
                    wsXl2 = wbXl.Worksheets(xlSheet.Name)
                    Exit For
                End If
            Next
            Dim IsCriteria As DataRow()
            Dim IsGrade As DataRow()

            ' Three checks in order: the layout of the marks sheet, the admission sheet, then the
            ' criteria against the trial. Each failure leaves through a different exit path below.
            If checkValidExcel(wsXl) Then
                If checkValidExcelAdmn(wsXl2) Then
                    If validCriteriaImport(wsXl, transObj) Then

                        '------------------to delete conversion if the value is zero-------------------

                        If (delConversionChecking(transObj)) Then
                            ' Runs only when delConversionChecking returns true, and before grades
                            ' are loaded and the entry header is saved.
                            deleteConversion(transObj)
                        End If

                        ' Grades are loaded here. saveTrialMarkEntry and saveTrialMarkentryBy then
                        ' run once for the whole file, before any student row is processed, so
                        ' every row saved later belongs to that header.
                        getGrade(transObj)
                        ''''' save mark entry mark type  -1

                        saveTrialMarkEntry(transObj)

                        ''''' save mark entry by the individuals ( subject teacher and class teacher - gradewise)

                        saveTrialMarkentryBy(transObj)

                        ' Student data starts at sheet row 7. The last row read is
                        ' UsedRange.Rows.Count, so a blank gap inside the used range is still
                        ' visited.
                        For rownum As Integer = 7 To wsXl.UsedRange.Rows.Count
                            ' Per-student reset. The running totals, the grade and the column
                            ' cursor start over for each row because the saves at the end of the
                            ' row read them.
                            colSum = 3
                            Sum = 0
                            toolSum = 0
                            grade = 0

                            ' ignCriteria and the unusable-cell counter colCntr are per-student.
                            ' Without this reset, blanks from one student would count against the
                            ' next.
                            ignCriteria = 0
                            colCntr = 0

                            ' Both buffers are cleared for every row, even a skipped one, so a
                            ' student's save never includes tool or criterion rows left from an
                            ' earlier student.
                            dtCrtMark.Clear()
                            dttolMark.Clear()

                            ' '-------------------- get the class
                            classno = wsXl.Cells(rownum, 1).value

                            studName = wsXl.Cells(rownum, 2).value
                            ' The admission number is read from the same row number on the first
                            ' sheet, so both sheets must list students in the same row order.
                            admnno = wsXl2.Cells(rownum, 1).value

                            ' Finds an existing detail row for this admission number under the
                            ' current courseSubjectTrialId. The positional ? parameters are bound
                            ' in the order they are added: trial id first, then admission number.
                            sqland = "Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " & _
                                      " Where (((USATrialMarkEntry.CourseSubjectTrialId) = ?) And ((USATrialMarkEntryDet.AdmissionNo) = ? )) "

                            Using cmdAdmn As New OleDb.OleDbCommand(sqland, transObj.Connection, transObj)
                                cmdAdmn.Parameters.AddWithValue("?", courseSubjectTrialId)
                                cmdAdmn.Parameters.AddWithValue("?", admnno)
                                ' The result replaces the shared dt. The grade lookups later in
                                ' the row read dt only after getGrade has been called again, since
                                ' this table holds only the detail id.
                                dt = New DataTable
                                Using daAdmn As New OleDb.OleDbDataAdapter(cmdAdmn)
                                    daAdmn.Fill(dt)
                                End Using
                            End Using

                            ''If exists then ignore else import

                            If dt.Rows.Count > 0 Then
                                ' An existing entry is reimported only when the replace box is
                                ' ticked: its criteria are deleted first, then the row is
                                ' imported. If the box is clear, the student is skipped and
                                ' nothing is written. Students with no entry go to the outer Else,
                                ' which runs the same import without this check.
                                If chkRplceMrkEntry.Checked = True Then  ' replace

                                    '---------------------------to delete Criteria-----------

                                    deleteCriteria(transObj)

                                    '---------------------------import-----------
                                    For colSum = 3 To wsXl.UsedRange.Columns.Count

                                        ' Pre-scan of every data column in the row. Blank cells
                                        ' count in colCntr, and so, in grade mode, do cells whose
                                        ' text matches no GradeName. In mark mode a cell with any
                                        ' value is never counted, even if it is not a number.
                                        If wsXl.Cells(rownum, colSum).value Is Nothing Then
                                            colCntr = colCntr + 1
                                        Else
                                            If wsXl.Cells(rownum, colSum).value IsNot Nothing Then
                                                If Not entryMethod = "M" Then
                                                    getGrade(transObj)
                                                    ' getGrade is called before the Select so the filter
                                                    ' runs against grade rows and not the admission
                                                    ' lookup left in dt. The cell text is compared to
                                                    ' GradeName through strSQL.
                                                    IsGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(rownum, colSum).value))
                                                    If IsGrade.Count = 0 Then
                                                        colCntr = colCntr + 1

                                                    End If
                                                End If
                                            End If

                                        End If
                                    Next
                                    ' The row is imported only when the unusable cells are fewer
                                    ' than the expected count. With colCnt 6, six blank or
                                    ' unmatched cells give colCntr 6 and the student is skipped
                                    ' with nothing saved; five give 6 > 5 and the import goes
                                    ' ahead.
                                    If colCnt > colCntr Then
                                        colSum = 3
                                        ' Walks the tools in dtToolDet order while colSum moves
                                        ' across the sheet in step, so the workbook's column order
                                        ' must follow the tool and criterion order.
                                        For toolCnt As Integer = 0 To dtToolDet.Rows.Count - 1

                                            ' Per-tool reset of the criterion total, the blank
                                            ' counter and the fail flag before this tool's
                                            ' criteria are read.
                                            criteriaSum = Nothing
                                            blankCnt = 0
                                            fail = 0
                                            ' A tool with id -1 is skipped entirely and does not
                                            ' advance colSum, so it has no column in the sheet.
                                            If dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId") <> -1 Then

                                                ' This tool's criteria. When there are none, the
                                                ' tool is read from a single cell by the Else branch
                                                ' further down.
                                                IsCriteria = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                attendance = "P"
                                                If IsCriteria.Count > 0 Then

                                                    ignCriteria = 0
                                                    For criCnt As Integer = 0 To IsCriteria.Count - 1
                                                        ' Criteria with id -1 are skipped and, as with
                                                        ' tools, use up no column.
                                                        If IsCriteria(criCnt)("CourseSubjectToolCriteriaId") <> -1 Then
                                                            If entryMethod = "M" Then
                                                                ' Part 1 in mark mode stores the raw mark with a
                                                                ' null grade. The other parts look up a grade point
                                                                ' from the mark.
                                                                If cboPart.Tag = gcnstPart1Id Then
                                                                    'part 1
                                                                    If wsXl.Cells(rownum, colSum).value IsNot Nothing Then

                                                                        ' Val reads the leading number in the cell text and
                                                                        ' returns 0 for text that is not a number, so such a
                                                                        ' cell is saved as a mark of 0 and not as blank.
                                                                        mark = Val(wsXl.Cells(rownum, colSum).value)
                                                                        courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                        ' criteriaSum takes the mark before the sign check,
                                                                        ' so a negative value still lowers the tool total
                                                                        ' although its criterion row is saved as not
                                                                        ' entered.
                                                                        criteriaSum = criteriaSum + mark

                                                                        mrkType = 2

                                                                        ' A negative mark, for example a cell holding -1, is
                                                                        ' saved as type 1 with null mark and grade.
                                                                        If mark >= 0 Then
                                                                            dtCrtMark.Rows.Add(mrkType, mark, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                        Else
                                                                            mrkType = 1
                                                                            dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId) 'Mark was Not Entered.
                                                                        End If
                                                                    Else
                                                                        ' A blank cell still gets a type 1 row, so every
                                                                        ' real criterion has exactly one row in dtCrtMark.
                                                                        mrkType = 1
                                                                        courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                        ' Only blank cells in mark mode raise blankCnt. When
                                                                        ' it reaches the tool's criterion count, the tool is
                                                                        ' flagged as failed below.
                                                                        blankCnt = blankCnt + 1
                                                                        dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                    End If
                                                                Else
                                                                    'part 2 and 3
                                                                    If wsXl.Cells(rownum, colSum).value IsNot Nothing Then

                                                                        ' In parts 2 and 3 the cell is both the mark and a
                                                                        ' grade point. markPer is rounded up to a whole
                                                                        ' point before the lookup, while mark keeps the
                                                                        ' exact value.
                                                                        mark = Val(wsXl.Cells(rownum, colSum).value)
                                                                        markPer = Val(wsXl.Cells(rownum, colSum).value)
                                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                        courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                        criteriaSum = criteriaSum + mark
                                                                        ' Rounds positive fractions up, so 3.2 becomes 4 and
                                                                        ' 3 stays 3. A 0 stays 0 here, unlike the tool-level
                                                                        ' rounding below, which lifts 0 to 1.
                                                                        If markPer - Int(markPer) > 0 Then
                                                                            markPer = Int(markPer) + 1
                                                                        End If
                                                                        getGrade(transObj)
                                                                        ' The grade is matched by exact GradePoint. With no
                                                                        ' match, grade is not reset in this branch, so it
                                                                        ' keeps the previous criterion's value or the
                                                                        ' per-student 0.
                                                                        IsGrade = dt.Select("GradePoint =" & markPer)
                                                                        If IsGrade.Count > 0 Then
                                                                            grade = IsGrade(0)("GradeId")

                                                                        End If

                                                                        ' Type 3 rows carry both the exact mark and the
                                                                        ' looked-up grade id.
                                                                        mrkType = 3
                                                                        If mark >= 0 Then
                                                                            dtCrtMark.Rows.Add(mrkType, mark, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                                        Else
                                                                            mrkType = 1
                                                                            dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                        End If

                                                                    Else
                                                                        mrkType = 1
                                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                        courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                        blankCnt = blankCnt + 1
                                                                        dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                    End If
                                                                End If
                                                            Else
                                                                ' Grade mode: the cell holds a grade name. grade
                                                                ' starts at 0 here, so a name that matches nothing
                                                                ' leaves 0 and the criterion is saved as not
                                                                ' entered.
                                                                courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                grade = 0  'Grade Entry

                                                                getGrade(transObj)
                                                                ' A blank cell also goes through this filter. It
                                                                ' counts as entered only if strSQL's output for it
                                                                ' matches a GradeName.
                                                                IsGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(rownum, colSum).value))
                                                                If IsGrade.Count > 0 Then
                                                                    grade = IsGrade(0)("GradeId")

                                                                    courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                    courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                    ' The matched GradePoint is added to criteriaSum so
                                                                    ' the tool grade can be averaged once all criteria
                                                                    ' are read.
                                                                    criteriaSum = criteriaSum + Val(IsGrade(0)("GradePoint"))


                                                                End If
                                                                mrkType = 4
                                                                ' Only a matched grade makes a type 4 row and counts
                                                                ' toward ignCriteria. Everything else becomes type
                                                                ' 1.
                                                                If grade > 0 Then


                                                                    dtCrtMark.Rows.Add(mrkType, DBNull.Value, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    ignCriteria = ignCriteria + 1

                                                                Else
                                                                    mrkType = 1
                                                                    dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                End If

                                                            End If


                                                            ' colSum moves on once for each real criterion,
                                                            ' whether its cell was used, blank or unmatched,
                                                            ' which keeps the columns after it aligned.
                                                            colSum = colSum + 1
                                                        End If

                                                        ' Checked after each criterion. blankCnt is compared
                                                        ' with every criterion row selected for the tool,
                                                        ' including any with id -1 that were skipped. Three
                                                        ' criteria with three blank cells set fail, while
                                                        ' two blanks out of three do not.
                                                        If blankCnt = IsCriteria.Count Then
                                                            fail = 1
                                                        End If
                                                    Next

                                                    ' A tool gets a computed total only when not every
                                                    ' criterion was blank. Otherwise the Else below
                                                    ' saves it as not entered.
                                                    If fail = 0 Then

                                                        ' Part 1 totals: the sum of the raw criterion marks
                                                        ' becomes a type 2 tool mark and is added to toolSum
                                                        ' for the student's percentage.
                                                        If cboPart.Tag = gcnstPart1Id Then
                                                            mrkType = 2
                                                            mark = criteriaSum
                                                            toolSum = toolSum + mark

                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            If mark >= 0 Then
                                                                dttolMark.Rows.Add(mrkType, mark, DBNull.Value, courseSubjectToolId)
                                                            Else
                                                                mrkType = 1
                                                                dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                            End If

                                                        ElseIf entryMethod = "M" Then
                                                            ' Parts 2 and 3 in mark mode: the criterion sum is
                                                            ' the tool mark, and a rounded-up copy of it is used
                                                            ' for the grade-point lookup.
                                                            mrkType = 3
                                                            mark = criteriaSum
                                                            markPer = criteriaSum
                                                            toolSum = toolSum + mark


                                                            ' 0 is lifted to 1 here, and fractions are rounded
                                                            ' up, so a sum of 0 looks up point 1 and 6.5 looks
                                                            ' up 7.
                                                            If markPer = 0 Or markPer - Int(markPer) > 0 Then

                                                                markPer = Int(markPer) + 1
                                                            End If
                                                            grade = 0     'Grade Entry
                                                            getGrade(transObj)
                                                            IsGrade = dt.Select("GradePoint =" & markPer)
                                                            If IsGrade.Count > 0 Then
                                                                grade = IsGrade(0)("GradeId")
                                                            End If


                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            If mark >= 0 Then

                                                                dttolMark.Rows.Add(mrkType, mark, grade, courseSubjectToolId)
                                                            Else
                                                                mrkType = 1
                                                                dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                            End If

                                                        Else
                                                            ' Grade mode: the tool's grade point is the mean of
                                                            ' its criterion grade points.
                                                            mrkType = 4
                                                            ' The mean is taken over every selected criterion,
                                                            ' including unmatched ones that added nothing.
                                                            ' Points 4, 3 and 4 give 11 / 3 = 3.67, rounded up
                                                            ' to 4; if the third did not match, 7 / 3 = 2.33
                                                            ' gives 3.
                                                            markPer = criteriaSum / IsCriteria.Count
                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            grade = 0     'Grade Entry
                                                            If markPer = 0 Or markPer - Int(markPer) > 0 Then

                                                                markPer = Int(markPer) + 1
                                                            End If
                                                            getGrade(transObj)
                                                            ' Unlike the mark-mode lookups, this one passes the
                                                            ' point through strSQL before putting it in the
                                                            ' filter.
                                                            IsGrade = dt.Select("GradePoint=" & strSQL(markPer))

                                                            If IsGrade.Count > 0 Then
                                                                courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                grade = IsGrade(0)("GradeId")
                                                                ' toolSum gathers the tool's grade point, which
                                                                ' later becomes the student's overall grade point.
                                                                toolSum = toolSum + Val(IsGrade(0)("GradePoint"))

                                                            End If
                                                            ' The tool grade is saved only when a grade point
                                                            ' was found and at least one criterion matched a
                                                            ' grade name. Otherwise the tool is saved as not
                                                            ' entered.
                                                            If grade > 0 And ignCriteria > 0 Then

                                                                dttolMark.Rows.Add(mrkType, DBNull.Value, grade, courseSubjectToolId)

                                                            Else
                                                                mrkType = 1
                                                                dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                            End If
                                                        End If
                                                    Else
                                                        ' Every criterion cell was blank, so the tool itself
                                                        ' is saved as not entered and adds nothing to
                                                        ' toolSum.
                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                        mrkType = 1
                                                        dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                    End If
                                                Else
                                                    ' Criterion-less tool: a single cell holds the
                                                    ' tool's value directly, under the same mark, grade
                                                    ' and rounding rules used for a criterion.
                                                    attendance = "P"
                                                    If entryMethod = "M" Then
                                                        If cboPart.Tag = gcnstPart1Id Then
                                                            'part 1
                                                            'study int
                                                            If wsXl.Cells(rownum, colSum).value IsNot Nothing Then

                                                                ' In part 1 the raw cell value goes straight into
                                                                ' toolSum and the tool row, without a grade.
                                                                mark = Val(wsXl.Cells(rownum, colSum).value)
                                                                courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                toolSum = toolSum + mark
                                                                mrkType = 2
                                                                If mark >= 0 Then

                                                                    dttolMark.Rows.Add(mrkType, mark, DBNull.Value, courseSubjectToolId)
                                                                Else
                                                                    mrkType = 1
                                                                    dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                                End If


                                                            Else
                                                                courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                mrkType = 1
                                                                dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                            End If
                                                        Else
                                                            ' Parts 2 and 3 read the cell as a mark and round a
                                                            ' copy up to a grade point, as for criteria above.
                                                            If wsXl.Cells(rownum, colSum).value IsNot Nothing Then

                                                                mark = Val(wsXl.Cells(rownum, colSum).value)
                                                                markPer = Val(wsXl.Cells(rownum, colSum).value)
                                                                courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                toolSum = toolSum + mark
                                                                If markPer - Int(markPer) > 0 Then
                                                                    markPer = Int(markPer) + 1
                                                                End If
                                                                grade = 0  'Grade Entry
                                                                getGrade(transObj)

                                                                IsGrade = dt.Select("GradePoint =" & markPer)
                                                                If IsGrade.Count > 0 Then
                                                                    grade = IsGrade(0)("GradeId")

                                                                End If
                                                                mrkType = 3
                                                                If mark >= 0 Then
                                                                    dttolMark.Rows.Add(mrkType, mark, grade, courseSubjectToolId)
                                                                Else
                                                                    mrkType = 1
                                                                    dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                                End If

                                                            Else
                                                                courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                mrkType = 1
                                                                dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                            End If
                                                        End If
                                                    Else
                                                        'study ext

                                                        getGrade(transObj)
                                                        ' Grade mode with a single cell: the name is matched
                                                        ' against GradeName, and its GradePoint is added to
                                                        ' toolSum when found.
                                                        grade = 0  'Grade Entry
                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                        IsGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(rownum, colSum).value))
                                                        If IsGrade.Count > 0 Then
                                                            grade = IsGrade(0)("GradeId")
                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            toolSum = toolSum + Val(IsGrade(0)("GradePoint"))


                                                        End If
                                                        mrkType = 4
                                                        ' An unmatched or blank grade name leaves grade at
                                                        ' 0, and the tool is saved as type 1.
                                                        If grade > 0 Then

                                                            dttolMark.Rows.Add(mrkType, DBNull.Value, grade, courseSubjectToolId)
                                                        Else
                                                            mrkType = 1
                                                            dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                        End If
                                                    End If
                                                    ' A criterion-less tool uses up exactly one column.
                                                    colSum = colSum + 1
                                                End If
                                            End If
                                        Next
                                        ' Part 1 student totals: toolSum becomes a percentage of
                                        ' the maximum from getMaxMark, and the grade is the one
                                        ' whose percentage band contains it.
                                        If cboPart.Tag = gcnstPart1Id Then
                                            mrkType = 2
                                            getMaxMark(transObj)
                                            grade = 0  'Grade Entry
                                            mark = getTwoDecimals(toolSum)
                                            ' Example: toolSum 42 with maxMark 50 gives 84, which
                                            ' matches a grade row with MinPercentage <= 84 and
                                            ' MaxPercentage >= 84. maxMark was set to 0 at the
                                            ' start, so this division depends on getMaxMark having
                                            ' set it.
                                            markPer = ourRound((mark / maxMark) * 100)
                                            getGrade(transObj)
                                            IsGrade = dt.Select("MinPercentage<=" & markPer & " AND " & "MaxPercentage>=" & markPer)
                                            If IsGrade.Count > 0 Then
                                                grade = IsGrade(0)("GradeId")
                                            End If
                                            ' Save order: the student's detail row first, then its
                                            ' tool rows, then its criterion rows. Only mrkType is
                                            ' passed, so mark, markPer and grade are left in the
                                            ' shared fields set just above.
                                            saveTrialMarkEntryDet(mrkType, transObj)
                                            saveToolDetails(dttolMark, transObj)
                                            saveCriteriaDetails(dtCrtMark, transObj)

                                        Else
                                            ' Other parts: the overall value is toolSum averaged
                                            ' over the data columns, rounded up to a grade point.
                                            If entryMethod = "M" Then
                                                mrkType = 3

                                                ' The divisor is the number of used columns from
                                                ' column 3 on, not the number of tools. With 5 used
                                                ' columns and toolSum 20, the mark is 20 / 3, a
                                                ' fraction that is looked up as grade point 7.
                                                mark = getTwoDecimals(toolSum / (wsXl.UsedRange.Columns.Count - 2))
                                                grade = 0
                                                markPer = mark
                                                ' Rounds up the same way as the tool totals: an
                                                ' average of 0 looks up point 1.
                                                If markPer = 0 Or markPer - Int(markPer) > 0 Then

                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(transObj)
                                                IsGrade = dt.Select("GradePoint=" & markPer)
                                                If IsGrade.Count > 0 Then
                                                    grade = IsGrade(0)("GradeId")
                                                End If

                                                saveTrialMarkEntryDet(mrkType, transObj)
                                                saveToolDetails(dttolMark, transObj)
                                                saveCriteriaDetails(dtCrtMark, transObj)
                                            Else
                                                ' Grade mode overall: toolSum holds summed grade
                                                ' points, and mark holds their average over the same
                                                ' column count; a rounded-up copy of it is used for
                                                ' the grade lookup.
                                                mark = getTwoDecimals(toolSum / (wsXl.UsedRange.Columns.Count - 2))
                                                mrkType = 4
                                                markPer = mark
                                                If markPer = 0 Or markPer - Int(markPer) > 0 Then

                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(transObj)
                                                IsGrade = dt.Select("GradePoint=" & markPer)
                                                If IsGrade.Count > 0 Then
                                                    grade = IsGrade(0)("GradeId")
                                                End If
                                                saveTrialMarkEntryDet(mrkType, transObj)
                                                saveToolDetails(dttolMark, transObj)
                                                saveCriteriaDetails(dtCrtMark, transObj)
                                            End If
                                        End If
                                    End If

                                    '------------------------------end import-------

                                End If
                            Else

                                '---------------------------to delete Criteria-----------

                                deleteCriteria(transObj)

                                '---------------------------import-----------
                                For colSum = 3 To wsXl.UsedRange.Columns.Count

                                    ' Same pre-scan as in the replace branch, here for a student
                                    ' with no existing entry. The import that follows repeats the
                                    ' replace branch step for step, so a change to either copy has
                                    ' to be made in both.
                                    If wsXl.Cells(rownum, colSum).value Is Nothing Then
                                        colCntr = colCntr + 1
                                    Else
                                        If wsXl.Cells(rownum, colSum).value IsNot Nothing Then
                                            If Not entryMethod = "M" Then
                                                getGrade(transObj)

                                                IsGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(rownum, colSum).value))
                                                If IsGrade.Count = 0 Then
                                                    colCntr = colCntr + 1

                                                End If
                                            End If
                                        End If

                                    End If
                                Next
                                ' Same threshold as before: at least one usable cell beyond the
                                ' unusable count is needed, otherwise nothing is saved for this
                                ' student.
                                If colCnt > colCntr Then
                                    colSum = 3
                                    For toolCnt As Integer = 0 To dtToolDet.Rows.Count - 1

                                        criteriaSum = Nothing
                                        blankCnt = 0
                                        fail = 0
                                        ' Tools with id -1 are skipped here as well and use up no
                                        ' column.
                                        If dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId") <> -1 Then

                                            IsCriteria = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                            attendance = "P"
                                            If IsCriteria.Count > 0 Then

                                                ignCriteria = 0
                                                For criCnt As Integer = 0 To IsCriteria.Count - 1
                                                    ' Criteria with id -1 are skipped and use up no
                                                    ' column.
                                                    If IsCriteria(criCnt)("CourseSubjectToolCriteriaId") <> -1 Then
                                                        If entryMethod = "M" Then
                                                            If cboPart.Tag = gcnstPart1Id Then
                                                                'part 1
                                                                If wsXl.Cells(rownum, colSum).value IsNot Nothing Then

                                                                    mark = Val(wsXl.Cells(rownum, colSum).value)
                                                                    courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                    courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                    ' The sum includes negative marks, the same as in
                                                                    ' the replace branch.
                                                                    criteriaSum = criteriaSum + mark

                                                                    mrkType = 2

                                                                    If mark >= 0 Then
                                                                        dtCrtMark.Rows.Add(mrkType, mark, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                    Else
                                                                        mrkType = 1
                                                                        dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId) 'Mark was Not Entered.
                                                                    End If
                                                                Else
                                                                    mrkType = 1
                                                                    courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                    courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                    blankCnt = blankCnt + 1
                                                                    dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                End If
                                                            Else
                                                                'part 2 and 3
                                                                If wsXl.Cells(rownum, colSum).value IsNot Nothing Then

                                                                    mark = Val(wsXl.Cells(rownum, colSum).value)
                                                                    markPer = Val(wsXl.Cells(rownum, colSum).value)
                                                                    courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                    courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                    criteriaSum = criteriaSum + mark
                                                                    ' Rounds positive fractions up to the next whole
                                                                    ' grade point; 0 stays 0.
                                                                    If markPer - Int(markPer) > 0 Then
                                                                        markPer = Int(markPer) + 1
                                                                    End If
                                                                    getGrade(transObj)
                                                                    IsGrade = dt.Select("GradePoint =" & markPer)
                                                                    If IsGrade.Count > 0 Then
                                                                        grade = IsGrade(0)("GradeId")

                                                                    End If

                                                                    mrkType = 3
                                                                    If mark >= 0 Then
                                                                        dtCrtMark.Rows.Add(mrkType, mark, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    Else
                                                                        mrkType = 1
                                                                        dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    End If

                                                                Else
                                                                    mrkType = 1
                                                                    courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                    courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                    blankCnt = blankCnt + 1
                                                                    dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                End If
                                                            End If
                                                        Else
                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                            grade = 0  'Grade Entry

                                                            getGrade(transObj)
                                                            IsGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(rownum, colSum).value))
                                                            If IsGrade.Count > 0 Then
                                                                grade = IsGrade(0)("GradeId")

                                                                courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                                courseSubjectCriteriaId = CInt(IsCriteria(criCnt)("CourseSubjectToolCriteriaId"))
                                                                criteriaSum = criteriaSum + Val(IsGrade(0)("GradePoint"))


                                                            End If
                                                            mrkType = 4
                                                            If grade > 0 Then

                                                                ' In this copy ignCriteria is counted before the row
                                                                ' is added, the opposite order to the replace
                                                                ' branch, with the same result.
                                                                ignCriteria = ignCriteria + 1
                                                                dtCrtMark.Rows.Add(mrkType, DBNull.Value, grade, courseSubjectToolId, courseSubjectCriteriaId)

                                                            Else
                                                                mrkType = 1
                                                                dtCrtMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                            End If

                                                        End If


                                                        colSum = colSum + 1
                                                    End If

                                                    ' fail becomes 1 only once every selected criterion
                                                    ' row has met a blank cell.
                                                    If blankCnt = IsCriteria.Count Then
                                                        fail = 1
                                                    End If
                                                Next

                                                ' Same per-tool totals as in the replace branch: a
                                                ' raw sum for part 1, a sum with a grade-point
                                                ' lookup for the other mark parts, and an averaged
                                                ' grade point in grade mode.
                                                If fail = 0 Then

                                                    If cboPart.Tag = gcnstPart1Id Then
                                                        mrkType = 2
                                                        mark = criteriaSum
                                                        toolSum = toolSum + mark

                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                        If mark >= 0 Then
                                                            dttolMark.Rows.Add(mrkType, mark, DBNull.Value, courseSubjectToolId)
                                                        Else
                                                            mrkType = 1
                                                            dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                        End If

                                                    ElseIf entryMethod = "M" Then
                                                        mrkType = 3
                                                        mark = criteriaSum
                                                        markPer = criteriaSum
                                                        toolSum = toolSum + mark


                                                        If markPer = 0 Or markPer - Int(markPer) > 0 Then

                                                            markPer = Int(markPer) + 1
                                                        End If
                                                        grade = 0     'Grade Entry
                                                        getGrade(transObj)
                                                        IsGrade = dt.Select("GradePoint =" & markPer)
                                                        If IsGrade.Count > 0 Then
                                                            grade = IsGrade(0)("GradeId")
                                                        End If


                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                        If mark >= 0 Then

                                                            dttolMark.Rows.Add(mrkType, mark, grade, courseSubjectToolId)
                                                        Else
                                                            mrkType = 1
                                                            dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                        End If

                                                    Else
                                                        mrkType = 4
                                                        ' Mean grade point over all selected criteria, so
                                                        ' unmatched criteria pull the average down before it
                                                        ' is rounded up.
                                                        markPer = criteriaSum / IsCriteria.Count
                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                        grade = 0     'Grade Entry
                                                        If markPer = 0 Or markPer - Int(markPer) > 0 Then

                                                            markPer = Int(markPer) + 1
                                                        End If
                                                        getGrade(transObj)
                                                        IsGrade = dt.Select("GradePoint=" & strSQL(markPer))

                                                        If IsGrade.Count > 0 Then
                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            grade = IsGrade(0)("GradeId")
                                                            toolSum = toolSum + Val(IsGrade(0)("GradePoint"))

                                                        End If
                                                        ' Needs both a found grade point and at least one
                                                        ' matched criterion, otherwise the tool is saved as
                                                        ' not entered.
                                                        If grade > 0 And ignCriteria > 0 Then

                                                            dttolMark.Rows.Add(mrkType, DBNull.Value, grade, courseSubjectToolId)

                                                        Else
                                                            mrkType = 1
                                                            dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                        End If
                                                    End If
                                                Else
                                                    courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                    mrkType = 1
                                                    dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                End If
                                            Else
                                                ' Criterion-less tool in the insert branch, read
                                                ' from a single cell.
                                                attendance = "P"
                                                If entryMethod = "M" Then
                                                    If cboPart.Tag = gcnstPart1Id Then
                                                        'part 1
                                                        'study int
                                                        If wsXl.Cells(rownum, colSum).value IsNot Nothing Then

                                                            mark = Val(wsXl.Cells(rownum, colSum).value)
                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            toolSum = toolSum + mark
                                                            mrkType = 2
                                                            If mark >= 0 Then

                                                                dttolMark.Rows.Add(mrkType, mark, DBNull.Value, courseSubjectToolId)
                                                            Else
                                                                mrkType = 1
                                                                dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                            End If


                                                        Else
                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            mrkType = 1
                                                            dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                        End If
                                                    Else
                                                        If wsXl.Cells(rownum, colSum).value IsNot Nothing Then

                                                            mark = Val(wsXl.Cells(rownum, colSum).value)
                                                            markPer = Val(wsXl.Cells(rownum, colSum).value)
                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            toolSum = toolSum + mark
                                                            If markPer - Int(markPer) > 0 Then
                                                                markPer = Int(markPer) + 1
                                                            End If
                                                            grade = 0  'Grade Entry
                                                            getGrade(transObj)

                                                            IsGrade = dt.Select("GradePoint =" & markPer)
                                                            If IsGrade.Count > 0 Then
                                                                grade = IsGrade(0)("GradeId")

                                                            End If
                                                            mrkType = 3
                                                            If mark >= 0 Then
                                                                dttolMark.Rows.Add(mrkType, mark, grade, courseSubjectToolId)
                                                            Else
                                                                mrkType = 1
                                                                dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                            End If

                                                        Else
                                                            courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                            mrkType = 1
                                                            dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                        End If
                                                    End If
                                                Else
                                                    'study ext

                                                    getGrade(transObj)
                                                    grade = 0  'Grade Entry
                                                    courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                    ' A grade name that matches nothing leaves grade at
                                                    ' 0, giving a type 1 tool row.
                                                    IsGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(rownum, colSum).value))
                                                    If IsGrade.Count > 0 Then
                                                        grade = IsGrade(0)("GradeId")
                                                        courseSubjectToolId = CInt(dtToolDet.Rows(toolCnt)("CourseSubjectTrialToolId"))
                                                        toolSum = toolSum + Val(IsGrade(0)("GradePoint"))


                                                    End If
                                                    mrkType = 4
                                                    If grade > 0 Then

                                                        dttolMark.Rows.Add(mrkType, DBNull.Value, grade, courseSubjectToolId)
                                                    Else
                                                        mrkType = 1
                                                        dttolMark.Rows.Add(mrkType, DBNull.Value, DBNull.Value, courseSubjectToolId) 'Mark was Not Entered.
                                                    End If
                                                End If
                                                ' One column used up per criterion-less tool.
                                                colSum = colSum + 1
                                            End If
                                        End If
                                    Next
                                    ' Part 1 percentage and band lookup, as in the replace branch.
                                    If cboPart.Tag = gcnstPart1Id Then
                                        mrkType = 2
                                        getMaxMark(transObj)
                                        grade = 0  'Grade Entry
                                        mark = getTwoDecimals(toolSum)
                                        ' The percentage is based on getMaxMark's maximum; with
                                        ' maxMark 50, a toolSum of 42 gives 84.
                                        markPer = ourRound((mark / maxMark) * 100)
                                        getGrade(transObj)
                                        IsGrade = dt.Select("MinPercentage<=" & markPer & " AND " & "MaxPercentage>=" & markPer)
                                        If IsGrade.Count > 0 Then
                                            grade = IsGrade(0)("GradeId")
                                        End If
                                        saveTrialMarkEntryDet(mrkType, transObj)
                                        saveToolDetails(dttolMark, transObj)
                                        saveCriteriaDetails(dtCrtMark, transObj)

                                    Else
                                        If entryMethod = "M" Then
                                            mrkType = 3

                                            ' Averages over the used columns from column 3 on, the
                                            ' same divisor as the replace branch.
                                            mark = getTwoDecimals(toolSum / (wsXl.UsedRange.Columns.Count - 2))
                                            grade = 0
                                            markPer = mark
                                            If markPer = 0 Or markPer - Int(markPer) > 0 Then

                                                markPer = Int(markPer) + 1
                                            End If
                                            getGrade(transObj)
                                            IsGrade = dt.Select("GradePoint=" & markPer)
                                            If IsGrade.Count > 0 Then
                                                grade = IsGrade(0)("GradeId")
                                            End If

                                            saveTrialMarkEntryDet(mrkType, transObj)
                                            saveToolDetails(dttolMark, transObj)
                                            saveCriteriaDetails(dtCrtMark, transObj)
                                        Else
                                            ' Grade-mode overall grade point, averaged and rounded
                                            ' up before the lookup.
                                            mark = getTwoDecimals(toolSum / (wsXl.UsedRange.Columns.Count - 2))
                                            mrkType = 4
                                            markPer = mark
                                            If markPer = 0 Or markPer - Int(markPer) > 0 Then

                                                markPer = Int(markPer) + 1
                                            End If
                                            getGrade(transObj)
                                            IsGrade = dt.Select("GradePoint=" & markPer)
                                            If IsGrade.Count > 0 Then
                                                grade = IsGrade(0)("GradeId")
                                            End If
                                            saveTrialMarkEntryDet(mrkType, transObj)
                                            saveToolDetails(dttolMark, transObj)
                                            saveCriteriaDetails(dtCrtMark, transObj)
                                        End If
                                    End If
                                End If
                            End If

                        Next

                        ' Once every row has been processed, UpdtUploadMark and imported each run
                        ' a single time for the file.
                        UpdtUploadMark(transObj, Nothing)

                        imported()


                        ' criteria = 1 marks the criteria import as done. Control then falls
                        ' through to c1 to release Excel and delete the file.
                        criteria = 1
                    Else

                        ' The criteria did not fit the trial: alerts are turned off so SaveAs
                        ' writes over the existing file without an Excel prompt.
                        appXL.DisplayAlerts = False
                        ' From here on, a runtime error jumps to errexit and skips the rest of
                        ' this block.
                        On Error GoTo errexit
                        wsXl.SaveAs(op.FileName)
                        clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value, Nothing)


errexit:
                        ' With Err.Number 0, the objects were already released just above, so c1
                        ' is skipped to avoid releasing them twice. An error jumped
                        ' here before that release ran, so it goes through c1.
                        If Err.Number = 0 Then
                            GoTo exitcriteria
                        Else
                            GoTo c1

                        End If

                    End If
                Else

                    ' The status row stores optSubId only when it is nonzero; otherwise that
                    ' column is null.
                    If optSubId = 0 Then
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Criteria file")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Criteria file")
                    End If

                    ' Excel is released here, so the jump below skips c1 and goes straight to
                    ' deleting the file.
                    clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value, Nothing)

                    GoTo exitcriteria
                End If

            Else

                ' The marks sheet failed checkValidExcel. After the status row, control falls
                ' through to c1 for cleanup.
                If optSubId = 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Criteria file excel sheet not valid")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Criteria file excel sheet not valid")
                End If

            End If
' Release point shared by the success path, the invalid-sheet path and errors raised during
' SaveAs.
c1:
            clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value, Nothing)
exitcriteria:
            ' Once Excel is released, the import file is deleted whatever the outcome, as long as
            ' it still exists.
            If Dir(markImportExcelDir, vbNormal) <> "" Then
                Kill(markImportExcelDir)
            End If
        Else
            ' No file was found at the path, so nothing was opened and only a status row is
            ' written.
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Criteria file didn't get")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Criteria file didn't get")
            End If

        End If
    End Sub

#End Region

End Class
