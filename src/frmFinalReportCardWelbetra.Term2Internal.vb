' Writes a student's Term 2 internal assessment block into an Excel worksheet through Office
' interop, as part of the form class that builds the final report card. The method makes two
' passes over one column layout. First it writes assessment and trial captions across two header
' rows while recording each column's kind in an in-memory DataTable. Then it walks the Term 2
' subjects and replays that table column by column, placing marks or converted scores under the
' matching captions. The same widening rules run in both passes so the body stays aligned with the
' header, and the caller's row cursor comes back by reference on the last row written.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Reporting.WinForms

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Columns are handled as numbers starting at 5 (E) and turned into letters by
    ''' getExcelColumnChar. When dtTerm2 has no rows, the only effect is one extra blank row.
    ''' Otherwise xRow ends on the last subject row written, so the caller continues below the
    ''' block.
    ''' </summary>
    Private Sub term2InternalDetails(ByVal shXL As Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        Dim maxColDet As Integer = 0
        Dim dt, dtCaption, dtAsses, dtTemp As DataTable
        Dim rws() As DataRow
        ' Layout map filled during the header pass, with one DataColumn per report column in
        ' left-to-right order. Row 0 holds "T" for a trial column or the assessment name for a
        ' converted-score column. Row 1 holds 1 or 2 for trial columns, telling the body pass
        ' whether the caption already shows a single maximum mark.
        Dim dtFinalTotal As New DataTable
        Dim colNo As Integer = 0
        ' P, Q and R are columns 16, 17 and 18, the same numbers passed to xlDrawLines at the end,
        ' so fills, merges and borders all stop at the same right edge.
        Dim maxCol As String
        If newTabulation = True Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                maxCol = "Q"
            Else
                maxCol = "R"
            End If
        Else
            maxCol = "P"
        End If
        Dim assesmentCount As Integer = 0
        ' Leaves one empty row between the previous block and this one.
        xRow = xRow + 1
        If dtTerm2.Rows.Count > 0 Then
            Dim shaxColDet As Integer
            Dim assSub As Integer
            Dim axColDet As Integer
            Dim maxRow As Integer
            Dim trialCount As Integer = 0
            Dim projectCount As Integer = 0
            ' Kept as the top row of the border box drawn after the subject rows.
            shaxColDet = xRow
            If chkShowFillColor.Checked = True Then
                rgbColor = "253,203,61"
            Else
                rgbColor = "255,255,255"
            End If

            ' Title row merged from C to the last report column; rgbColor is the shared field,
            ' reassigned before each group of writes.
            setCellValues(shXL, "C" & xRow, maxCol & xRow, True, False, 11, False, "Term 2 - Internal Assessment Details", False, rgbColor, False)
            xRow = xRow + 1
            axColDet = xRow

            Dim dtBeh As DataTable
            ' Distinct assessment names in the order they first appear in the Term 2 settings;
            ' this order fixes the left-to-right order of the caption groups and, through
            ' dtFinalTotal, of the marks under them.
            dtBeh = dtFinalSettingDetTerm2.DefaultView.ToTable(True, "AssessmentName")
            Dim rwsTri() As DataRow
            ' Both cursors start at column 5 (E), just right of the merged C:D subject column;
            ' colNoTri tracks the assessment caption row and colNoProj the trial caption row
            ' beneath it.
            Dim colNoTri As Integer = 5
            Dim colNoProj As Integer = 5
            Dim projCount As Integer = 0
            If chkShowFillColor.Checked = True Then
                shXL.Range("C" & xRow, maxCol & xRow).Interior.Color = RGB(231, 227, 249)
                shXL.Range("C" & xRow + 1, "D" & xRow + 1).Interior.Color = RGB(231, 227, 249)
            Else
                shXL.Range("C" & xRow, maxCol & xRow).Interior.Color = RGB(255, 255, 255)
                shXL.Range("C" & xRow + 1, "D" & xRow + 1).Interior.Color = RGB(255, 255, 255)
            End If
            ' Both rows must exist before any column is added, because the header loop writes into
            ' Rows(0) and Rows(1) by index.
            dtFinalTotal.Rows.Add()
            dtFinalTotal.Rows.Add()
            Dim i As Integer
            Dim maxCnt As Integer
            i = 0
            If chkShowFillColor.Checked = True Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "", False, rgbColor, False)
            ' The first header row is made taller to hold the assessment captions.
            shXL.Rows(xRow).RowHeight = 38
            setCellValues(shXL, "C" & xRow + 1, "D" & xRow + 1, True, True, 11, False, "Subject", False, rgbColor, False)
            axColDet = xRow + 1

            For assmntName As Integer = 0 To dtBeh.Rows.Count - 1


                rws = dtFinalSettingDetTerm2.Select("AssessmentName=" & mdlGeneral.strSQL(dtBeh.Rows(assmntName).Item("AssessmentName")))

                If chkShowFillColor.Checked = True Then
                    rgbColor = "231,227,249"
                Else
                    rgbColor = "255,255,255"
                End If
                trialCount = 0
                If rws.Length > 0 Then
                    dtAsses = rws.CopyToDataTable
                    ' Distinct trial names of this assessment; their count decides how many cells
                    ' the caption spans: one per trial plus one converted-score column.
                    dtTemp = dtAsses.DefaultView.ToTable(True, "TrialName")
                    If dtTemp.Rows.Count > 0 Then
                        trialCount = dtTemp.Rows.Count
                    End If
                    If trialCount = 1 Then
                        ' An old-tabulation single-trial assessment gets an extra column so its
                        ' convert caption can span two cells. An assessment whose convert column
                        ' is 16 (P) is not widened.
                        If colNoTri + trialCount <> 16 Then
                            If newTabulation = True Then
                                ' New tabulation spans the single trial and the convert column,
                                ' e.g. E:F from column 5, and moves the cursor to 7.
                                setCellValues(shXL, getExcelColumnChar(colNoTri) & xRow, getExcelColumnChar(colNoTri + trialCount) & xRow, True, False, 11, True, dtBeh.Rows(assmntName).Item("AssessmentName"), False, rgbColor, False)
                                colNoTri = colNoTri + trialCount + 1
                            Else
                                ' Old tabulation spans three cells, e.g. E:G from column 5,
                                ' because the convert caption below is merged over two cells; the
                                ' cursor moves to 8.
                                setCellValues(shXL, getExcelColumnChar(colNoTri) & xRow, getExcelColumnChar(colNoTri + trialCount + 1) & xRow, True, False, 11, True, dtBeh.Rows(assmntName).Item("AssessmentName"), False, rgbColor, False)
                                colNoTri = colNoTri + trialCount + 2
                            End If

                        Else
                            setCellValues(shXL, getExcelColumnChar(colNoTri) & xRow, getExcelColumnChar(colNoTri + trialCount) & xRow, True, False, 11, True, dtBeh.Rows(assmntName).Item("AssessmentName"), False, rgbColor, False)
                            colNoTri = colNoTri + trialCount + 1
                        End If

                    Else
                        ' Multi-trial case: three trials from column 5 give a caption merged over
                        ' E:H (trials E, F, G and convert H), and the cursor moves to 9.
                        setCellValues(shXL, getExcelColumnChar(colNoTri) & xRow, getExcelColumnChar(colNoTri + trialCount) & xRow, True, False, 11, True, dtBeh.Rows(assmntName).Item("AssessmentName"), False, rgbColor, False)
                        colNoTri = colNoTri + trialCount + 1
                    End If


                    Dim dtTempMax As DataTable
                    dtTempMax = dtAsses.DefaultView.ToTable(True, "Convertto_caption")
                    ' dtMaxTri is replaced with an empty table after every trial, so a trial
                    ' without promotion settings finds zero rows instead of the previous trial's
                    ' maximum marks.
                    Dim dtMaxTri As New DataTable
                    For maxcnt = 0 To trialCount - 1

                        assesmentCount = assesmentCount + 1
                        ' The trial name becomes the column name, and DataColumnCollection.Add
                        ' rejects a name already present, so trial names must be unique across all
                        ' Term 2 assessments.
                        dtFinalTotal.Columns.Add(dtTemp.Rows(maxcnt).Item("TrialName"))
                        Dim rwsTemp() As DataRow
                        ' Looked up by trial name across every assessment's settings, limited to
                        ' rows counted for promotion, then reduced to the distinct maximum marks.
                        rwsTemp = dtFinalSettingDetTerm2.Select("TrialName=" & mdlGeneral.strSQL(dtTemp.Rows(maxcnt).Item("TrialName")) & " And ConsiderPromotion='Y'")
                        If rwsTemp.Length > 0 Then
                            dtMaxTri = rwsTemp.CopyToDataTable
                            dtMaxTri = dtMaxTri.DefaultView.ToTable(True, "MaxMark")
                        End If
                        ' Several distinct maxima leave the caption bare and record 2, so each
                        ' subject's mark later shows as "mark/ max". A single maximum such as 20
                        ' goes into the caption as "<trial> (20)" and records 1. With no promotion
                        ' rows, neither branch runs and the caption cell stays unwritten.
                        If dtMaxTri.Rows.Count > 1 Then
                            setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj) & xRow + 1, False, False, 10, True, dtTemp.Rows(maxcnt).Item("TrialName"), True, rgbColor, False)
                            dtFinalTotal.Rows(1).Item(dtTemp.Rows(maxcnt).Item("TrialName")) = 2
                        ElseIf dtMaxTri.Rows.Count > 0 Then
                            setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj) & xRow + 1, False, False, 10, True, dtTemp.Rows(maxcnt).Item("TrialName") & " (" & dtMaxTri.Rows(0).Item("MaxMark") & ")", True, rgbColor, False)
                            dtFinalTotal.Rows(1).Item(dtTemp.Rows(maxcnt).Item("TrialName")) = 1
                        End If

                        dtFinalTotal.Rows(0).Item(dtTemp.Rows(maxcnt).Item("TrialName")) = "T"
                        colNo = colNo + 1
                        colNoProj = colNoProj + 1
                        dtMaxTri = New DataTable
                    Next

                    ' The converted-score column is named after the caption when the assessment
                    ' has exactly one, otherwise "Convert To". The loop index is appended so two
                    ' assessments with the same caption still get distinct names, e.g. suffixes 0
                    ' and 1.
                    If dtTempMax.Rows.Count = 1 Then
                        dtFinalTotal.Columns.Add(dtTempMax.Rows(0).Item("Convertto_caption") & assmntName)
                        ' colNo equals the new column's index here because it grows once per
                        ' column added. Row 0 therefore tags this column with the assessment name
                        ' that the body pass uses for its lookup.
                        dtFinalTotal.Rows(0).Item(colNo) = rws(0).Item("AssessmentName")
                        colNo = colNo + 1
                        If trialCount = 1 Then
                            If colNoProj <> 16 Then
                                If newTabulation = True Then
                                    setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj) & xRow + 1, True, False, 9, True, dtTempMax.Rows(0).Item("Convertto_caption") & " (" & rws(0).Item("Weightage") & ")", True, rgbColor, False)
                                Else
                                    ' Old tabulation merges the convert caption over the two cells
                                    ' reserved under the wider assessment caption.
                                    setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj + 1) & xRow + 1, True, False, 9, True, dtTempMax.Rows(0).Item("Convertto_caption") & " (" & rws(0).Item("Weightage") & ")", True, rgbColor, False)
                                End If

                            Else
                                setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj) & xRow + 1, True, False, 9, True, dtTempMax.Rows(0).Item("Convertto_caption") & " (" & rws(0).Item("Weightage") & ")", True, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj) & xRow + 1, True, False, 9, True, dtTempMax.Rows(0).Item("Convertto_caption") & " (" & rws(0).Item("Weightage") & ")", True, rgbColor, False)
                        End If

                    Else
                        dtFinalTotal.Columns.Add("Convert To" & assmntName)
                        dtFinalTotal.Rows(0).Item(colNo) = rws(0).Item("AssessmentName")
                        colNo = colNo + 1
                        If trialCount = 1 Then
                            If colNoProj <> 16 Then
                                If newTabulation = True Then
                                    setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj) & xRow + 1, True, False, 9, True, "Convert To (" & rws(0).Item("Weightage") & ")", True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj + 1) & xRow + 1, True, False, 9, True, "Convert To (" & rws(0).Item("Weightage") & ")", True, rgbColor, False)
                                End If

                            Else
                                setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj) & xRow + 1, True, False, 9, True, "Convert To (" & rws(0).Item("Weightage") & ")", True, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(colNoProj) & xRow + 1, getExcelColumnChar(colNoProj) & xRow + 1, True, False, 9, True, "Convert To (" & rws(0).Item("Weightage") & ")", True, rgbColor, False)
                        End If
                    End If


                    ' Moves the trial caption cursor past the convert column by the same amount as
                    ' the caption above. For an old-tabulation single trial starting at 5, it goes
                    ' 5 to 6 after the trial and 6 to 8 here, matching colNoTri.
                    If trialCount = 1 Then
                        If colNoProj <> 16 Then
                            If newTabulation = True Then
                                colNoProj = colNoProj + 1
                            Else
                                colNoProj = colNoProj + 2
                            End If

                        Else
                            colNoProj = colNoProj + 1
                        End If
                    Else
                        colNoProj = colNoProj + 1
                    End If

                End If

            Next

            Dim colAvgNo As Integer
            Dim avgStartRow As Integer
            Dim avgEndRow As Integer
            Dim colAvgExcel As String
            colAvgExcel = colNoProj
            xRow = xRow + 1
            Dim found As Boolean = False
            Dim subjectAdded As Boolean = False
            Dim assmntCount As Integer = 0
            Dim dtTemp1 As DataTable
            dtTemp1 = New DataTable
            Dim rwsA() As DataRow
            ' Term 2 subjects in the order dtAllSubjects holds them; each becomes one worksheet
            ' row below the header.
            rwsA = dtAllSubjects.Select("TermId=" & mdlStart.gcnstTerm2Id)
            If rwsA.Length > 0 Then
                dtTemp1 = rwsA.CopyToDataTable
            End If
            For j As Integer = 0 To dtTemp1.Rows.Count - 1
                Dim rwsA1() As DataRow
                ' The student's own option row, when present, supplies the displayed subject name
                ' in place of the course subject's default name.
                rwsA1 = dtStudentOptionDetails.Select("CourseSubjectId=" & dtTemp1.Rows(j).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow = xRow + 1
                ' Each subject row restarts at column E and replays dtFinalTotal's columns in the
                ' order used for the header.
                colAvgNo = 5
                trialCount = 0
                found = False
                For dt1 As Integer = 0 To dtFinalTotal.Columns.Count - 1
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "231,227,249"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' The first subject not counted for promotion triggers a one-time
                    ' "Add.Subject" banner row (orange C cell, caption merged D to the last
                    ' column) and pushes that subject down one row. subjectAdded then stays True
                    ' for this and every later subject, switching their values to the "value/ max"
                    ' form.
                    If dtTemp1.Rows(j).Item("ConsiderPromotion") = "N" And subjectAdded = False Then
                        subjectAdded = True
                        shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "231,227,249"
                        setCellValues(shXL, "D" & xRow, maxCol & xRow, True, True, 10, False, "Add.Subject", False, rgbColor, False)
                        xRow = xRow + 1
                    End If
                    If rwsA1.Length > 0 Then
                        ' Rewritten once per layout column, always into the same merged C:D cell.
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, rwsA1(0).Item("SubjectName"), False, rgbColor, False)
                    Else
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtTemp1.Rows(j).Item("SubjectName"), False, rgbColor, False)
                    End If


                    If dtFinalTotal.Rows(0).Item(dtFinalTotal.Columns(dt1).ColumnName) = "T" Then
                        rws = dtTerm2.Select("AdmissionNo=" & admNo & " And TrialName=" & mdlGeneral.strSQL(dtFinalTotal.Columns(dt1).ColumnName) & " And CourseSubjectId=" & dtTemp1.Rows(j).Item("CourseSubjectId"))
                        ' Text format makes Excel keep strings such as "14/ 20" as written instead
                        ' of parsing them.
                        shXL.Range("E" & xRow, maxCol & xRow).Cells.NumberFormat = "@"
                        ' A subject with no setting for this trial gets an empty cell even when a
                        ' mark row exists.
                        If dtFinalSettingDetTerm2.Select("CourseSubjectId=" & dtTemp1.Rows(j).Item("CourseSubjectId") & " And TrialName=" & mdlGeneral.strSQL(dtFinalTotal.Columns(dt1).ColumnName)).Length > 0 Then
                            If rws.Length > 0 Then
                                Dim strMark As String
                                ' Null or empty marks print blank, and the absent value prints as
                                ' stored. Added subjects print "mark/ max". Other subjects print
                                ' the bare mark only when row 1 of the map is 1: under a "(20)"
                                ' caption, 14 prints as "14", while a trial with mixed maxima
                                ' prints "14/ 20".
                                If IsDBNull(rws(0).Item("Mark")) = True Then
                                    strMark = ""
                                ElseIf rws(0).Item("Mark") = "" Then
                                    strMark = ""
                                ElseIf rws(0).Item("Mark") = abValue Then
                                    strMark = rws(0).Item("Mark")
                                Else
                                    If subjectAdded = True Then
                                        strMark = rws(0).Item("Mark") & "/ " & rws(0).Item("MaxMark")
                                    Else
                                        If dtFinalTotal.Rows(1).Item(dtFinalTotal.Columns(dt1).ColumnName) = 1 Then
                                            strMark = rws(0).Item("Mark")
                                        Else
                                            strMark = rws(0).Item("Mark") & "/ " & rws(0).Item("MaxMark")
                                        End If
                                    End If
                                End If
                                setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, False, False, 10, True, strMark, False, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, False, False, 10, True, "", False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, False, False, 10, True, "", False, rgbColor, False)
                        End If
                        ' Counts trials since the last converted-score column, so the convert cell
                        ' can tell whether its assessment had a single trial and needs the same
                        ' widening as its caption.
                        trialCount = trialCount + 1
                        found = False
                    Else

                        Dim assesName As String = dtFinalTotal.Columns(dt1).ColumnName
                        Dim assesKey As String = assesName.Remove(assesName.Length - 1)
                        ' Converted scores are matched on the assessment name stored in row 0 of
                        ' the map, since column names carry the caption and index suffix.
                        rws = dtTerm2.Select("AdmissionNo=" & admNo & " And CourseSubjectId=" & dtTemp1.Rows(j).Item("CourseSubjectId") & " And AssessmentName=" & mdlGeneral.strSQL(dtFinalTotal.Rows(0).Item(dtFinalTotal.Columns(dt1).ColumnName)))

                        shXL.Range("E" & xRow, maxCol & xRow).Cells.NumberFormat = "@"
                        Dim strmarkCaption As String

                        If rws.Length > 0 Then
                            ' Attendance "A" replaces any converted value with the absent marker.
                            ' Otherwise, whether attendance is set or null, the value is blank
                            ' when null or empty, bare for regular subjects and "value/ weightage"
                            ' for added subjects.
                            If IsDBNull(rws(0).Item("Attendance")) = False Then
                                If rws(0).Item("Attendance") = "A" Then
                                    strmarkCaption = abValue
                                Else
                                    If IsDBNull(rws(0).Item("Convertto")) = True Then
                                        strmarkCaption = ""
                                    ElseIf (rws(0).Item("Convertto") = "") Then
                                        strmarkCaption = ""
                                    ElseIf subjectAdded = False Then
                                        strmarkCaption = rws(0).Item("Convertto")
                                    Else
                                        strmarkCaption = rws(0).Item("Convertto") & "/ " & rws(0).Item("Weightage")
                                    End If
                                End If
                            Else
                                If IsDBNull(rws(0).Item("Convertto")) = True Then
                                    strmarkCaption = ""
                                ElseIf (rws(0).Item("Convertto") = "") Then
                                    strmarkCaption = ""
                                ElseIf subjectAdded = False Then
                                    strmarkCaption = rws(0).Item("Convertto")
                                Else
                                    strmarkCaption = rws(0).Item("Convertto") & "/ " & rws(0).Item("Weightage")

                                End If

                            End If
                            ' Same widening test as the header: a single-trial assessment in old
                            ' tabulation merges two cells unless its convert column falls on 16.
                            If trialCount = 1 Then
                                If colAvgNo <> 16 Then
                                    If newTabulation = True Then
                                        setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, True, False, 10, True, strmarkCaption, False, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo + 1) & xRow, True, False, 10, True, strmarkCaption, False, rgbColor, False)
                                    End If

                                Else
                                    setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, True, False, 10, True, strmarkCaption, False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, True, False, 10, True, strmarkCaption, False, rgbColor, False)
                            End If
                        Else
                            If trialCount = 1 Then
                                If colAvgNo <> 16 Then
                                    If newTabulation = True Then
                                        setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, True, False, 10, True, "", False, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo + 1) & xRow, True, False, 10, True, "", False, rgbColor, False)
                                    End If

                                Else
                                    setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, True, False, 10, True, "", False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(colAvgNo) & xRow, getExcelColumnChar(colAvgNo) & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        found = True
                    End If
                    ' A converted-score column moves the cursor past the one or two cells it used
                    ' and resets trialCount for the next assessment; a trial column moves it one
                    ' cell.
                    If found = True Then
                        If trialCount = 1 Then
                            If colAvgNo <> 16 Then
                                If newTabulation = True Then
                                    colAvgNo = colAvgNo + 1
                                Else
                                    colAvgNo = colAvgNo + 2
                                End If

                            Else
                                colAvgNo = colAvgNo + 1

                            End If
                        Else
                            colAvgNo = colAvgNo + 1
                        End If
                        trialCount = 0
                    Else
                        colAvgNo = colAvgNo + 1
                    End If

                Next
            Next


            ' The fill covers E to the last column, from the trial caption row to the last subject
            ' row. It runs after every value is written, so it is the last fill applied to those
            ' cells.
            maxRow = xRow
            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & axColDet, maxCol & maxRow).Interior.Color = RGB(254, 229, 160)
            Else
                shXL.Range("E" & axColDet, maxCol & maxRow).Interior.Color = RGB(255, 255, 255)
            End If


            assSub = xRow
            ' The shared rgbColor field keeps this grey after the method returns.
            rgbColor = "166,166,166"
            ' Border box from the title row down to the last subject row, across columns 3 (C) to
            ' the same 16, 17 or 18 that maxCol names.
            If newTabulation = True Then
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    xlDrawLines(shXL, shaxColDet, assSub, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)

                Else
                    xlDrawLines(shXL, shaxColDet, assSub, 3, 18, 1, True, True, True, True, True, True, True, 2, rgbColor)
                End If

            Else
                xlDrawLines(shXL, shaxColDet, assSub, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)
            End If


        End If
    End Sub
End Class
