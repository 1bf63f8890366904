' Writes a student's Term 1 internal-assessment block into an Excel worksheet: a title row, a
' two-row header of assessment names over trial and convert-to columns, then one row per Term 1
' subject with that student's marks. The header pass builds dtColumnList, an in-memory map of the
' printed columns, and the subject pass walks that map in the same order, so both passes must step
' through worksheet columns by identical rules. Column widths depend on newTabulation and on
' whether an assessment has a single trial. Shared form fields (dtTerm1, dtFinalSettingDetTerm1,
' dtAllSubjects, rgbColor) supply the data and colours, and xRow is advanced for the caller.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is passed ByRef. It comes in as the last used row, and on return it is the last subject
    ''' row this block wrote, so the caller continues from there.
    ''' </summary>
    Private Sub term1InternalDetails(ByVal shXL As Microsoft.Office.Interop.Excel.Worksheet, ByRef xRow As Integer, admNo As String)
        ' Each column of dtColumnList stands for one printed data column, in left-to-right order.
        ' Row 0 holds "T" for a trial column, or the assessment name for a convert-to column. Row
        ' 1 holds 1 or 2 for trial columns, depending on how many distinct max marks the trial
        ' has.
        Dim dtColumnList As New DataTable
        Dim dtTrialList As DataTable
        Dim dtTrialNameList As DataTable
        Dim dtCaptionList As DataTable
        Dim dtMaxMarkList As DataTable
        Dim viewTrialVise As DataRow()
        Dim xRowAssessmentNameStart As Integer
        Dim xRowAsessmentNameEnd As Integer
        Dim xRowTrialNameStart As Integer
        Dim xColConvertTo As Integer
        Dim xRowSubject As Integer
        Dim xRowConvertTo As Integer
        Dim rowSpan As Integer = 0

        Dim strColRowNo As String

        Dim viewSub As DataRow()
        Dim viewStuOptionDet As DataRow()
        Dim viewMark As DataRow()

        ' The last column letter of the block follows the same flags as the border width at the
        ' end of the method: P is column 16, Q is 17 and R is 18.
        If newTabulation Then
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                strColRowNo = "Q"
            Else
                strColRowNo = "R"
            End If
        Else
            strColRowNo = "P"
        End If
        xRow = xRow + 1
        ' With no Term 1 marks, nothing is written, and xRow still moves down one row.
        If dtTerm1.Rows.Count > 0 Then
            'Assessment Name start
            xRowAssessmentNameStart = xRow
            If chkShowFillColor.Checked Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255,255,255"
            End If
            ' Title row, merged from C to the last column.
            setCellValues(shXL, "C" & xRow, strColRowNo & xRow, True, False, 11, False, "Term 1 - Internal Assessment Details", False, rgbColor)
            xRow = xRow + 1
            ' From here, xRow is the assessment-name header row and xRow + 1 is the trial/caption
            ' header row.
            xRowAsessmentNameEnd = xRow
            ' Distinct assessment names, each of which becomes one header group.
            dtTrialList = dtFinalSettingDetTerm1.DefaultView.ToTable(True, "AssessmentName")

            Dim xColTrialList As Integer
            Dim xcolCaption As Integer
            ' Data columns start at column 5 (E). xColTrialList tracks the assessment-name row and
            ' xColConvertTo tracks the trial/caption row. xcolCaption counts the dtColumnList
            ' columns added so far, which is the index of the next one.
            xColTrialList = 5
            xColConvertTo = 5
            xcolCaption = 0
            If (chkShowFillColor.Checked) Then
                shXL.Range("C" & xRow, strColRowNo & xRow).Interior.Color = RGB(231, 227, 249)
                shXL.Range("C" & xRow + 1, "D" & xRow + 1).Interior.Color = RGB(231, 227, 249)

            Else
                shXL.Range("C" & xRow, strColRowNo & xRow).Interior.Color = RGB(255, 255, 255)
                shXL.Range("C" & xRow + 1, "D" & xRow + 1).Interior.Color = RGB(255, 255, 255)
            End If
            ' dtColumnList gets its two rows now, so later column additions automatically carry
            ' cells in both rows.
            dtColumnList.Rows.Add()
            dtColumnList.Rows.Add()
            Dim xrowCount As Integer = 0

            If chkShowFillColor.Checked Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "", False, rgbColor)
            ' The tall row gives room for wrapped assessment names.
            shXL.Rows(xRow).RowHeight = 38

            setCellValues(shXL, "C" & xRow + 1, "D" & xRow + 1, True, True, 11, False, "Subject", False, rgbColor)
            xRowSubject = xRow + 1

            For i As Integer = 0 To dtTrialList.Rows.Count - 1
                viewTrialVise = dtFinalSettingDetTerm1.Select("AssessmentName=" & strSQL(dtTrialList.Rows(i)("AssessmentName")))
                If (chkShowFillColor.Checked) Then

                    rgbColor = "231,227,249"

                Else
                    rgbColor = "255,255,255"
                End If
                ' rowSpan becomes the number of distinct trials in this assessment. The group
                ' covers rowSpan trial columns plus one convert-to column.
                rowSpan = 0
                If viewTrialVise.Length > 0 Then
                    Dim dtInt As DataTable
                    dtInt = viewTrialVise.CopyToDataTable()
                    dtTrialNameList = dtInt.DefaultView.ToTable(True, "TrialName")
                    If dtTrialNameList.Rows.Count > 0 Then
                        rowSpan = dtTrialNameList.Rows.Count
                    End If
                    ' A single-trial group under the old layout spans three columns, because its
                    ' convert-to cell is merged across two. The exception is when the group starts
                    ' at column 15: the three-column span would run past column 16 (P), the last
                    ' column of the old layout, so it stays two wide. Example: start 5, new layout
                    ' gives E:F and the next group starts at 7, while the old layout gives E:G and
                    ' the next group starts at 8.
                    If rowSpan = 1 Then
                        If (xColTrialList + rowSpan <> 16) Then
                            If (newTabulation) Then
                                setCellValues(shXL, getExcelColumnChar(xColTrialList) & xRow, getExcelColumnChar(xColTrialList + rowSpan) & xRow, True, False, 11, True, dtTrialList.Rows(i)("AssessmentName"), False, rgbColor)
                                xColTrialList = xColTrialList + rowSpan + 1
                            Else
                                setCellValues(shXL, getExcelColumnChar(xColTrialList) & xRow, getExcelColumnChar(xColTrialList + rowSpan + 1) & xRow, True, False, 11, True, dtTrialList.Rows(i)("AssessmentName"), False, rgbColor)
                                xColTrialList = xColTrialList + rowSpan + 2
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(xColTrialList) & xRow, getExcelColumnChar(xColTrialList + rowSpan) & xRow, True, False, 11, True, dtTrialList.Rows(i)("AssessmentName"), False, rgbColor)
                            xColTrialList = xColTrialList + rowSpan + 1
                        End If
                    Else
                        ' Several trials: the group spans rowSpan + 1 columns. Example: 3 trials
                        ' starting at E give E:H, and the next group starts at column 9.
                        setCellValues(shXL, getExcelColumnChar(xColTrialList) & xRow, getExcelColumnChar(xColTrialList + rowSpan) & xRow, True, False, 11, True, dtTrialList.Rows(i)("AssessmentName"), False, rgbColor)
                        xColTrialList = xColTrialList + rowSpan + 1
                    End If
                    ' Distinct convert-to captions in this assessment decide the caption header
                    ' below.
                    dtCaptionList = dtInt.DefaultView.ToTable(True, "Convertto_caption")
                    'Trial Name
                    Dim viewMaxMark As DataRow()
                    dtMaxMarkList = New DataTable
                    ' For each trial, one dtColumnList column is added, named after the trial. Its
                    ' header cell shows the max mark only when that mark is unambiguous.
                    For k As Integer = 0 To dtTrialNameList.Rows.Count - 1
                        xrowCount = xrowCount + 1
                        dtColumnList.Columns.Add(dtTrialNameList.Rows(k)("TrialName"))
                        ' Only settings rows with ConsiderPromotion 'Y' are searched, across all
                        ' assessments, for this trial name.
                        viewMaxMark = dtFinalSettingDetTerm1.Select("TrialName=" & strSQL(dtTrialNameList.Rows(k)("TrialName")) & " And ConsiderPromotion='Y'")
                        If viewMaxMark.Length > 0 Then
                            dtMaxMarkList = viewMaxMark.CopyToDataTable()
                            dtMaxMarkList = dtMaxMarkList.DefaultView.ToTable(True, "MaxMark")
                        End If
                        ' More than one distinct max mark: the header shows just the name, and
                        ' flag 2 makes each subject cell show "mark/ max". Exactly one gives "name
                        ' (max)" and flag 1, and the cells show only the mark. With none, no
                        ' header cell is written and row 1 stays empty.
                        If (dtMaxMarkList.Rows.Count > 1) Then
                            setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo) & xRow + 1, False, False, 10, True, dtTrialNameList.Rows(k)("TrialName"), True, rgbColor)
                            dtColumnList.Rows(1)(dtTrialNameList.Rows(k)("TrialName")) = 2
                        ElseIf (dtMaxMarkList.Rows.Count > 0) Then
                            setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo) & xRow + 1, False, False, 10, True, dtTrialNameList.Rows(k)("TrialName") & " (" & dtMaxMarkList.Rows(0)("MaxMark") & ")", True, rgbColor)
                            dtColumnList.Rows(1)(dtTrialNameList.Rows(k)("TrialName")) = 1
                        End If

                        dtColumnList.Rows(0)(dtTrialNameList.Rows(k)("TrialName")) = "T"
                        xcolCaption = xcolCaption + 1
                        xColConvertTo = xColConvertTo + 1
                        ' Reset so the next trial's count does not reuse this trial's max marks.
                        dtMaxMarkList = New DataTable
                    Next
                    'Caption start
                    If dtCaptionList.Rows.Count = 1 Then
                        ' The loop index i is appended so that captions repeated in several
                        ' assessments still give unique dtColumnList column names. Row 0 stores
                        ' the assessment name, which the subject pass later uses to look up
                        ' convert-to values.
                        dtColumnList.Columns.Add(dtCaptionList.Rows(0)("Convertto_caption") & i)
                        dtColumnList.Rows(0)(xcolCaption) = viewTrialVise(0)("AssessmentName")
                        xcolCaption = xcolCaption + 1
                        ' The width rules match the group header: only a single-trial group under
                        ' the old layout, starting before column 16, merges its caption across two
                        ' cells.
                        If (rowSpan = 1) Then
                            If (xColConvertTo <> 16) Then
                                If (newTabulation) Then
                                    ' The Weightage is taken from the first settings row of this
                                    ' assessment.
                                    setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo) & xRow + 1, True, False, 9, True, dtCaptionList.Rows(0)("Convertto_caption") & " (" & viewTrialVise(0)("Weightage") & ")", True, rgbColor)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo + 1) & xRow + 1, True, False, 9, True, dtCaptionList.Rows(0)("Convertto_caption") & " (" & viewTrialVise(0)("Weightage") & ")", True, rgbColor)
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo) & xRow + 1, True, False, 9, True, dtCaptionList.Rows(0)("Convertto_caption") & " (" & viewTrialVise(0)("Weightage") & ")", True, rgbColor)
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo) & xRow + 1, True, False, 9, True, dtCaptionList.Rows(0)("Convertto_caption") & " (" & viewTrialVise(0)("Weightage") & ")", True, rgbColor)
                        End If
                    Else
                        ' With zero or several distinct captions, a generic "Convert To" heading
                        ' is used. The column is named "Convert To" plus i to keep names unique.
                        dtColumnList.Columns.Add("Convert To" & i.ToString)
                        dtColumnList.Rows(0)(xcolCaption) = viewTrialVise(0)("AssessmentName")
                        xcolCaption = xcolCaption + 1

                        If (rowSpan = 1) Then
                            If (xColConvertTo <> 16) Then
                                If (newTabulation) Then
                                    setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo) & xRow + 1, True, False, 9, True, "Convert To (" & viewTrialVise(0)("Weightage") & ")", True, rgbColor)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo + 1) & xRow + 1, True, False, 9, True, "Convert To (" & viewTrialVise(0)("Weightage") & ")", True, rgbColor)
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo) & xRow + 1, True, False, 9, True, "Convert To (" & viewTrialVise(0)("Weightage") & ")", True, rgbColor)
                            End If
                        Else

                            setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow + 1, getExcelColumnChar(xColConvertTo) & xRow + 1, True, False, 9, True, "Convert To (" & viewTrialVise(0)("Weightage") & ")", True, rgbColor)
                        End If
                    End If
                    ' Moves past the caption cell by the same width just used, so the next
                    ' assessment's trials line up under its group header.
                    If (rowSpan = 1) Then
                        If (xColConvertTo <> 16) Then
                            If (newTabulation) Then
                                xColConvertTo = xColConvertTo + 1
                            Else
                                xColConvertTo = xColConvertTo + 2
                            End If
                        Else
                            xColConvertTo = xColConvertTo + 1
                        End If
                    Else
                        xColConvertTo = xColConvertTo + 1
                    End If
                End If
            Next
            Dim xColLastCol As String
            xColLastCol = xColConvertTo
            ' Skips the trial/caption header row. Each subject then moves xRow down once more
            ' before writing.
            xRow = xRow + 1
            Dim blnIsAvailable As Boolean = False
            Dim blnIsOtAddSubPrinted As Boolean = False
            Dim dtCopySubjectList As New DataTable

            ' Term 1 subjects, in the order the Select returns them. If there are none, the empty
            ' table makes the loop below run zero times.
            viewSub = dtAllSubjects.Select("TermId=" & gcnstTerm1Id)
            If viewSub.Length > 0 Then
                dtCopySubjectList = viewSub.CopyToDataTable()
            End If
            For j As Integer = 0 To dtCopySubjectList.Rows.Count - 1
                ' Student-specific subject details, looked up by subject and admission number.
                ' admNo is put into the filter without quotes.
                viewStuOptionDet = dtStudentOptionDetails.Select("CourseSubjectId=" & dtCopySubjectList.Rows(j)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow = xRow + 1
                ' Every subject row restarts at column E and replays the column map from the
                ' header pass.
                xColConvertTo = 5
                rowSpan = 0
                blnIsAvailable = False
                For k As Integer = 0 To dtColumnList.Columns.Count - 1
                    If chkShowFillColor.Checked Then
                        rgbColor = "231,227,249"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' The first subject with ConsiderPromotion "N" inserts a one-time
                    ' "Add.Subject" divider row with an orange marker in column C. The flag then
                    ' stays set for every later subject, and those subjects' marks are shown with
                    ' their maximums.
                    If dtCopySubjectList.Rows(j)("ConsiderPromotion") = "N" And blnIsOtAddSubPrinted = False Then
                        blnIsOtAddSubPrinted = True
                        shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "231,227,249"

                        setCellValues(shXL, "D" & xRow, strColRowNo & xRow, True, True, 10, False, "Add.Subject", False, rgbColor)
                        ' The divider takes its own row, so this subject and all following ones
                        ' move down one row.
                        xRow = xRow + 1
                    End If
                    ' The student's option row supplies the subject name when present; otherwise
                    ' the course subject name is used. The C:D cell is rewritten for each column
                    ' of the row.
                    If viewStuOptionDet.Length > 0 Then
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, viewStuOptionDet(0)("SubjectName"), False, rgbColor)
                    Else
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtCopySubjectList.Rows(j)("SubjectName"), False, rgbColor)
                    End If

                    ' Trial column: the mark comes from dtTerm1 matched by student, trial name and
                    ' subject.
                    If dtColumnList.Rows(0).Item(dtColumnList.Columns(k).ColumnName) = "T" Then
                        viewMark = dtTerm1.Select("AdmissionNo=" & admNo & " And TrialName=" & strSQL(dtColumnList.Columns(k).ColumnName) & " And CourseSubjectId=" & dtCopySubjectList.Rows(j)("CourseSubjectId"))
                        ' Text format keeps values such as "12/ 20", or marks with leading zeros,
                        ' from being reinterpreted as numbers or dates.
                        shXL.Range("E" & xRow, strColRowNo & xRow).Cells.NumberFormat = "@"
                        ' A cell gets a value only if the settings define this trial for this
                        ' subject; otherwise it is left blank so the columns stay aligned.
                        If dtFinalSettingDetTerm1.Select("CourseSubjectId=" & dtCopySubjectList.Rows(j)("CourseSubjectId") & " And TrialName=" & strSQL(dtColumnList.Columns(k).ColumnName)).Length > 0 Then
                            If viewMark.Length > 0 Then
                                Dim strMark As String
                                ' Null or empty marks print blank, and a mark equal to abValue
                                ' prints as stored. A numeric mark prints alone when the trial has
                                ' one max mark (flag 1). Otherwise it prints as "mark/ max", and
                                ' after the Add.Subject divider it always does.
                                If IsDBNull(viewMark(0)("Mark")) Then
                                    strMark = ""
                                ElseIf viewMark(0)("Mark") = "" Then
                                    strMark = ""
                                ElseIf viewMark(0)("Mark") = abValue Then
                                    strMark = viewMark(0)("Mark")
                                Else
                                    If blnIsOtAddSubPrinted = False Then
                                        If dtColumnList.Rows(1).Item(dtColumnList.Columns(k).ColumnName) = 1 Then
                                            strMark = viewMark(0)("Mark")
                                        Else
                                            strMark = viewMark(0)("Mark") & "/ " & viewMark(0)("MaxMark")
                                        End If
                                    Else
                                        strMark = viewMark(0)("Mark") & "/ " & viewMark(0)("MaxMark")
                                    End If
                                End If
                                setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, False, False, 10, True, strMark, False, rgbColor)
                            Else
                                setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, False, False, 10, True, "", False, rgbColor)
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, False, False, 10, True, "", False, rgbColor)
                        End If
                        ' rowSpan counts trial columns since the last convert-to column. The
                        ' convert-to cell uses it to choose its width.
                        rowSpan = rowSpan + 1
                        blnIsAvailable = False
                    Else
                        ' The convert-to value is found by the assessment name stored in row 0 of
                        ' this column, not by the column name.
                        Dim intStrLElement As String
                        intStrLElement = dtColumnList.Columns(k).ColumnName
                        intStrLElement.Remove(intStrLElement.Length - 1)
                        viewMark = dtTerm1.Select("AdmissionNo=" & admNo & " And CourseSubjectId=" & dtCopySubjectList.Rows(j)("CourseSubjectId") & " And AssessmentName=" & strSQL(dtColumnList.Rows(0).Item(dtColumnList.Columns(k).ColumnName)))
                        shXL.Range("E" & xRow, strColRowNo & xRow).Cells.NumberFormat = "@"

                        If viewMark.Length > 0 Then
                            Dim strCovTo As String
                            ' Attendance "A" shows abValue in place of the converted mark.
                            ' Otherwise Convertto is shown, or a blank if it is null or empty,
                            ' with "/ Weightage" appended once past the divider.
                            If Not IsDBNull(viewMark(0)("Attendance")) Then
                                If viewMark(0)("Attendance") = "A" Then
                                    strCovTo = abValue
                                Else
                                    If IsDBNull(viewMark(0)("Convertto")) Then
                                        strCovTo = ""
                                    ElseIf viewMark(0)("Convertto") = "" Then
                                        strCovTo = ""
                                    Else
                                        If blnIsOtAddSubPrinted = False Then
                                            strCovTo = viewMark(0)("Convertto")
                                        Else
                                            strCovTo = viewMark(0)("Convertto") & "/ " & viewMark(0)("Weightage")
                                        End If

                                    End If
                                End If
                            Else
                                If IsDBNull(viewMark(0)("Convertto")) Then
                                    strCovTo = ""
                                ElseIf viewMark(0)("Convertto") = "" Then
                                    strCovTo = ""
                                Else
                                    If blnIsOtAddSubPrinted = False Then
                                        strCovTo = viewMark(0)("Convertto")
                                    Else
                                        strCovTo = viewMark(0)("Convertto") & "/ " & viewMark(0)("Weightage")
                                    End If
                                End If
                            End If

                            ' The width matches the caption header: rowSpan = 1 means the
                            ' assessment had a single trial, and under the old layout, before
                            ' column 16, the cell merges two columns.
                            If rowSpan = 1 Then
                                If (xColConvertTo <> 16) Then
                                    If (newTabulation) Then
                                        setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, True, False, 10, True, strCovTo, False, rgbColor)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo + 1) & xRow, True, False, 10, True, strCovTo, False, rgbColor)
                                    End If
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, True, False, 10, True, strCovTo, False, rgbColor)
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, True, False, 10, True, strCovTo, False, rgbColor)
                            End If
                        Else
                            ' With no mark row, a blank cell of the same width is still written,
                            ' so borders and fill stay consistent.
                            If rowSpan = 1 Then
                                If (xColConvertTo <> 16) Then
                                    If (newTabulation) Then
                                        setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, True, False, 10, True, "", False, rgbColor)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                                    End If
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, True, False, 10, True, "", False, rgbColor)
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(xColConvertTo) & xRow, getExcelColumnChar(xColConvertTo) & xRow, True, False, 10, True, "", False, rgbColor)
                            End If
                        End If
                        ' Marks a convert-to column, so the step below uses the wider rule and
                        ' resets the trial count.
                        blnIsAvailable = True
                    End If
                    ' The column pointer advances exactly as in the header pass. Example, old
                    ' layout: one single-trial assessment uses E for the trial and F:G for
                    ' convert-to, so the next assessment starts at H.
                    If blnIsAvailable Then
                        If rowSpan = 1 Then
                            If (xColConvertTo <> 16) Then
                                If newTabulation Then
                                    xColConvertTo = xColConvertTo + 1
                                Else
                                    xColConvertTo = xColConvertTo + 2
                                End If
                            Else
                                xColConvertTo = xColConvertTo + 1
                            End If
                        Else
                            xColConvertTo = xColConvertTo + 1
                        End If
                        rowSpan = 0
                    Else
                        xColConvertTo = xColConvertTo + 1
                    End If
                Next
            Next
            ' The last subject row, used as the bottom of the fill and border ranges.
            xRowConvertTo = xRow

            If chkShowFillColor.Checked Then
                ' Fills the data area from the trial/caption header row down to the last subject
                ' row, columns E through the last column.
                shXL.Range("E" & xRowSubject, strColRowNo & xRowConvertTo).Interior.Color = RGB(224, 228, 170)
            Else
                shXL.Range("E" & xRowSubject, strColRowNo & xRowConvertTo).Interior.Color = RGB(255, 255, 255)
            End If

            xRowTrialNameStart = xRow
            ' Border colour for the grid drawn below.
            rgbColor = "166,166,166"
            If newTabulation Then
                If confirmCourse9Or10 And showSingleTermFor9And10 Then
                    ' Draws the grid from the title row to the last subject row, starting at
                    ' column 3 (C). The right-hand column follows the same flags as strColRowNo:
                    ' 17 for Q, 18 for R and 16 for P.
                    xlDrawLines(shXL, xRowAssessmentNameStart, xRowTrialNameStart, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)
                Else
                    xlDrawLines(shXL, xRowAssessmentNameStart, xRowTrialNameStart, 3, 18, 1, True, True, True, True, True, True, True, 2, rgbColor)
                End If
            Else
                xlDrawLines(shXL, xRowAssessmentNameStart, xRowTrialNameStart, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)
            End If
        End If
    End Sub

End Class
