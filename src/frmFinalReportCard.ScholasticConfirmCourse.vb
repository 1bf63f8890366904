Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports RALLEREL.mdlCore
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlExcel
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the scholastic block for one student, starting at the current xRow and working down.
    ''' It writes a header row of assessment columns for the selected term, then one row per
    ''' subject, then optional total and max-marks rows, rank, attendance and additional subjects,
    ''' and finally borders and a footer row. xRow is left on the last row written. innerBorderEnd
    ''' is the column letter where row fills and trailing merged blanks stop.
    ''' </summary>
    Private Sub term1_term2_Scholastic_ConfirmCourse(shXL As Microsoft.Office.Interop.Excel.Worksheet, name As String, admNo As String, innerBorderEnd As String)

        ' dv holds the grade rows whose MinPercentage equals the table's minimum. Each totals
        ' block below refills it, and only the GradeId and GradeName of its first row are ever
        ' read.
        Dim dv() As DataRow

        ' Progress moves through 20, 30, 40, 50 and 60 % for the named student as this method
        ' runs.
        pgbTermRC.Value = 20
        lblProgressPercentage.Text = "20 % of " & name
        ' drG1SubjAssess1 is a scratch array reused for every mark lookup in this method: once per
        ' internal assessment, once per terminal assessment, once per subject for the term-level
        ' values, and once per additional assessment. Each lookup overwrites the previous result,
        ' so nothing read from it carries into the next lookup.
        Dim drG1SubjAssess1() As DataRow
        ' drG1SubjAssess2 holds the student's option row for the current subject. It is read again
        ' after the cell loop, when the chart rows fall back to its ShortName, and it is reused
        ' for the additional subjects.
        Dim drG1SubjAssess2() As DataRow
        ' Per-subject overall values: mks is the term mark, mks2 the term percentage,
        ' strAssess1GradeOnly the term grade and strAssess2GradeOnly the promotion grade. They are
        ' cleared before each subject's lookup, so a subject with no term row prints blanks. mks2
        ' is also what both chart tables receive as MarkInPer.
        Dim mks, mks2, strAssess1GradeOnly, strAssess2GradeOnly As String
        mks = ""
        mks2 = ""
        strAssess1GradeOnly = ""
        strAssess2GradeOnly = ""
        ' Running totals for the whole student. They start at zero here and are only added to
        ' inside the subject loop, so they hold the sum over every subject when the total rows are
        ' reached.
        Dim decGrandTotal, decGrandTermPer, decGrandMaxMark As Decimal
        decGrandTotal = 0
        decGrandTermPer = 0
        decGrandMaxMark = 0

        ' Chart lookup results for the current subject in the term 1 and term 2 chart tables. Both
        ' are filled for every subject, whichever term is selected, and only their first row is
        ' read.
        Dim drG1SubjAssessClookup1() As DataRow
        Dim drG1SubjAssessClookup2() As DataRow

        ' strCumSanYou receives the grade for the internal total and strCumSTP the grade for the
        ' terminal total. They are set only inside the totals blocks, so they keep their starting
        ' empty value when those blocks are skipped. strCumPh, strCumActivity and strCumGrade are
        ' per-subject scratch values for the summary cells.
        Dim strCumSanYou, strCumPh, strCumActivity, strCumSTP, strCumGrade As String
        strCumPh = ""
        strCumActivity = ""
        strCumGrade = ""
        ' decGrandTermTotal is the student's internal sum. It takes at most one InternalMark per
        ' subject, and only while the promotion flag reads "Y". It is divided by decTotal for the
        ' internal percentage and added to the terminal sum for the overall total.
        Dim decGrandTermTotal As Decimal
        decGrandTermTotal = 0
        strCumSanYou = ""

        ' decTotal and decTerminalTotal are the maximum internal and terminal marks over all
        ' promotion subjects. decTerminalGrandTermTotal is the terminal sum built in the subject
        ' loop, and decTerminalGrandTotalPer is the terminal percentage derived from it.
        Dim decTotal, decTerminalGrandTermTotal, decTerminalGrandTotalPer, decTerminalTotal As Decimal
        decTotal = 0
        decTerminalGrandTermTotal = 0
        decTerminalGrandTotalPer = 0
        decTerminalTotal = 0
        strCumSTP = ""

        ' intAssessRowStart is the top edge and lastTermRow1 the bottom edge passed to xlDrawLines
        ' when the borders are drawn at the end.
        Dim intAssessRowStart, lastTermRow1, lastTermRow2 As Integer
        ' drTerm1 and drTerm2 stay Nothing when dtAssessments has no rows. That is why the subject
        ' loop tests IsNothing before reading their length.
        Dim drTerm1(), drTerm2() As DataRow
        ' Each column index stays 0 unless its header or cell is placed. The totals and max-marks
        ' rows test them with If intX Then, which in VB is true for any non-zero Integer. So 0
        ' means that column is not on the sheet in the current layout.
        Dim intTotalCol, intPercCol, intTotalGradeCol As Integer
        ' Terminal summary positions. intTerminalTotalCol is set only by the subject rows, not by
        ' the header, so the totals row can write the terminal sum only if at least one subject
        ' row was written.
        Dim intTerminalTotalCol, intTerminalPercCol, intTerminalGradeCol As Integer
        ' Overall positions for mark, percentage and grade. The header sets them, and every
        ' subject row sets the mark and percentage positions again to the same columns. The grade
        ' position is set by the header alone.
        Dim intPromotionTotalCol, intPromotionPerCol, intPromotionGradeCol As Integer
        ' drG1SubjAssess and aDabr hold rows from dtSubjectaAndAssessments for the promotion
        ' check. aDabr is reused later for the lowest-grade lookups in dtStudentMarkDetails.
        Dim drG1SubjAssess(), aDabr() As DataRow
        ' These start as Nothing. In VB, Nothing compared with "Y" is False, so no mark is added
        ' to either sum until some assessment has matched the promotion filter.
        Dim strConsiderPromotionInternal, strConsiderPromotionTerminal As String
        ' intSubAssessCol is a 1-based column number that getExcelColumnChar turns into a letter.
        ' It is the one cursor for the header row, for each subject row and for each additional
        ' row, and each of these restarts it at 5.
        Dim intSubAssessCol As Integer
        ' decTermTotal is the per-subject internal maximum shown in the header caption.
        ' decInternalTotal is the same figure read again in the totals blocks.
        ' decTerminalGrandTermPer is the per-subject terminal maximum.
        Dim decTermTotal, decInternalTotal, decTerminalGrandTermPer As Decimal


        '***********************************
        shXL.Rows(xRow).RowHeight = 2.25
        ' The 2.25-high row above is a spacer; the block itself starts on this row.
        xRow += 1
        ' Everything inside this With block writes the header row, the subject rows and the
        ' totals. The rank, attendance and additional-subject sections after it address shXL
        ' directly.
        With shXL
            ' With fill colours off, the interior of the top row is left as it is rather than
            ' painted.
            If Not chkShowFillColor.Checked Then
                ' An empty rgbColor is passed to setCellValues when fill colours are off.
                rgbColor = ""
            Else
                .Range("C" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(228, 223, 236)
                rgbColor = "228, 223, 236"
            End If


            ' First row of the block. xlDrawLines at the end borders from here down to the last
            ' row written.
            intAssessRowStart = xRow

            ' Column C of the top row gets this fill whether or not chkShowFillColor is ticked.
            shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            '************
            rgbColor = "177,160,199"
            ' The "Part 1-Scholastic" caption sits in D alone. It always uses the fixed colour set
            ' just above, so chkShowFillColor does not change it.
            Call setCellValues(shXL, "D" & xRow, "D" & xRow, True, True, 10, False, "Part 1-Scholastic", False, rgbColor, False)
            ' The "Annual" caption spans E to innerBorderEnd. With fill off it is written on white
            ' rather than with an empty colour.
            If chkShowFillColor.Checked Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255, 255, 255"
            End If
            Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, False, 11, True, "Annual", False, rgbColor, False)
            '*************************************************

            xRow += 1
            '***********************************
            .Range("E" & xRow, "E" & xRow).Cells.WrapText = True
            '************************
            If chkShowFillColor.Checked Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255, 255, 255"
            End If
            ' Height 40 leaves room for the wrapped assessment captions in this header row.
            shXL.Rows(xRow).RowHeight = 40
            ' The "Subject" caption uses C:D, the same two columns that every subject name below
            ' is written into.
            Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "Subject", False, rgbColor, False)


            'int = 5 because from column E
            intSubAssessCol = 5
            ' The assessment area of the header row is painted in both cases. With fill off it is
            ' painted white, which covers any colour already there.
            If chkShowFillColor.Checked Then
                .Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)

            Else
                .Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
            End If


            '0  = Scholastic 
            'Printing internal  assessment
            '*****************************

            If dtAssessments.Rows.Count > 0 Then
                ' Internal assessments ('I') of the selected term. The subject loop walks this
                ' same array, so every subject row places its cells in the same order as these
                ' headers. cboTerm.SelectedValue is concatenated into the filter unquoted, so it
                ' must be a numeric id.
                drTerm1 = dtAssessments.Select("AssessmentType='I' AND TermId=" & cboTerm.SelectedValue)

                ' With no internal assessments none of the internal columns are placed, and
                ' intTotalCol, intPercCol and intTotalGradeCol stay 0.
                If drTerm1.Length > 0 Then

                    Dim decMaxMark As Integer
                    decMaxMark = drTerm1.Length

                    '************************************************
                    'If For Promotion Grade
                    '************************************************
                    If rdbPromotionGrade.Checked Then

                        ' In grade-only mode with promotion grade, every internal assessment takes
                        ' one column except the last, which takes two. The subject rows use the
                        ' same widths.
                        If chkGradeOnly.Checked Then
                            ' Example with three internal assessments: the first two go in E and
                            ' F, the last across G:H, and the cursor ends at 9, so the summary
                            ' columns start at I.
                            For idxAssess As Integer = 0 To drTerm1.Length - 1
                                If idxAssess = drTerm1.Length - 1 Then
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, drTerm1(idxAssess)("AssessmentShort"), True, rgbColor, False)
                                    intSubAssessCol += 2
                                Else
                                    ' A non-last assessment takes a single column and shows only
                                    ' its short name, with no maximum mark.
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, drTerm1(idxAssess)("AssessmentShort"), True, rgbColor, False)
                                    intSubAssessCol += 1
                                End If
                            Next
                        Else
                            'Applies both for MarkOnly And ForMark+Grade
                            For idxAssess As Integer = 0 To drTerm1.Length - 1
                                'if for ForMark+Grade Show Max Marks also
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, drTerm1(idxAssess)("AssessmentShort") & " (" & getTwoDecimals(drTerm1(idxAssess)("MaxMark")) & ")", True, rgbColor, False)
                                ' One column per assessment. The caption is AssessmentShort
                                ' followed by the MaxMark in brackets, passed through
                                ' getTwoDecimals.
                                intSubAssessCol += 1
                            Next
                        End If

                    ElseIf chkGradeOnly.Checked Then
                        ' In grade-only mode without promotion grade, the last internal assessment
                        ' takes three columns and the others one. Column widths apply to the whole
                        ' sheet column, so they also hold for every subject row below.
                        For idxAssess As Integer = 0 To drTerm1.Length - 1
                            ' Example with two internal assessments: the first goes in E with
                            ' width 11, the last across F:H with each width set to 5, and the
                            ' cursor ends at 9.
                            If idxAssess = drTerm1.Length - 1 Then
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, True, 10, True, drTerm1(idxAssess)("AssessmentShort"), True, rgbColor, False)
                                .Columns(intSubAssessCol).columnwidth = 5
                                .Columns(intSubAssessCol + 1).columnwidth = 5
                                .Columns(intSubAssessCol + 2).columnwidth = 5
                                intSubAssessCol += 3
                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, drTerm1(idxAssess)("AssessmentShort"), True, rgbColor, False)
                                .Columns(intSubAssessCol).columnwidth = 11
                                intSubAssessCol += 1
                            End If
                        Next
                    Else
                        ' Mark layout without promotion grade: one column per internal assessment,
                        ' captioned with its maximum mark. No widths are set on this path, so the
                        ' columns keep whatever widths the sheet already has.
                        For idxAssess As Integer = 0 To drTerm1.Length - 1
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, drTerm1(idxAssess)("AssessmentShort") & " (" & getTwoDecimals(drTerm1(idxAssess)("MaxMark")) & ")", True, rgbColor, False)
                            intSubAssessCol += 1
                        Next
                    End If

                    ' decTermTotal is the per-subject internal maximum for the term and feeds the
                    ' "Total (n)" caption. termTotal feeds the "Overall (n)" caption further down.
                    ' Any term other than term 1 takes the term 2 values.
                    If cboTerm.SelectedValue = gcnstTerm1Id Then
                        ' internalTotalTerm1, internalTotalTerm2, term1Total and term2Total are
                        ' only read here, not computed, so their values for the selected term must
                        ' be in place before this method runs.
                        decTermTotal = internalTotalTerm1
                        termTotal = term1Total

                    Else
                        decTermTotal = internalTotalTerm2
                        termTotal = term2Total
                    End If

                    ' Summary columns follow the internal assessments. The positions stored here
                    ' are what the total and max-marks rows use to find their cells.
                    If rdbPromotionGrade.Checked Then
                        ' Only intTotalGradeCol is set on this path, so intTotalCol and intPercCol
                        ' stay 0 in the grade-only promotion layout.
                        If chkGradeOnly.Checked Then
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "Internal Gr.", True, rgbColor, False)
                            intTotalGradeCol = intSubAssessCol
                            intSubAssessCol += 2
                        Else
                            ' "Total (n)" shows decTermTotal, the internal maximum for one subject
                            ' in this term.
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, "Total (" & decTermTotal & ")", True, rgbColor, False)
                            ' Total together with either variant below takes three columns: Total,
                            ' then a two-column %, or a one-column % and a one-column Gr. With
                            ' Total at H the cursor ends at 11 (K) either way, so later headers do
                            ' not move when chkShowMarkOnly changes.
                            intTotalCol = intSubAssessCol

                            intSubAssessCol += 1
                            If chkShowMarkOnly.Checked Then
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "%", True, rgbColor, False)
                                intPercCol = intSubAssessCol
                                intSubAssessCol += 2
                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, "%", True, rgbColor, False)
                                intPercCol = intSubAssessCol
                                intSubAssessCol += 1
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, "Gr.", True, rgbColor, False)
                                intTotalGradeCol = intSubAssessCol
                                intSubAssessCol += 1
                            End If
                        End If

                    Else
                        ' Without promotion grade only a two-column total is shown, whichever way
                        ' chkShowMarkOnly is set. Grade-only shows nothing here.
                        If Not chkGradeOnly.Checked Then
                            If chkShowMarkOnly.Checked Then
                                ' intTotalCol marks the first of the two columns. The totals and
                                ' max-marks rows write across intTotalCol and intTotalCol + 1 to
                                ' match.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "Total (" & decTermTotal & ")", True, rgbColor, False)
                                intTotalCol = intSubAssessCol
                                intSubAssessCol += 2
                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "Total (" & decTermTotal & ")", True, rgbColor, False)
                                intTotalCol = intSubAssessCol
                                intSubAssessCol += 2
                            End If
                        End If
                    End If

                End If

                ' 1 Pah Printing 
                '*********************

                drTerm2 = dtAssessments.Select("AssessmentType='E' AND TermId=" & cboTerm.SelectedValue)
                ' Terminal assessments ('E') of the selected term are placed after the internal
                ' block. The subject rows reuse drTerm2 in the same order.
                If drTerm2.Length > 0 Then
                    Dim decMaxMark As Integer
                    decMaxMark = drTerm2.Length

                    '---------------------------
                    If rdbPromotionGrade.Checked Then
                        If chkGradeOnly.Checked Then
                            ' Same widths as the internal grade-only headers: one column for each
                            ' terminal assessment and two for the last.
                            For idxAssess As Integer = 0 To drTerm2.Length - 1
                                If idxAssess = drTerm2.Length - 1 Then
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, drTerm2(idxAssess)("AssessmentShort"), True, rgbColor, False)
                                    intSubAssessCol += 2
                                Else
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, drTerm2(idxAssess)("AssessmentShort"), True, rgbColor, False)
                                    intSubAssessCol += 1
                                End If
                            Next
                            ' In grade-only promotion mode a two-column "Terminal Gr." follows the
                            ' terminal assessments. The subject rows fill it with TerminalGrade.
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "Terminal Gr.", True, rgbColor, False)
                            ' In this layout intTerminalGradeCol is the only terminal position the
                            ' header sets. intTerminalTotalCol comes from the subject rows.
                            intTerminalGradeCol = intSubAssessCol
                            intSubAssessCol += 2
                        Else
                            For idxAssess As Integer = 0 To drTerm2.Length - 1
                                ' Mark layout: each terminal assessment takes one column,
                                ' captioned with its maximum mark.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, drTerm2(idxAssess)("AssessmentShort") & "  (" & getTwoDecimals(drTerm2(idxAssess)("MaxMark")) & ")", True, rgbColor, False)
                                intSubAssessCol += 1
                            Next
                            ' chkShowMarkOnly decides the layout here: either a two-column %, or a
                            ' one-column % followed by a one-column "Gr.". The subject rows and
                            ' the totals row repeat this choice.
                            If chkShowMarkOnly.Checked Then
                                ' Either branch takes two columns, so for the same assessments the
                                ' overall block starts in the same column whichever way
                                ' chkShowMarkOnly is set.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "%", True, rgbColor, False)
                                intTerminalPercCol = intSubAssessCol
                                intSubAssessCol += 2
                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, "%", True, rgbColor, False)
                                intTerminalPercCol = intSubAssessCol
                                intSubAssessCol += 1
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, "Gr.", True, rgbColor, False)
                                intTerminalGradeCol = intSubAssessCol
                                intSubAssessCol += 1
                            End If

                        End If


                    Else
                        If chkGradeOnly.Checked Then
                            For idxAssess As Integer = 0 To drTerm2.Length - 1
                                If idxAssess = drTerm2.Length - 1 Then
                                    ' In grade-only mode without promotion grade, the last
                                    ' terminal assessment takes four columns with fixed widths
                                    ' (6.14, 6.14, 2.45, 0.49) and the others take two.
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 3) & xRow, True, True, 10, True, drTerm2(idxAssess)("AssessmentShort"), True, rgbColor, False)
                                    .Columns(intSubAssessCol).columnwidth = 6.14
                                    .Columns(intSubAssessCol + 1).columnwidth = 6.14
                                    .Columns(intSubAssessCol + 2).columnwidth = 2.45
                                    .Columns(intSubAssessCol + 3).columnwidth = 0.49
                                    ' Example: two terminal assessments with the cursor at 9 give
                                    ' I:J for the first and K:N for the last, leaving the cursor
                                    ' at 15 (O).
                                    intSubAssessCol += 4
                                Else
                                    ' Non-last terminal assessments take two columns here, and
                                    ' their widths are not changed.
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, drTerm2(idxAssess)("AssessmentShort"), True, rgbColor, False)
                                    intSubAssessCol += 2
                                End If
                            Next
                        Else
                            For idxAssess As Integer = 0 To drTerm2.Length - 1
                                ' Mark layout without promotion grade: each terminal caption spans
                                ' two columns, matching the two-column terminal mark that each
                                ' subject row writes.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, drTerm2(idxAssess)("AssessmentShort") & "  (" & getTwoDecimals(drTerm2(idxAssess)("MaxMark")) & ")", True, rgbColor, False)
                                intSubAssessCol += 2
                            Next

                        End If
                    End If

                End If

                'Printing overall total
                '************
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    termTotal = term1Total
                Else
                    termTotal = term2Total
                End If
                ' The overall headers are placed whenever dtAssessments has rows, even for a term
                ' with neither internal nor terminal assessments. In that case the cursor is still
                ' at E when they are placed.
                If Not rdbPromotionGrade.Checked Then
                    ' Overall columns come after the terminal block. Each subject row fills them
                    ' from TermMark, TermMarkInPer and the term or promotion grade.
                    If chkGradeOnly.Checked Then
                        ' Grade-only overall grade: three columns with widths 7, 6.57 and 5. Only
                        ' intPromotionGradeCol is set on this path.
                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, True, 10, True, "Overall Grade", True, rgbColor, False)
                        intPromotionGradeCol = intSubAssessCol
                        shXL.Columns(intSubAssessCol).columnwidth = 7
                        shXL.Columns(intSubAssessCol + 1).columnwidth = 6.57
                        shXL.Columns(intSubAssessCol + 2).columnwidth = 5
                        intSubAssessCol += 3
                    Else
                        ' termTotal is set for the selected term just before this block.
                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "Overall  (" & termTotal & ")", True, rgbColor, False)
                        ' Mark layout: Overall takes two columns. The % then takes three when
                        ' chkShowMarkOnly is set, or two followed by a one-column Overall Grade,
                        ' so the block is five columns wide either way.
                        intPromotionTotalCol = intSubAssessCol
                        intSubAssessCol += 2
                        '*******************************
                        If chkShowMarkOnly.Checked Then
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, True, 10, True, "%", True, rgbColor, False)
                            intPromotionPerCol = intSubAssessCol
                            intSubAssessCol += 3
                        Else
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "%", True, rgbColor, False)
                            intPromotionPerCol = intSubAssessCol
                            intSubAssessCol += 2
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, "Overall Grade", True, rgbColor, False)
                            ' The cursor is not moved past Overall Grade, which is the last header
                            ' cell in the row.
                            intPromotionGradeCol = intSubAssessCol
                        End If
                    End If
                ElseIf chkGradeOnly.Checked Then
                    ' Promotion grade-only layout: a two-column Overall Grade and nothing else.
                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "Overall Grade", True, rgbColor, False)
                    intPromotionGradeCol = intSubAssessCol
                    intSubAssessCol += 2
                Else
                    ' Promotion mark layout: Overall takes one column of width 6.29. It is
                    ' followed either by a two-column %, or by a one-column % and a one-column
                    ' Overall Grade.
                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, True, True, 10, True, "Overall  (" & termTotal & ")", True, rgbColor, False)
                    intPromotionTotalCol = intSubAssessCol
                    shXL.Columns(intSubAssessCol).columnwidth = 6.29
                    intSubAssessCol += 1
                    If chkShowMarkOnly.Checked Then
                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, True, 10, True, "%", True, rgbColor, False)
                        intPromotionPerCol = intSubAssessCol
                        intSubAssessCol += 2
                    Else
                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, "%", True, rgbColor, False)
                        intPromotionPerCol = intSubAssessCol
                        intSubAssessCol += 1
                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, True, 10, True, "Overall Grade", True, rgbColor, False)
                        intPromotionGradeCol = intSubAssessCol
                    End If
                End If
            End If
            '****************************************
            pgbTermRC.Value = 30
            lblProgressPercentage.Text = "30 % of " & name
            ' One row per subject in dtSubjects. Every row restarts at column E and moves
            ' intSubAssessCol by the same widths the header row used. Header and data columns line
            ' up only while both sides step the same way, so a width changed in one place must be
            ' changed in the other.
            For intSub As Integer = 0 To dtSubjects.Rows.Count - 1
                ' dtGrade is reloaded for each subject. It is used below to turn AssessmentGradeId
                ' into a grade name.
                dtGrade = getGrade()


                ' If the student has an option row for this subject, it supplies the printed name
                ' and the ids for the chart lookups. Without one, the name comes from dtSubjects
                ' and chart rows are matched by SubjectName instead.
                drG1SubjAssess2 = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(intSub)("CourseSubjectId") & " AND AdmissionNo=" & admNo)


                ' Each subject writes its own row, so after the loop xRow sits on the last
                ' subject's row.
                xRow += 1
                ' rgbColor here colours the subject name cell in C:D.
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "231,227,249"
                End If

                ' This fill always stops at column P, not at innerBorderEnd.
                If chkShowFillColor.Checked Then
                    .Range("E" & xRow, "P" & xRow).Interior.Color = RGB(224, 228, 170)
                End If
                '***************************************
                If drG1SubjAssess2.Length > 0 Then
                    ' Option rows are filtered by CourseSubjectId and AdmissionNo, and only the
                    ' first match supplies the name and the ids.
                    Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, drG1SubjAssess2(0)("SubjectName"), False, rgbColor, False)

                    ' Chart figures for this subject in each term, matched by CourseSubjectId and
                    ' SubjectId. An empty result leaves MaxPer and AvgPer blank further down.
                    drG1SubjAssessClookup1 = dtGraphValuesTerm1.Select("CourseSubjectId=" & strSQL(drG1SubjAssess2(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drG1SubjAssess2(0)("SubjectId")))
                    ' The ids from the option row go through strSQL before they are joined into
                    ' the chart filters.
                    drG1SubjAssessClookup2 = dtGraphValuesTerm2.Select("CourseSubjectId=" & strSQL(drG1SubjAssess2(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drG1SubjAssess2(0)("SubjectId")))

                Else
                    ' Without an option row, chart rows are found by SubjectName alone. Chart
                    ' figures appear only if the chart table holds that same name.
                    Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, dtSubjects.Rows(intSub)("SubjectName"), False, rgbColor, False)
                    drG1SubjAssessClookup1 = dtGraphValuesTerm1.Select("SubjectName=" & strSQL(dtSubjects.Rows(intSub)("SubjectName")))
                    drG1SubjAssessClookup2 = dtGraphValuesTerm2.Select("SubjectName=" & strSQL(dtSubjects.Rows(intSub)("SubjectName")))
                End If


                ' Back to column E (5) for this subject's cells, as in the header row.
                intSubAssessCol = 5

                strCumPh = ""
                'Printing InternAL  Assess Marks
                If Not IsNothing(drTerm1) AndAlso drTerm1.Length > 0 Then

                    ' Internal cells use this colour, or none when fill is off.
                    If Not chkShowFillColor.Checked Then
                        rgbColor = ""
                    Else
                        rgbColor = "224,228,170"
                    End If
                    ' strCumPh holds the internal mark, strCumActivity its percentage and
                    ' strCumGrade the internal grade. They are cleared for each subject, so a
                    ' subject with no mark row prints blanks rather than the previous subject's
                    ' values.
                    strCumPh = ""
                    strCumActivity = ""
                    strCumGrade = ""

                    ' drTerm1 is walked in the same order as the header, so the i-th cell sits
                    ' under the i-th internal caption.
                    For i As Integer = 0 To drTerm1.Length - 1


                        ' The filter already requires ConsiderPromotion='Y', so a match can only
                        ' set strConsiderPromotionInternal to "Y". It is not cleared when nothing
                        ' matches, so it keeps the value from an earlier assessment or subject.
                        drG1SubjAssess = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjects.Rows(intSub)("SubjectId") & " And " &
                                                                "AssessmentId=" & drTerm1(i)("AssessmentId") & " And " &
                                                                " ConsiderPromotion='Y'")
                        If drG1SubjAssess.Length > 0 Then
                            strConsiderPromotionInternal = drG1SubjAssess(0)("ConsiderPromotion")
                        End If
                        ' This is the student's mark row for this assessment, subject and term.
                        ' Only rows with ConsiderPromotion='Y' are read, so non-promotion marks
                        ' never reach the internal block.
                        drG1SubjAssess1 = dtStudentMarkDetails.Select("AssessmentId=" & drTerm1(i)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(intSub)("SubjectId") _
                              & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)

                        ' When a mark row exists for this assessment, its contents decide the
                        ' cell. Without one, the Else branch further down writes a blank of the
                        ' same width.
                        If drG1SubjAssess1.Length > 0 Then

                            ' InternalMark, InternalMarkInPer and InternalGrade are read only from
                            ' the first assessment row found for the subject, not again. So if the
                            ' rows for three assessments each carry InternalMark 17,
                            ' decGrandTermTotal grows by 17, not 51. If that first InternalMark is
                            ' null, strCumPh stays empty and the next assessment row is read in
                            ' its place.
                            If strCumPh = "" Then
                                ' The mark counts toward the internal sum only while the promotion
                                ' flag is "Y". The values printed below are taken either way.
                                If strConsiderPromotionInternal = "Y" Then
                                    ' A null mark adds nothing, but the subject still counts in
                                    ' the maximum, because decTotal is built from
                                    ' promotionalSubjectCount and not from the marks found.
                                    If IsDBNull(drG1SubjAssess1(0)("InternalMark")) Then
                                        decGrandTermTotal += 0
                                    Else
                                        ' Val reads the leading number in the value's text. For
                                        ' example "17.5" adds 17.5, and text with no leading
                                        ' digits adds 0.
                                        decGrandTermTotal += Val(drG1SubjAssess1(0)("InternalMark"))
                                    End If
                                End If
                                If IsDBNull(drG1SubjAssess1(0)("InternalMark")) Then
                                    strCumPh = ""
                                Else
                                    ' getOriginalVal gives the text shown later in the internal
                                    ' Total cell.
                                    strCumPh = getOriginalVal(drG1SubjAssess1(0)("InternalMark"))
                                End If
                                If IsDBNull(drG1SubjAssess1(0)("InternalMarkInPer")) Then
                                    strCumActivity = ""
                                Else
                                    ' The internal percentage goes through ourRound before it is
                                    ' shown in the % cell.
                                    strCumActivity = ourRound(drG1SubjAssess1(0)("InternalMarkInPer"))
                                End If
                                If IsDBNull(drG1SubjAssess1(0)("InternalGrade")) Then
                                    strCumGrade = ""
                                Else
                                    ' InternalGrade is shown later in the Gr. or Internal Gr.
                                    ' column.
                                    strCumGrade = drG1SubjAssess1(0)("InternalGrade")


                                End If
                            End If

                            ' Per-assessment cell. It shows the grade name in grade-only mode and
                            ' the raw Mark otherwise. Attendance "A" prints abValue instead, and a
                            ' null Mark with no attendance prints a blank.
                            If rdbPromotionGrade.Checked Then
                                ' Grade-only promotion layout: the cell shows a grade name, two
                                ' columns wide for the last assessment and one for the others.
                                If chkGradeOnly.Checked Then
                                    If i = drTerm1.Length - 1 Then

                                        If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                            ' Mark only decides whether anything is printed. The
                                            ' grade shown comes from AssessmentGradeId, not from
                                            ' the value of the mark.
                                            If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                ' AssessmentGradeId must be present in dtGrade. When
                                                ' it is not, Select returns an empty array and
                                                ' taking element 0 throws IndexOutOfRangeException.
                                                ' A null AssessmentGradeId fails the conversion to
                                                ' Integer instead.
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                ' GradeId is the filter column in dtGrade, and
                                                ' GradeName is the text printed.
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                            End If
                                        Else
                                            ' Any attendance value other than "A" is treated as
                                            ' present and shows the grade.
                                            If drG1SubjAssess1(0)("Attendance") = "A" Then
                                                ' abValue is printed for an absent student in place
                                                ' of a grade.
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                            End If
                                        End If

                                        '************************************
                                        intSubAssessCol += 2
                                    Else
                                        ' Non-last assessments follow the same choices as above,
                                        ' one column wide.
                                        If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                            '*********************
                                            If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                            End If
                                        Else
                                            If drG1SubjAssess1(0)("Attendance") = "A" Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                            End If
                                        End If
                                        ' One column is used, matching the one-column header.
                                        intSubAssessCol += 1
                                    End If

                                Else

                                    ' Mark layout with promotion grade: the cell shows the raw
                                    ' Mark through getOriginalVal, one column for each assessment.
                                    If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                        If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, getOriginalVal(drG1SubjAssess1(0)("Mark")), True, rgbColor, False)
                                        End If

                                    Else
                                        If drG1SubjAssess1(0)("Attendance") = "A" Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, getOriginalVal(drG1SubjAssess1(0)("Mark")), True, rgbColor, False)
                                        End If
                                    End If
                                    intSubAssessCol += 1
                                End If

                            Else
                                ' Grade-only without promotion grade: grade names, three columns
                                ' wide for the last internal assessment and one for the others.
                                If chkGradeOnly.Checked Then
                                    ' Without promotion grade the last internal assessment takes
                                    ' three columns here, as its header does.
                                    If i = drTerm1.Length - 1 Then

                                        If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                            If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                            End If
                                        Else
                                            If drG1SubjAssess1(0)("Attendance") = "A" Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                            End If


                                        End If
                                        ' Three columns are used, matching the three-column
                                        ' header.
                                        intSubAssessCol += 3
                                    Else
                                        If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                            If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                            End If
                                        Else
                                            If drG1SubjAssess1(0)("Attendance") = "A" Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                            End If


                                        End If
                                        intSubAssessCol += 1
                                    End If
                                Else
                                    ' Mark layout without promotion grade: one raw mark per
                                    ' column, as in the one-column headers.
                                    If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                        If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, getOriginalVal(drG1SubjAssess1(0)("Mark")), True, rgbColor, False)
                                        End If
                                    Else
                                        If drG1SubjAssess1(0)("Attendance") = "A" Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, getOriginalVal(drG1SubjAssess1(0)("Mark")), True, rgbColor, False)
                                        End If
                                    End If
                                    intSubAssessCol += 1

                                End If
                            End If
                        Else
                            ' With no mark row for this assessment, a blank is written so later
                            ' columns stay in step. In grade-only mode the blank for the last
                            ' internal assessment is widened: two columns with promotion grade,
                            ' three without, matching the widened last-assessment header.
                            If chkGradeOnly.Checked Then
                                If i = drTerm1.Length - 1 Then
                                    If rdbPromotionGrade.Checked Then
                                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        intSubAssessCol += 2
                                    Else
                                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        intSubAssessCol += 3
                                    End If
                                Else
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    intSubAssessCol += 1
                                End If
                            Else
                                ' Outside grade-only mode every blank is one column wide, whether
                                ' or not the cursor is at column 8.
                                If intSubAssessCol = 8 Then
                                    If rdbPromotionGrade.Checked Then
                                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        intSubAssessCol += 1
                                    Else
                                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        intSubAssessCol += 1
                                    End If
                                Else
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    intSubAssessCol += 1
                                End If
                            End If

                        End If

                    Next
                    ' Internal summary cells for the subject, written in the columns the header
                    ' reserved. intTotalCol, intPercCol and intTotalGradeCol are set again here to
                    ' the same positions as in the header row.
                    If rdbPromotionGrade.Checked Then
                        ' The summary cell widths match the header: a two-column internal grade in
                        ' grade-only mode, otherwise Total followed by a two-column %, or by a
                        ' one-column % and a one-column Gr.
                        If chkGradeOnly.Checked Then
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strCumGrade, True, rgbColor, False)
                            intTotalGradeCol = intSubAssessCol
                            intSubAssessCol += 2
                        Else
                            ' strCumPh here is the InternalMark text from the first mark row read.
                            ' It is not a sum of the assessment cells written to its left.
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strCumPh, True, rgbColor, False)
                            intTotalCol = intSubAssessCol

                            intSubAssessCol += 1
                            If chkShowMarkOnly.Checked Then
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strCumActivity, True, rgbColor, False)
                                intPercCol = intSubAssessCol
                                intSubAssessCol += 2
                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strCumActivity, True, rgbColor, False)
                                intPercCol = intSubAssessCol

                                intSubAssessCol += 1
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strCumGrade, True, rgbColor, False)
                                intTotalGradeCol = intSubAssessCol

                                intSubAssessCol += 1
                            End If
                        End If

                    Else
                        ' Without promotion grade only the internal mark is shown, over two
                        ' columns. Grade-only prints nothing here, matching the header.
                        If Not chkGradeOnly.Checked Then
                            ' intTotalCol again marks the first of the two columns.
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strCumPh, True, rgbColor, False)
                            intTotalCol = intSubAssessCol
                            intSubAssessCol += 2
                        End If
                    End If
                End If

                'Printing terminal assess marks
                If Not IsNothing(drTerm2) AndAlso drTerm2.Length > 0 Then
                    ' Terminal cells use their own colour, or none with fill off.
                    If Not chkShowFillColor.Checked Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,242,204"
                    End If

                    ' strCumPh is reused for the terminal grade; the internal summary using it has
                    ' already been written.
                    strCumPh = ""
                    ' drTerm2 is walked in header order, so each cell lands under its caption.
                    For i As Integer = 0 To drTerm2.Length - 1
                        ' As with internal assessments, a match can only set
                        ' strConsiderPromotionTerminal to "Y", and it is not cleared when nothing
                        ' matches.
                        aDabr = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjects.Rows(intSub)("SubjectId") & " And " &
                                                                "AssessmentId=" & drTerm2(i)("AssessmentId") & " And ConsiderPromotion='Y'")
                        If aDabr.Length > 0 Then
                            strConsiderPromotionTerminal = aDabr(0)("ConsiderPromotion")
                        End If
                        ' Same filter shape as the internal lookup: assessment, subject, student,
                        ' promotion flag and selected term.
                        drG1SubjAssess1 = dtStudentMarkDetails.Select("AssessmentId=" & drTerm2(i)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(intSub)("SubjectId") _
                              & " AND AdmissionNo=" & admNo & " And ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                        If drG1SubjAssess1.Length > 0 Then

                            ' Only the first terminal row found adds TerminalMark to
                            ' decTerminalGrandTermTotal and sets the terminal grade. A null
                            ' TerminalGrade leaves strCumPh empty, so the next row is read again.
                            If strCumPh = "" Then
                                ' As with internal marks, the terminal mark is summed only while
                                ' the flag reads "Y".
                                If strConsiderPromotionTerminal = "Y" Then
                                    If IsDBNull(drG1SubjAssess1(0)("TerminalMark")) Then
                                        decTerminalGrandTermTotal += 0
                                    Else
                                        ' Val reads the leading number in the text, so a value
                                        ' with no leading digits adds 0.
                                        decTerminalGrandTermTotal += Val(drG1SubjAssess1(0)("TerminalMark"))
                                    End If
                                End If
                                If IsDBNull(drG1SubjAssess1(0)("TerminalGrade")) Then
                                    strCumPh = ""
                                Else
                                    ' strCumPh now carries the TerminalGrade. It is printed after
                                    ' the loop in the terminal grade column.
                                    strCumPh = drG1SubjAssess1(0)("TerminalGrade")
                                End If
                            End If


                            If rdbPromotionGrade.Checked Then
                                If chkGradeOnly.Checked Then
                                    ' Grade-only promotion layout: the last terminal assessment is
                                    ' two columns wide and the others one.
                                    If i = drTerm2.Length - 1 Then

                                        If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                            If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                                ' intTerminalTotalCol ends up on the last terminal
                                                ' assessment placed. The totals and max-marks rows
                                                ' write the terminal sum in that column.
                                                intTerminalTotalCol = intSubAssessCol
                                                ' intTerminalTotalCol is recorded before the cursor
                                                ' moves, so it points at the cell just written.
                                                intSubAssessCol += 2
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol
                                                intSubAssessCol += 2
                                            End If
                                        Else
                                            If drG1SubjAssess1(0)("Attendance") = "A" Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol
                                                intSubAssessCol += 2
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol
                                                intSubAssessCol += 2
                                            End If
                                        End If
                                    Else
                                        ' Non-last terminal assessments take one column each.
                                        If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                            If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                intSubAssessCol += 1
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol
                                                intSubAssessCol += 1
                                            End If
                                        Else
                                            If drG1SubjAssess1(0)("Attendance") = "A" Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                intSubAssessCol += 1
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                intSubAssessCol += 1
                                            End If
                                        End If

                                    End If

                                Else
                                    ' In promotion mode with marks, the mark goes in the current
                                    ' column. After the last terminal assessment, TerminalMarkInper
                                    ' goes in the column after it. That percentage cell is two
                                    ' columns wide when chkShowMarkOnly is set.
                                    ' intTerminalPercCol is kept for the totals row.
                                    If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                        ' A null Mark still reserves the percentage cell after the
                                        ' last assessment, and that cell is written blank.
                                        If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                            intTerminalTotalCol = intSubAssessCol
                                            ' Example: with the last terminal mark at L,
                                            ' chkShowMarkOnly puts the percentage across M:N and
                                            ' moves the cursor to O. Otherwise the percentage goes
                                            ' in M, the cursor moves to N, and the terminal grade
                                            ' is written there after the loop.
                                            If i < drTerm2.Length - 1 Then
                                                intSubAssessCol += 1
                                            ElseIf chkShowMarkOnly.Checked Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol + 1) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                                intTerminalPercCol = intSubAssessCol + 1
                                                intSubAssessCol += 3
                                            Else
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol + 1) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                                intTerminalPercCol = intSubAssessCol + 1
                                                intSubAssessCol += 2
                                            End If
                                        Else
                                            ' The mark cell shows the raw Mark. The percentage
                                            ' after the last assessment comes from
                                            ' TerminalMarkInper through ourRound.
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, getOriginalVal(drG1SubjAssess1(0)("Mark")), True, rgbColor, False)
                                            intTerminalTotalCol = intSubAssessCol
                                            If i < drTerm2.Length - 1 Then
                                                intSubAssessCol += 1
                                            ElseIf chkShowMarkOnly.Checked Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol + 1) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, ourRound(drG1SubjAssess1(0)("TerminalMarkInper")), True, rgbColor, False)
                                                intTerminalPercCol = intSubAssessCol + 1
                                                intSubAssessCol += 3
                                            Else
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol + 1) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, False, False, 10, True, ourRound(drG1SubjAssess1(0)("TerminalMarkInper")), True, rgbColor, False)
                                                intTerminalPercCol = intSubAssessCol + 1
                                                intSubAssessCol += 2
                                            End If
                                        End If
                                    Else
                                        ' An absent student gets abValue in the mark cell and,
                                        ' after the last assessment, in the percentage cell as
                                        ' well.
                                        If drG1SubjAssess1(0)("Attendance") = "A" Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                            intTerminalTotalCol = intSubAssessCol
                                            If i < drTerm2.Length - 1 Then
                                                intSubAssessCol += 1
                                            ElseIf chkShowMarkOnly.Checked Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol + 1) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                                intTerminalPercCol = intSubAssessCol + 1
                                                intSubAssessCol += 3
                                            Else
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol + 1) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                                intTerminalPercCol = intSubAssessCol + 1
                                                intSubAssessCol += 2
                                            End If
                                        Else
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, getOriginalVal(drG1SubjAssess1(0)("Mark")), True, rgbColor, False)
                                            intTerminalTotalCol = intSubAssessCol
                                            If i < drTerm2.Length - 1 Then
                                                intSubAssessCol += 1
                                            ElseIf chkShowMarkOnly.Checked Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol + 1) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, ourRound(drG1SubjAssess1(0)("TerminalMarkInper")), True, rgbColor, False)
                                                intTerminalPercCol = intSubAssessCol + 1
                                                intSubAssessCol += 3
                                            Else
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol + 1) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, False, False, 10, True, ourRound(drG1SubjAssess1(0)("TerminalMarkInper")), True, rgbColor, False)
                                                intTerminalPercCol = intSubAssessCol + 1
                                                intSubAssessCol += 2
                                            End If
                                        End If
                                    End If
                                End If
                            Else

                                If chkGradeOnly.Checked Then
                                    ' The last terminal assessment takes four columns and the
                                    ' others two, as in the header.
                                    If i = drTerm2.Length - 1 Then
                                        If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                            If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 3) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                ' The cursor skips all four columns of the last
                                                ' terminal header.
                                                intSubAssessCol += 4
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 3) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol
                                                intSubAssessCol += 4
                                            End If
                                        Else
                                            If drG1SubjAssess1(0)("Attendance") = "A" Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 3) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol


                                                intSubAssessCol += 4
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 3) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                intSubAssessCol += 4
                                            End If
                                        End If

                                    Else

                                        ' Other terminal assessments take two columns in this
                                        ' layout.
                                        If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                            If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                intSubAssessCol += 2
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                intSubAssessCol += 2
                                            End If
                                        Else
                                            If drG1SubjAssess1(0)("Attendance") = "A" Then
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                intSubAssessCol += 2
                                            Else
                                                Dim strGrade As String
                                                Dim idxRow As Integer
                                                strGrade = ""
                                                idxRow = drG1SubjAssess1(0)("AssessmentGradeId")
                                                strGrade = dtGrade.Select("GradeId=" & idxRow)(0)("GradeName")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strGrade, True, rgbColor, False)
                                                intTerminalTotalCol = intSubAssessCol

                                                intSubAssessCol += 2
                                            End If
                                        End If
                                    End If

                                Else
                                    ' Without promotion grade and outside grade-only, each
                                    ' terminal mark takes two columns, as each terminal header
                                    ' does.
                                    If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                        If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, getOriginalVal(drG1SubjAssess1(0)("Mark")), True, rgbColor, False)
                                        End If
                                    Else
                                        If drG1SubjAssess1(0)("Attendance") = "A" Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, getOriginalVal(drG1SubjAssess1(0)("Mark")), True, rgbColor, False)
                                        End If
                                    End If
                                    intTerminalTotalCol = intSubAssessCol
                                    intSubAssessCol += 2
                                End If
                            End If


                        Else
                            ' With no terminal mark row, blanks are written to keep the columns in
                            ' step. In grade-only mode a blank takes the width of its header: the
                            ' last terminal assessment takes two columns with promotion grade and
                            ' four without, and any other takes one or two.
                            If chkGradeOnly.Checked Then
                                If rdbPromotionGrade.Checked AndAlso i = drTerm2.Length - 1 Then
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    intTerminalTotalCol = intSubAssessCol
                                    intSubAssessCol += 2

                                ElseIf rdbPromotionGrade.Checked Then
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    intTerminalTotalCol = intSubAssessCol
                                    intSubAssessCol += 1

                                ElseIf i = drTerm2.Length - 1 Then
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 3) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    intTerminalTotalCol = intSubAssessCol
                                    intSubAssessCol += 4

                                Else
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    intTerminalTotalCol = intSubAssessCol
                                    intSubAssessCol += 2

                                End If

                            ElseIf rdbPromotionGrade.Checked Then
                                ' Promotion mark layout: the blank mark cell is one column wide.
                                ' After the last assessment a blank percentage follows.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                intTerminalTotalCol = intSubAssessCol
                                intSubAssessCol += 1

                                If i < drTerm2.Length - 1 Then
                                    ' The percentage follows the last terminal assessment only.
                                ElseIf chkShowMarkOnly.Checked Then
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    ' The cursor has already moved past the mark cell, so the
                                    ' percentage column is the cursor itself. This is the same
                                    ' column the filled path records as intSubAssessCol + 1.
                                    intTerminalPercCol = intSubAssessCol
                                    intSubAssessCol += 2
                                Else
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    intTerminalPercCol = intSubAssessCol
                                    intSubAssessCol += 1
                                End If
                            Else
                                ' Mark layout without promotion grade: a two-column blank, as wide
                                ' as the terminal header.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                intTerminalTotalCol = intSubAssessCol
                                intSubAssessCol += 2
                            End If

                        End If

                    Next
                    ' Terminal grade for the subject. In promotion mode with marks it is printed
                    ' only when chkShowMarkOnly is off, matching the header's "Gr." column.
                    If rdbPromotionGrade.Checked Then
                        If chkGradeOnly.Checked Then
                            ' Grade-only promotion layout: the two-column terminal grade sits
                            ' under "Terminal Gr.".
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strCumPh, True, rgbColor, False)
                            intTerminalGradeCol = intSubAssessCol
                            intSubAssessCol += 2
                        Else
                            If Not chkShowMarkOnly.Checked Then
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strCumPh, True, rgbColor, False)
                                intTerminalGradeCol = intSubAssessCol
                                intSubAssessCol += 1
                            End If
                        End If


                    End If

                End If

                'Printing Cumu Total
                '********************************************
                mks = ""
                mks2 = ""
                strAssess1GradeOnly = ""
                strAssess2GradeOnly = ""
                ' Term-level values come from the first mark row for this subject and term,
                ' whatever its assessment or ConsiderPromotion. With no row, the overall cells
                ' print blank.
                drG1SubjAssess1 = dtStudentMarkDetails.Select("SubjectId=" & dtSubjects.Rows(intSub)("SubjectId") & " AND AdmissionNo=" & admNo _
                              & " AND TermId=" & cboTerm.SelectedValue)
                ' The first row found supplies all four overall values.
                If drG1SubjAssess1.Length > 0 Then
                    If IsDBNull(drG1SubjAssess1(0)("TermMark")) Then
                        mks = ""
                    Else
                        mks = getOriginalVal(drG1SubjAssess1(0)("TermMark"))
                    End If

                    If IsDBNull(drG1SubjAssess1(0)("TermMarkInPer")) Then
                        mks2 = ""
                    Else
                        ' TermMarkInPer goes through ourRound. The same text also feeds both chart
                        ' rows below.
                        mks2 = ourRound(drG1SubjAssess1(0)("TermMarkInPer"))
                    End If
                    If IsDBNull(drG1SubjAssess1(0)("TermGrade")) Then
                        strAssess1GradeOnly = ""
                    Else
                        strAssess1GradeOnly = drG1SubjAssess1(0)("TermGrade")
                    End If
                    ' PromotionGrade is shown in promotion mode and TermGrade otherwise.
                    If IsDBNull(drG1SubjAssess1(0)("PromotionGrade")) Then
                        strAssess2GradeOnly = ""
                    Else
                        strAssess2GradeOnly = drG1SubjAssess1(0)("PromotionGrade")
                    End If
                    ' ***************************************
                End If
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    ' Overall cells use this colour, or none with fill off.
                    rgbColor = "226,239,218"
                End If

                ' Overall cells go in the columns reserved by the header's overall block.
                ' intPromotionTotalCol and intPromotionPerCol are set again here.
                If rdbPromotionGrade.Checked Then
                    If chkGradeOnly.Checked Then
                        ' rdbPromotionGrade is checked on this path, so the PromotionGrade text is
                        ' the one printed, across two columns.
                        If rdbPromotionGrade.Checked Then

                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strAssess2GradeOnly, True, rgbColor, False)
                        Else
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, strAssess1GradeOnly, True, rgbColor, False)

                        End If
                    Else
                        ' Promotion mark layout: the term mark goes in one column under Overall.
                        ' It is followed by the percentage and, when chkShowMarkOnly is off, by
                        ' the grade.
                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, mks, True, rgbColor, False)
                        intPromotionTotalCol = intSubAssessCol

                        intSubAssessCol += 1
                        If chkShowMarkOnly.Checked Then
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, mks2, True, rgbColor, False)
                            intPromotionPerCol = intSubAssessCol
                            intSubAssessCol += 2
                        Else
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, mks2, True, rgbColor, False)
                            intPromotionPerCol = intSubAssessCol

                            intSubAssessCol += 1
                            If rdbPromotionGrade.Checked Then
                                ' PromotionGrade fills the one-column Overall Grade cell here.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strAssess2GradeOnly, True, rgbColor, False)
                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strAssess1GradeOnly, True, rgbColor, False)
                            End If
                        End If
                    End If

                Else

                    If Not chkGradeOnly.Checked Then
                        ' Without promotion grade, overall mark and percentage each take two
                        ' columns, or the percentage takes three when chkShowMarkOnly is set, as
                        ' in the header.
                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, mks, True, rgbColor, False)

                        ' intPromotionTotalCol marks the first of the two columns, matching the
                        ' header's Overall.
                        intPromotionTotalCol = intSubAssessCol
                        intSubAssessCol += 2
                        If chkShowMarkOnly.Checked Then
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, mks2, True, rgbColor, False)
                            intPromotionPerCol = intSubAssessCol
                            intSubAssessCol += 3
                        Else
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, mks2, True, rgbColor, False)
                            intPromotionPerCol = intSubAssessCol
                            intSubAssessCol += 2
                            If rdbPromotionGrade.Checked Then
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strAssess2GradeOnly, True, rgbColor, False)
                            Else
                                ' rdbPromotionGrade is not checked on this path, so TermGrade is
                                ' printed.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol) & xRow, False, False, 10, True, strAssess1GradeOnly, True, rgbColor, False)
                            End If

                        End If
                    Else

                        ' Grade-only gets a three-column overall grade, written only when
                        ' chkShowMarkOnly is off.
                        If Not chkShowMarkOnly.Checked Then
                            If rdbPromotionGrade.Checked Then
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, strAssess2GradeOnly, True, rgbColor, False)

                            Else
                                ' TermGrade is printed on this path, since rdbPromotionGrade is
                                ' not checked.
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 2) & xRow, True, False, 10, True, strAssess1GradeOnly, True, rgbColor, False)

                            End If

                        End If
                    End If
                End If
                ' Set once per subject, so it stays at 40 for the rest of the loop.
                pgbTermRC.Value = 40

                lblProgressPercentage.Text = "40  % of " & name

                ' Each subject gets one chart row in dtGraphTerm1 and one in dtGraphTerm2.
                ' dtGraphTerm2 is addressed with lstRow from dtGraphTerm1, so it points at the new
                ' row only while both tables held the same number of rows before this call.
                dtGraphTerm1.Rows.Add()
                dtGraphTerm2.Rows.Add()
                Dim lstRow As Integer = dtGraphTerm1.Rows.Count - 1
                Dim lstRow1 As Integer = dtGraphTerm2.Rows.Count - 1

                ' With no chart figures, the short name falls back to the option row and then to
                ' dtSubjects. MaxPer and AvgPer are set to empty strings.
                If drG1SubjAssessClookup1.Length > 0 Then
                    ' The chart label is the short name, not the full subject name printed in the
                    ' row.
                    dtGraphTerm1.Rows(lstRow)("SubjectName") = drG1SubjAssessClookup1(0)("ShortName")

                    '***********************************
                    dtGraphTerm1.Rows(lstRow)("MaxPer") = drG1SubjAssessClookup1(0)("MaxMark")
                    ' MaxMark and AvgMark from the chart lookup become the row's MaxPer and
                    ' AvgPer.
                    dtGraphTerm1.Rows(lstRow)("AvgPer") = drG1SubjAssessClookup1(0)("AvgMark")
                Else
                    ' Fallback order for the label: the option row first, then dtSubjects.
                    If drG1SubjAssess2.Length > 0 Then
                        dtGraphTerm1.Rows(lstRow)("SubjectName") = drG1SubjAssess2(0)("ShortName")
                    Else
                        dtGraphTerm1.Rows(lstRow)("SubjectName") = dtSubjects.Rows(intSub)("ShortName")
                    End If

                    dtGraphTerm1.Rows(lstRow)("MaxPer") = ""
                    dtGraphTerm1.Rows(lstRow)("AvgPer") = ""
                End If

                ''******
                dtGraphTerm1.Rows(lstRow)("MarkInPer") = mks2

                ' The term 2 chart row is filled the same way from its own lookup. Both chart rows
                ' get the selected term's percentage as MarkInPer, because mks2 is read only for
                ' that term.
                If drG1SubjAssessClookup2.Length > 0 Then
                    dtGraphTerm2.Rows(lstRow)("SubjectName") = drG1SubjAssessClookup2(0)("ShortName")

                    '***********************************
                    dtGraphTerm2.Rows(lstRow)("MaxPer") = drG1SubjAssessClookup2(0)("MaxMark")
                    dtGraphTerm2.Rows(lstRow)("AvgPer") = drG1SubjAssessClookup2(0)("AvgMark")
                Else
                    If drG1SubjAssess2.Length > 0 Then
                        dtGraphTerm2.Rows(lstRow)("SubjectName") = drG1SubjAssess2(0)("ShortName")
                    Else
                        dtGraphTerm2.Rows(lstRow)("SubjectName") = dtSubjects.Rows(intSub)("ShortName")
                    End If

                    dtGraphTerm2.Rows(lstRow)("MaxPer") = ""
                    dtGraphTerm2.Rows(lstRow)("AvgPer") = ""
                End If

                ''******
                dtGraphTerm2.Rows(lstRow)("MarkInPer") = mks2


            Next
            ' Total and max-marks rows are written only for mark layouts. Grade-only computes the
            ' same figures further down without writing them.
            If Not chkGradeOnly.Checked Then
                ' chkShowGrandTotal controls both the total row and the max-marks row. When it is
                ' off, neither row is written, and in mark layouts the percentages and grades
                ' computed here are not updated.
                If chkShowGrandTotal.Checked Then


                    ' The total row sits directly under the last subject row.
                    xRow += 1

                    If Not chkShowFillColor.Checked Then
                        rgbColor = ""
                    Else
                        rgbColor = "252,228,214"
                        ' With fill on, the whole row from C to innerBorderEnd is painted before
                        ' any cell is written.
                        .Range("C" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(252, 228, 214)
                    End If
                    '************************************** Total  Mark row
                    Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, True, "Total Marks", False, rgbColor, False)
                    '*********************************
                    If cboTerm.SelectedValue = gcnstTerm1Id Then
                        ' The per-subject internal maximum is read again for the selected term.
                        decInternalTotal = internalTotalTerm1
                    Else
                        decInternalTotal = internalTotalTerm2
                    End If

                    ' Maximum internal marks over all promotion subjects. For example, 6 subjects
                    ' with an internal total of 20 give decTotal 120, and a decGrandTermTotal of
                    ' 96 then gives 80 %. A zero subject count or zero term total skips the
                    ' internal cells of this row.
                    decTotal = promotionalSubjectCount * decInternalTotal

                    '*************************************
                    If decTotal <> 0 Then
                        '*****************************

                        decGrandTermPer = (decGrandTermTotal / decTotal) * 100
                        decGrandTermPer = ourRound(decGrandTermPer)
                        ' dtGrade is reloaded before its minimum is computed.
                        dtGrade = getGrade()
                        If dtGrade.Rows.Count > 0 Then
                            ' This is the lowest MinPercentage in the grade table, i.e. the lowest
                            ' grade. An empty table gives 0, and dv is then empty.
                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                        Else
                            minPer = 0
                        End If
                        ' dv picks the grade row or rows at the minimum, and only the first is
                        ' used.
                        dv = dtGrade.Select("MinPercentage=" & minPer)
                        If dv.Length > 0 Then
                            ' If any promotion subject of this term carries the lowest grade as
                            ' its internal grade, that grade is printed for the whole term
                            ' whatever the percentage. Otherwise the grade comes from getGrade on
                            ' the rounded percentage. With no grade rows, strCumSanYou keeps its
                            ' previous value, which starts empty.
                            aDabr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND InternalGradeId=" & dv(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                            If aDabr.Length > 0 Then
                                aDabr.CopyToDataTable()
                                strCumSanYou = dv(0)("GradeName")
                            Else
                                strCumSanYou = getGrade(decGrandTermPer)
                            End If
                        End If
                        '*********************
                        If rdbPromotionGrade.Checked Then
                            ' These positions were last set by the final subject row. They equal
                            ' the header's because every row lays out the same columns.
                            Call setCellValues(shXL, getExcelColumnChar(intTotalCol) & xRow, getExcelColumnChar(intTotalCol) & xRow, False, True, 10, True, decGrandTermTotal, True, rgbColor, False)
                            '***************************************************
                            If chkShowMarkOnly.Checked Then
                                ' With chkShowMarkOnly the percentage takes two columns, matching
                                ' the header's %. Otherwise the % and the grade take one column
                                ' each.
                                Call setCellValues(shXL, getExcelColumnChar(intPercCol) & xRow, getExcelColumnChar(intPercCol + 1) & xRow, True, True, 10, True, decGrandTermPer, True, rgbColor, False)
                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intPercCol) & xRow, getExcelColumnChar(intPercCol) & xRow, False, True, 10, True, decGrandTermPer, True, rgbColor, False)
                                Call setCellValues(shXL, getExcelColumnChar(intTotalGradeCol) & xRow, getExcelColumnChar(intTotalGradeCol) & xRow, False, True, 10, True, strCumSanYou, True, rgbColor, False)
                            End If


                        Else
                            ' Without promotion grade only the sum is written, across the two
                            ' Total columns.
                            Call setCellValues(shXL, getExcelColumnChar(intTotalCol) & xRow, getExcelColumnChar(intTotalCol + 1) & xRow, True, True, 10, True, decGrandTermTotal, True, rgbColor, False)

                        End If

                    End If


                    If cboTerm.SelectedValue = gcnstTerm1Id Then
                        decTerminalGrandTermPer = terminalTotalTerm1
                    Else
                        decTerminalGrandTermPer = terminalTotalTerm2
                    End If

                    ' Same for terminal marks; decTerminalGrandTermPer holds the per-subject
                    ' terminal maximum here, not a percentage. For example, 6 subjects with a
                    ' terminal total of 80 give 480, and a terminal sum of 360 gives 75 %.
                    decTerminalTotal = promotionalSubjectCount * decTerminalGrandTermPer


                    If decTerminalTotal <> 0 Then
                        '*****************************

                        decTerminalGrandTotalPer = (decTerminalGrandTermTotal / decTerminalTotal) * 100
                        decTerminalGrandTotalPer = ourRound(decTerminalGrandTotalPer)
                        dtGrade = getGrade()
                        If dtGrade.Rows.Count > 0 Then
                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                        Else
                            minPer = 0
                        End If
                        dv = dtGrade.Select("MinPercentage=" & minPer)
                        If dv.Length > 0 Then
                            ' Same lowest-grade rule as the internal total, checked against
                            ' TerminalGradeId.
                            aDabr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TerminalGradeId=" & dv(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                            If aDabr.Length > 0 Then
                                aDabr.CopyToDataTable()
                                strCumSTP = dv(0)("GradeName")
                            Else
                                strCumSTP = getGrade(decTerminalGrandTotalPer)
                            End If
                        End If

                        If rdbPromotionGrade.Checked Then
                            ' Each cell is skipped when its column was never placed (index 0).
                            If intTerminalTotalCol Then
                                ' The terminal sum sits under the last terminal assessment, one
                                ' column wide in this layout.
                                Call setCellValues(shXL, getExcelColumnChar(intTerminalTotalCol) & xRow, getExcelColumnChar(intTerminalTotalCol) & xRow, False, True, 10, True, decTerminalGrandTermTotal, True, rgbColor, False)

                            End If

                            If chkShowMarkOnly.Checked Then
                                If intTerminalPercCol Then
                                    Call setCellValues(shXL, getExcelColumnChar(intTerminalPercCol) & xRow, getExcelColumnChar(intTerminalPercCol + 1) & xRow, True, True, 10, True, decTerminalGrandTotalPer, True, rgbColor, False)

                                End If
                            Else
                                If intTerminalPercCol Then
                                    Call setCellValues(shXL, getExcelColumnChar(intTerminalPercCol) & xRow, getExcelColumnChar(intTerminalPercCol) & xRow, False, True, 10, True, decTerminalGrandTotalPer, True, rgbColor, False)
                                End If

                                If intTerminalGradeCol Then
                                    ' strCumSTP keeps its earlier value, which starts empty, when
                                    ' dtGrade has no rows.
                                    Call setCellValues(shXL, getExcelColumnChar(intTerminalGradeCol) & xRow, getExcelColumnChar(intTerminalGradeCol) & xRow, False, True, 10, True, strCumSTP, True, rgbColor, False)
                                End If

                            End If
                        Else
                            If intTerminalTotalCol Then
                                ' Two columns, the same width as each terminal mark cell in this
                                ' layout.
                                Call setCellValues(shXL, getExcelColumnChar(intTerminalTotalCol) & xRow, getExcelColumnChar(intTerminalTotalCol + 1) & xRow, True, True, 10, True, decTerminalGrandTermTotal, True, rgbColor, False)

                            End If

                        End If

                    End If
                    pgbTermRC.Value = 50
                    lblProgressPercentage.Text = "50 % of " & name
                    If cboTerm.SelectedValue = gcnstTerm1Id Then
                        termTotal = term1Total
                    Else
                        termTotal = term2Total
                    End If
                    '###################################################'
                    '###################################################'

                    If promotionalSubjectCount Then
                        ' Overall maximum and percentage. For example, 6 subjects with termTotal
                        ' 100 give 600; internal 96 plus terminal 360 gives 456, which is 76 %
                        ' before ourRound.
                        decGrandMaxMark = promotionalSubjectCount * termTotal
                        ' A zero termTotal leaves decGrandMaxMark at 0, and then decGrandTotal and
                        ' grandTermPer are not updated.
                        If decGrandMaxMark <> 0 Then
                            ' The overall total adds the internal and terminal sums built in the
                            ' subject loop.
                            decGrandTotal = decGrandTermTotal + decTerminalGrandTermTotal
                            decGrandTermPer = (decGrandTotal / decGrandMaxMark) * 100
                            decGrandTermPer = ourRound(decGrandTermPer)
                            ' grandTermPer is set on every path, including 0 when there are no
                            ' promotion subjects.
                            grandTermPer = decGrandTermPer
                            ' chkShowPromotionGrade decides whether the overall grade applies the
                            ' lowest-grade rule. Without it, the grade comes from the percentage
                            ' alone.
                            If chkShowPromotionGrade.Checked Then
                                If rdbPromotionGrade.Checked Then
                                    If intPromotionTotalCol Then
                                        ' Promotion layout: the overall total goes in the single
                                        ' Overall column.
                                        Call setCellValues(shXL, getExcelColumnChar(intPromotionTotalCol) & xRow, getExcelColumnChar(intPromotionTotalCol) & xRow, False, True, 10, True, decGrandTotal, True, rgbColor, False)
                                    End If
                                    '****************************************************

                                    If chkShowMarkOnly.Checked Then
                                        If intPromotionPerCol Then
                                            Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol + 1) & xRow, True, True, 10, True, decGrandTermPer, True, rgbColor, False)
                                        End If
                                    Else
                                        If intPromotionPerCol Then
                                            Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol) & xRow, False, True, 10, True, decGrandTermPer, True, rgbColor, False)

                                        End If
                                        ' The grade is worked out only on this path, where the
                                        ' layout has a separate Overall Grade column because
                                        ' chkShowMarkOnly is off.
                                        dtGrade = getGrade()
                                        If dtGrade.Rows.Count > 0 Then
                                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                        Else
                                            minPer = 0
                                        End If
                                        dv = dtGrade.Select("MinPercentage=" & minPer)
                                        If dv.Length > 0 Then
                                            ' In promotion mode the overall grade uses the
                                            ' lowest-grade rule against PromotionGradeId.
                                            aDabr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND PromotionGradeId=" & dv(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                                            ' If any promotion subject carries the lowest
                                            ' PromotionGradeId, that lowest grade is printed.
                                            ' Otherwise getGrade gives the grade for the rounded
                                            ' overall percentage.
                                            If aDabr.Length > 0 Then
                                                If intPromotionGradeCol Then
                                                    Call setCellValues(shXL, getExcelColumnChar(intPromotionGradeCol) & xRow, getExcelColumnChar(intPromotionGradeCol) & xRow, True, True, 10, True, dv(0)("GradeName"), True, rgbColor, False)
                                                End If
                                            Else
                                                If intPromotionGradeCol Then
                                                    Call setCellValues(shXL, getExcelColumnChar(intPromotionGradeCol) & xRow, getExcelColumnChar(intPromotionGradeCol) & xRow, True, True, 10, True, getGrade(decGrandTermPer), True, rgbColor, False)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    If intPromotionTotalCol Then
                                        ' Two columns, matching the header's Overall in this
                                        ' layout.
                                        Call setCellValues(shXL, getExcelColumnChar(intPromotionTotalCol) & xRow, getExcelColumnChar(intPromotionTotalCol + 1) & xRow, True, True, 10, True, decGrandTotal, True, rgbColor, False)

                                    End If
                                    '****************************************************

                                    If chkShowMarkOnly.Checked Then
                                        If intPromotionPerCol Then
                                            ' Three columns with chkShowMarkOnly and two
                                            ' otherwise, as in the header.
                                            Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol + 2) & xRow, True, True, 10, True, decGrandTermPer, True, rgbColor, False)

                                        End If
                                    Else
                                        If intPromotionPerCol Then
                                            Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol + 1) & xRow, True, True, 10, True, decGrandTermPer, True, rgbColor, False)

                                        End If
                                        If intPromotionGradeCol Then
                                            dtGrade = getGrade()
                                            If dtGrade.Rows.Count > 0 Then
                                                minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                            Else
                                                minPer = 0
                                            End If
                                            dv = dtGrade.Select("MinPercentage=" & minPer)
                                            If dv.Length > 0 Then
                                                ' Without promotion grade the rule checks
                                                ' TermGradeId instead.
                                                aDabr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & dv(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                                                If aDabr.Length > 0 Then
                                                    If intPromotionGradeCol Then
                                                        Call setCellValues(shXL, getExcelColumnChar(intPromotionGradeCol) & xRow, getExcelColumnChar(intPromotionGradeCol) & xRow, True, True, 10, True, dv(0)("GradeName"), True, rgbColor, False)
                                                    End If

                                                Else
                                                    If intPromotionGradeCol Then
                                                        Call setCellValues(shXL, getExcelColumnChar(intPromotionGradeCol) & xRow, getExcelColumnChar(intPromotionGradeCol) & xRow, True, True, 10, True, getGrade(decGrandTermPer), True, rgbColor, False)
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            Else
                                If intPromotionTotalCol Then
                                    ' Without chkShowPromotionGrade the total and percentage are
                                    ' written the same way: two columns for the total, and three
                                    ' or two for the percentage.
                                    Call setCellValues(shXL, getExcelColumnChar(intPromotionTotalCol) & xRow, getExcelColumnChar(intPromotionTotalCol + 1) & xRow, True, True, 10, True, decGrandTotal, True, rgbColor, False)
                                End If

                                If chkShowMarkOnly.Checked Then
                                    If intPromotionPerCol Then
                                        Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol + 2) & xRow, True, True, 10, True, decGrandTermPer, True, rgbColor, False)
                                    End If
                                Else
                                    If intPromotionPerCol Then
                                        Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol + 1) & xRow, True, True, 10, True, decGrandTermPer, True, rgbColor, False)
                                    End If
                                    If intPromotionGradeCol Then
                                        ' Without chkShowPromotionGrade the overall grade comes
                                        ' from the percentage alone, without the lowest-grade
                                        ' rule. The result is also kept in
                                        ' term1grandgrade_CourseConfirm.
                                        term1grandgrade_CourseConfirm = getGrade(decGrandTermPer)
                                        Call setCellValues(shXL, getExcelColumnChar(intPromotionGradeCol) & xRow, getExcelColumnChar(intPromotionGradeCol) & xRow, True, True, 10, True, term1grandgrade_CourseConfirm, True, rgbColor, False)
                                    End If
                                End If
                            End If
                        End If

                    Else
                        ' With no promotion subjects every overall figure is 0, so the max-marks
                        ' row shows 0 overall.
                        decGrandMaxMark = 0
                        decGrandTotal = 0
                        decGrandTermPer = 0
                        grandTermPer = decGrandTermPer
                    End If

                    ' The max-marks row follows directly below the totals row.
                    xRow += 1

                    If Not chkShowFillColor.Checked Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' This range is cleared to white through column P even when fill colours are
                    ' off.
                    .Range("C" & xRow, "P" & xRow).Interior.Color = RGB(255, 255, 255)
                    '******************************************************************************************************************************
                    '                       THis is Max Mark Row
                    '********************
                    Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, True, "Max. Marks", False, rgbColor, False)
                    '****************************************************************
                    If rdbPromotionGrade.Checked Then

                        If intTotalCol Then
                            ' Max-marks row: decTotal, decTerminalTotal and decGrandMaxMark are
                            ' printed under the matching totals, and the percentage cells are
                            ' blanked. A figure whose branch above did not run is still 0 from the
                            ' start of the method.
                            Call setCellValues(shXL, getExcelColumnChar(intTotalCol) & xRow, getExcelColumnChar(intTotalCol) & xRow, False, False, 10, True, decTotal, False, rgbColor, False)
                            Call setCellValues(shXL, getExcelColumnChar(intPercCol) & xRow, getExcelColumnChar(intPercCol + 1) & xRow, True, False, 10, True, "", False, rgbColor, False)


                        End If


                        If intTerminalTotalCol Then
                            Call setCellValues(shXL, getExcelColumnChar(intTerminalTotalCol) & xRow, getExcelColumnChar(intTerminalTotalCol) & xRow, False, False, 10, True, decTerminalTotal, False, rgbColor, False)

                            Call setCellValues(shXL, getExcelColumnChar(intTerminalPercCol) & xRow, getExcelColumnChar(intTerminalPercCol + 1) & xRow, True, False, 10, True, "", False, rgbColor, False)

                        End If
                        '**********************
                        If intPromotionTotalCol Then
                            Call setCellValues(shXL, getExcelColumnChar(intPromotionTotalCol) & xRow, getExcelColumnChar(intPromotionTotalCol) & xRow, False, False, 10, True, decGrandMaxMark, False, rgbColor, False)
                            Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol + 1) & xRow, True, False, 10, True, "", False, rgbColor, False)
                        End If
                        '******************************
                    Else
                        If intTotalCol Then
                            ' Without promotion grade, each maximum spans the same two columns as
                            ' its total above.
                            Call setCellValues(shXL, getExcelColumnChar(intTotalCol) & xRow, getExcelColumnChar(intTotalCol + 1) & xRow, True, False, 10, True, decTotal, False, rgbColor, False)
                        End If
                        If intTerminalTotalCol Then
                            Call setCellValues(shXL, getExcelColumnChar(intTerminalTotalCol) & xRow, getExcelColumnChar(intTerminalTotalCol + 1) & xRow, True, False, 10, True, decTerminalTotal, False, rgbColor, False)
                        End If
                        '**************************
                        If intPromotionTotalCol Then
                            Call setCellValues(shXL, getExcelColumnChar(intPromotionTotalCol) & xRow, getExcelColumnChar(intPromotionTotalCol + 1) & xRow, True, False, 10, True, decGrandMaxMark, False, rgbColor, False)
                            If chkShowMarkOnly.Checked Then
                                ' The percentage under the maximum is blank: three columns with
                                ' chkShowMarkOnly, two otherwise.
                                Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol + 2) & xRow, True, False, 10, True, "", False, rgbColor, False)

                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intPromotionPerCol) & xRow, getExcelColumnChar(intPromotionPerCol + 1) & xRow, True, False, 10, True, "", False, rgbColor, False)

                            End If
                        End If
                    End If

                End If
            Else
                'if Grade Only
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    ' Grade-only path. It computes the same percentages and applies the same
                    ' lowest-grade rule as above, storing results in strCumSanYou, strCumSTP,
                    ' grandTermPer and term1grandgrade_CourseConfirm. No totals row is written.
                    decInternalTotal = internalTotalTerm1
                Else
                    decInternalTotal = internalTotalTerm2
                End If

                ' The sums used here were built in the subject loop whatever the layout, so
                ' grade-only works from the same inputs as the totals row.
                decTotal = promotionalSubjectCount * decInternalTotal


                If decTotal <> 0 Then
                    '*****************************

                    decGrandTermPer = (decGrandTermTotal / decTotal) * 100
                    decGrandTermPer = ourRound(decGrandTermPer)
                    dtGrade = getGrade()
                    If dtGrade.Rows.Count > 0 Then
                        minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                    Else
                        minPer = 0
                    End If
                    dv = dtGrade.Select("MinPercentage=" & minPer)
                    If dv.Length > 0 Then
                        aDabr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND InternalGradeId=" & dv(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)

                        If aDabr.Length > 0 Then
                            aDabr.CopyToDataTable()
                            strCumSanYou = dv(0)("GradeName")
                        Else
                            strCumSanYou = getGrade(decGrandTermPer)
                        End If

                    End If
                End If
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    decTerminalGrandTermPer = terminalTotalTerm1
                Else
                    decTerminalGrandTermPer = terminalTotalTerm2
                End If
                '#######
                decTerminalTotal = promotionalSubjectCount * decTerminalGrandTermPer


                ' The terminal grade goes to strCumSTP, and nothing is written to the sheet here.
                If decTerminalTotal <> 0 Then
                    '*****************************

                    decTerminalGrandTotalPer = (decTerminalGrandTermTotal / decTerminalTotal) * 100
                    decTerminalGrandTotalPer = ourRound(decTerminalGrandTotalPer)
                    dtGrade = getGrade()
                    If dtGrade.Rows.Count > 0 Then
                        minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                    Else
                        minPer = 0
                    End If
                    dv = dtGrade.Select("MinPercentage=" & minPer)
                    If dv.Length > 0 Then
                        aDabr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TerminalGradeId=" & dv(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)

                        If aDabr.Length > 0 Then
                            aDabr.CopyToDataTable()
                            strCumSTP = dv(0)("GradeName")
                        Else
                            strCumSTP = getGrade(decTerminalGrandTotalPer)
                        End If

                    End If

                End If

                '#######
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    termTotal = term1Total
                Else
                    termTotal = term2Total
                End If


                '###################################################'
                '###################################################'

                If promotionalSubjectCount Then
                    ' grandTermPer is not declared in this method, so the overall percentage stays
                    ' available after it returns.
                    decGrandMaxMark = promotionalSubjectCount * termTotal


                    ' A zero termTotal leaves grandTermPer and term1grandgrade_CourseConfirm as
                    ' they were.
                    If decGrandMaxMark <> 0 Then
                        decGrandTotal = decGrandTermTotal + decTerminalGrandTermTotal
                        decGrandTermPer = (decGrandTotal / decGrandMaxMark) * 100
                        decGrandTermPer = ourRound(decGrandTermPer)
                        grandTermPer = decGrandTermPer
                        ' Grade-only takes the overall grade from the percentage alone, with no
                        ' lowest-grade rule.
                        term1grandgrade_CourseConfirm = getGrade(decGrandTermPer)
                    End If

                Else
                    decGrandMaxMark = 0
                    decGrandTotal = 0
                    decGrandTermPer = 0
                    grandTermPer = decGrandTermPer
                    ' With no promotion subjects the grade comes from getGrade(0).
                    term1grandgrade_CourseConfirm = getGrade(decGrandTermPer)

                End If



            End If

        End With

        ' One text row showing rank, percentile rank or both, read from the rank table of the
        ' selected term.
        If chkShowRank.Checked = True Or chkShowPercentileRank.Checked = True Then


            'counter for rank
            xRow += 1

            ' The rank line spans E to innerBorderEnd. With fill off it is painted white.
            If chkShowFillColor.Checked Then
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
                rgbColor = "224,228,170"
            Else
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
                rgbColor = "255,255,255"

            End If

            ' Text format stops Excel from converting the written strings into numbers or dates.
            shXL.Range("E" & xRow, innerBorderEnd & xRow).Cells.NumberFormat = "@"
            ' rgbColor now applies to the blank C:D label cell of the rank row.
            If chkShowFillColor.Checked Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"

            End If


            Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "", False, rgbColor, False)
            Dim drRank() As DataRow
            ' Term 1 reads dtRankTerm1 and divides by studentCountTerm1. For example, rank 3 out
            ' of 40 prints "Rank : 3/40".
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                ' Rank is course-wise or division-wise according to rdbCourseWiseRank. A null
                ' rank, or no rank row for the student, prints an empty merged cell.
                drRank = dtRankTerm1.Select("AdmissionNo = " & admNo)

                ' Only the first rank row for the student is read.
                If drRank.Length > 0 Then
                    If chkShowFillColor.Checked Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"

                    End If
                    ' Course-wise rank uses CourseRank and CoursePercRank. The Else branch uses
                    ' the division columns instead.
                    If rdbCourseWiseRank.Checked Then

                        ' A null CourseRank prints an empty cell, even when a percentile rank is
                        ' present.
                        If Not IsDBNull(drRank(0)("CourseRank")) Then
                            ' Exactly one of these three conditions holds, because the outer If
                            ' needs at least one of the two boxes ticked.
                            If chkShowRank.Checked And chkShowPercentileRank.Checked Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Rank : " & drRank(0)("CourseRank") & "/" & studentCountTerm1 & ", Percentile Rank : " & drRank(0)("CoursePercRank"), True, rgbColor, False)


                            End If
                            If chkShowRank.Checked And chkShowPercentileRank.Checked = False Then
                                ' Font size 11 is used for a single value and 10 when both values
                                ' share the line.
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Rank : " & drRank(0)("CourseRank") & "/" & studentCountTerm1, True, rgbColor, False)


                            End If
                            If chkShowPercentileRank.Checked And chkShowRank.Checked = False Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, " Percentile Rank:  " & drRank(0)("CoursePercRank"), True, rgbColor, False)

                            End If
                        Else
                            Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)

                        End If


                    Else

                        ' Division-wise rank follows the same three cases with DivisionRank and
                        ' DivisionPercRank, and a null DivisionRank prints an empty cell.
                        If Not IsDBNull(drRank(0)("DivisionRank")) Then
                            If chkShowRank.Checked And chkShowPercentileRank.Checked Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Rank : " & drRank(0)("DivisionRank") & "/" & studentCountTerm1 & ", Percentile Rank : " & drRank(0)("DivisionPercRank"), True, rgbColor, False)


                            End If
                            If chkShowRank.Checked And chkShowPercentileRank.Checked = False Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Rank : " & drRank(0)("DivisionRank") & "/" & studentCountTerm1, True, rgbColor, False)


                            End If
                            If chkShowPercentileRank.Checked And chkShowRank.Checked = False Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Percentile Rank : " & drRank(0)("DivisionPercRank"), True, rgbColor, False)


                            End If
                        Else
                            Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)

                        End If
                    End If

                Else
                    ' With no rank row for the student the cell is empty, using the colour set for
                    ' the label cell.
                    Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)

                End If
            Else
                ' Any term other than term 1 reads dtRankTerm2 and divides by studentCountTerm2.
                drRank = dtRankTerm2.Select("AdmissionNo = " & admNo)

                If drRank.Length > 0 Then
                    If chkShowFillColor.Checked Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If

                    If rdbCourseWiseRank.Checked Then

                        If Not IsDBNull(drRank(0)("CourseRank")) Then
                            If chkShowRank.Checked And chkShowPercentileRank.Checked Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Rank : " & drRank(0)("CourseRank") & "/" & studentCountTerm2 & ", Percentile Rank : " & drRank(0)("CoursePercRank"), True, rgbColor, False)
                            End If
                            If chkShowRank.Checked And chkShowPercentileRank.Checked = False Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Rank : " & drRank(0)("CourseRank") & "/" & studentCountTerm2, True, rgbColor, False)


                            End If
                            If chkShowPercentileRank.Checked And chkShowRank.Checked = False Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, " Percentile Rank : " & drRank(0)("CoursePercRank"), True, rgbColor, False)

                            End If
                        Else
                            Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)

                        End If


                    Else

                        If Not IsDBNull(drRank(0)("DivisionRank")) Then
                            If chkShowRank.Checked And chkShowPercentileRank.Checked Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Rank : " & drRank(0)("DivisionRank") & "/" & studentCountTerm2 & ", Percentile Rank : " & drRank(0)("DivisionPercRank"), True, rgbColor, False)

                            End If
                            If chkShowRank.Checked And chkShowPercentileRank.Checked = False Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Rank : " & drRank(0)("DivisionRank") & "/" & studentCountTerm2, True, rgbColor, False)

                            End If
                            If chkShowPercentileRank.Checked And chkShowRank.Checked = False Then
                                Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Percentile Rank : " & drRank(0)("DivisionPercRank"), True, rgbColor, False)

                            End If
                        Else
                            Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)


                        End If
                    End If

                Else
                    Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)

                End If

            End If

        End If

        'Attendance
        If dtAttendance.Rows.Count > 0 Then
            ' The attendance row appears only when dtAttendance has rows. A student with no row
            ' for the term gets an empty merged cell.
            Dim drAttendance() As DataRow
            ' The attendance row sits below the rank row, or below the last subject or totals row
            ' when rank is off.
            xRow += 1

            If chkShowFillColor.Checked Then
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
            Else
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
            End If
            shXL.Range("E" & xRow, innerBorderEnd & xRow).Cells.NumberFormat = "@"
            If chkShowFillColor.Checked Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If

            ' The C:D label of the attendance row is left blank.
            Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "", False, rgbColor, False)
            If cboTerm.SelectedValue = gcnstTerm1Id Then

                ' Term 1 filters by the term 1 constant, which on this branch equals the selected
                ' term.
                drAttendance = dtAttendance.Select("AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)

                If drAttendance.Length > 0 Then
                    If chkShowFillColor.Checked Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' The text shows NoofDays over MaxDays, then AttPercentage in brackets with a
                    ' percent sign, each passed through getTwoDecimals. Only the first attendance
                    ' row is read.
                    Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Attendance : " & getTwoDecimals(drAttendance(0)("NoofDays")) & "/" & getTwoDecimals(drAttendance(0)("MaxDays")) & "  (" & getTwoDecimals(drAttendance(0)("AttPercentage")) & "%)", False, rgbColor, False)

                Else

                    ' For term 1 the empty cell keeps the label cell's colour, since the
                    ' attendance colour is set only when a row exists.
                    Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)
                End If

            Else


                ' Any term other than term 1 filters by the term 2 constant.
                drAttendance = dtAttendance.Select("AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                If chkShowFillColor.Checked Then
                    ' Term 2 sets its fill colour before the empty case as well, so an empty cell
                    ' also gets it.
                    rgbColor = "254,229,160"
                Else
                    rgbColor = "255,255,255"
                End If
                ' For term 2, both the filled cell and the empty cell take the colour just set.
                If drAttendance.Length > 0 Then
                    Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Attendance : " & getTwoDecimals(drAttendance(0)("NoofDays")) & "/" & getTwoDecimals(drAttendance(0)("MaxDays")) & "  (" & getTwoDecimals(drAttendance(0)("AttPercentage")) & "%)", False, rgbColor, False)
                Else
                    Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)
                End If

            End If
        End If



        '************************'
        'Printing ADDITIONAl Subjects
        '***************************************************************
        If dtSubjectAdditional.Rows.Count > 0 AndAlso dtAssessmentsAdditional.Rows.Count > 0 Then
            ' Additional subjects are shown only when both additional subjects and additional
            ' assessments exist. Their marks are read with ConsiderPromotion='N' and never enter
            ' the totals above.
            Dim drAssessCol() As DataRow
            Dim strAssessId As String
            xRow += 1
            If Not chkShowFillColor.Checked Then
                rgbColor = "228,223,236"
                shXL.Range("D" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(228, 223, 236)
            Else
                rgbColor = "255,255,255"
                shXL.Range("D" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
            End If

            ' The "Addl.Subjects" label in C:D always uses this fixed colour.
            rgbColor = "177,160,199"
            Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Addl.Subjects", True, rgbColor, False)


            If chkShowFillColor.Checked Then
                rgbColor = "224,228,170"
            Else
                rgbColor = "255,255,255"

            End If
            ' The whole assessment area of this row is written blank first. The headers below are
            ' then written over the start of it.
            Call setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, False, True, 10, False, "", True, rgbColor, False)
            Dim strLastAssessAdd As String
            strLastAssessAdd = ""

            If chkShowFillColor.Checked Then
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
            Else
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
            End If

            Dim intAddlTotalRow As Integer
            intAddlTotalRow = xRow

            ' Additional assessments of the term, one two-column header each.
            drAssessCol = dtAssessmentsAdditional.Select("TermId=" & cboTerm.SelectedValue)
            ' With no additional assessments for the term, this header row stays blank and each
            ' subject row below shows only its name.
            If drAssessCol.Length > 0 Then
                'declare first row starting column
                intSubAssessCol = 5
                ' strLastAssessAdd is seeded with the first id, which iteration 0 writes without
                ' any comparison.
                strLastAssessAdd = drAssessCol(0)("AssessmentId")
                If chkShowFillColor.Checked Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If

                ' A header is written only when AssessmentId differs from the previous row, so
                ' adjacent rows with the same id give a single column pair. The subject rows use
                ' the same comparison, which keeps them aligned. Repeats that are not adjacent
                ' each get their own pair.
                For idxDubSubject As Integer = 0 To drAssessCol.Length - 1
                    If idxDubSubject <> 0 Then
                        ' Example: AssessmentIds 4, 4, 6 give two pairs, E:F and G:H. The second 4
                        ' is skipped because it equals the previous id.
                        If strLastAssessAdd <> drAssessCol(idxDubSubject)("AssessmentId") Then
                            strLastAssessAdd = drAssessCol(idxDubSubject)("AssessmentId")
                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, drAssessCol(idxDubSubject)("AssessmentShort"), True, rgbColor, False)
                            intSubAssessCol += 2


                        End If
                    Else

                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, drAssessCol(idxDubSubject)("AssessmentShort"), True, rgbColor, False)

                        intSubAssessCol += 2

                    End If
                Next
                ' A blank fills from after the last pair through innerBorderEnd.
                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, innerBorderEnd & xRow, True, False, 10, True, "", True, rgbColor, False)

            End If


            Dim strPreviousAssessId As String
            strPreviousAssessId = ""

            ' Subject rows start on the row after the header.
            Dim startAdditionalPrintRow As Integer = xRow + 1
            ' The text-formatted range runs one row past the last additional subject.
            Dim lastPrintAdditionalRow As Integer = dtSubjectAdditional.Rows.Count + startAdditionalPrintRow

            ' Text format keeps "mark/max" strings as text; a value such as "4/5" would otherwise
            ' be read by Excel as a date.
            shXL.Range("E" & startAdditionalPrintRow, innerBorderEnd & lastPrintAdditionalRow).Cells.NumberFormat = "@"


            ' One row per additional subject, directly below the header row.
            For i As Integer = 0 To dtSubjectAdditional.Rows.Count - 1
                xRow += 1

                ' The subject name comes from the student's option row when present, else from
                ' dtSubjectAdditional.
                drG1SubjAssess2 = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " And AdmissionNo=" & admNo)
                intSubAssessCol = 5
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""

                Else
                    rgbColor = "231,227,249"
                    shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(226, 239, 218)

                End If
                ' The size argument is 10 for additional subject names, against 11 for the main
                ' subjects.
                If drG1SubjAssess2.Length > 0 Then
                    Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, drG1SubjAssess2(0)("SubjectName"), False, rgbColor, False)
                Else
                    Call setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtSubjectAdditional.Rows(i)("SubjectName"), False, rgbColor, False)

                End If

                If chkShowFillColor.Checked Then
                    shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)

                End If


                ' Cells are written only when the term has additional assessments. drAssessCol is
                ' the same array the header used.
                If drAssessCol.Length > 0 Then
                    intSubAssessCol = 5
                    ' strPreviousAssessId starts at the first assessment. Iteration 0 reads that
                    ' id directly; later iterations read only when the id changes.
                    strPreviousAssessId = drAssessCol(0)("AssessmentId")
                    ' The loop repeats the header's adjacency rule, so each mark sits under its
                    ' caption pair.
                    For idxAssess As Integer = 0 To drAssessCol.Length - 1


                        If chkShowFillColor.Checked Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        If idxAssess <> 0 Then
                            ' A new id reads its mark and writes one pair. A repeated adjacent id
                            ' writes nothing and leaves the cursor where it is.
                            If strPreviousAssessId <> drAssessCol(idxAssess)("AssessmentId") Then
                                ' ############################
                                strPreviousAssessId = drAssessCol(idxAssess)("AssessmentId")
                                ' Additional marks are matched by CourseSubjectId, whereas the
                                ' main subjects match by SubjectId.
                                drG1SubjAssess1 = dtStudentMarkDetails.Select("AssessmentId=" & strPreviousAssessId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") _
                                        & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" _
                                        & " And TermId=" & cboTerm.SelectedValue)
                                If drG1SubjAssess1.Length > 0 Then
                                    ' A null Mark with no attendance value gives a blank pair.
                                    If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                        If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        Else


                                            ' Three display modes: grade-only shows only the
                                            ' grade, mark-only shows "mark/max", and otherwise
                                            ' both are shown.
                                            If chkGradeOnly.Checked Then
                                                Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                                ' The grade comes from the percentage: Mark 18 with
                                                ' MaxMark 20 gives getGrade(90). MaxMark passes
                                                ' through ourRound before dividing.
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, getGrade(dblMark / ourRound(drG1SubjAssess1(0)("MaxMark")) * 100), True, rgbColor, False)


                                            ElseIf chkShowMarkOnly.Checked Then
                                                Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                                ' Mark only, e.g. "18/20", with MaxMark passed
                                                ' through ourRound.
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drG1SubjAssess1(0)("MaxMark")), True, rgbColor, False)

                                            Else

                                                Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                                ' Mark and grade together, e.g. "18/20", then the
                                                ' grade for 90 % in brackets.
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drG1SubjAssess1(0)("MaxMark")) & " (" & getGrade(dblMark / ourRound(drG1SubjAssess1(0)("MaxMark")) * 100) & ")", True, rgbColor, False)



                                            End If

                                        End If
                                    Else
                                        ' "A" prints abValue; any other attendance value prints
                                        ' the mark as if present.
                                        If drG1SubjAssess1(0)("Attendance") = "A" Then
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked Then
                                                Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, getGrade(dblMark / ourRound(drG1SubjAssess1(0)("MaxMark")) * 100), True, rgbColor, False)

                                            ElseIf chkShowMarkOnly.Checked Then

                                                Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drG1SubjAssess1(0)("MaxMark")), True, rgbColor, False)

                                            Else

                                                Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drG1SubjAssess1(0)("MaxMark")) & " (" & getGrade(dblMark / ourRound(drG1SubjAssess1(0)("MaxMark")) * 100) & ")", True, rgbColor, False)

                                            End If
                                        End If
                                    End If
                                Else
                                    ' With no mark row for this assessment, a blank pair keeps
                                    ' later pairs aligned.
                                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                End If
                                ' The cursor moves only when a new id was handled.
                                intSubAssessCol += 2
                            End If
                        Else
                            ' Iteration 0 reads the first assessment directly, using the seeded
                            ' id.
                            drG1SubjAssess1 = dtStudentMarkDetails.Select("AssessmentId=" & strPreviousAssessId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") _
                               & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" _
                               & "  And TermId=" & cboTerm.SelectedValue)


                            If drG1SubjAssess1.Length > 0 Then
                                If IsDBNull(drG1SubjAssess1(0)("Attendance")) Then
                                    If IsDBNull(drG1SubjAssess1(0)("Mark")) Then
                                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    Else
                                        If chkGradeOnly.Checked Then
                                            Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, getGrade(dblMark / ourRound(drG1SubjAssess1(0)("MaxMark")) * 100), True, rgbColor, False)


                                        ElseIf chkShowMarkOnly.Checked Then
                                            Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drG1SubjAssess1(0)("MaxMark")), True, rgbColor, False)

                                        Else
                                            Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drG1SubjAssess1(0)("MaxMark")) & " (" & getGrade(dblMark / ourRound(drG1SubjAssess1(0)("MaxMark")) * 100) & ")", True, rgbColor, False)

                                        End If

                                    End If
                                Else
                                    If drG1SubjAssess1(0)("Attendance") = "A" Then
                                        Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        If chkGradeOnly.Checked Then
                                            Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, getGrade(dblMark / ourRound(drG1SubjAssess1(0)("MaxMark")) * 100), True, rgbColor, False)


                                        ElseIf chkShowMarkOnly.Checked Then
                                            Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drG1SubjAssess1(0)("MaxMark")), True, rgbColor, False)

                                        Else
                                            Dim dblMark As Double = drG1SubjAssess1(0)("Mark")
                                            Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drG1SubjAssess1(0)("MaxMark")) & " (" & getGrade(dblMark / ourRound(drG1SubjAssess1(0)("MaxMark")) * 100) & ")", True, rgbColor, False)

                                        End If

                                    End If
                                End If
                            Else
                                Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, getExcelColumnChar(intSubAssessCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                            End If
                            ' Iteration 0 always takes a pair, as the header's first caption does.
                            intSubAssessCol += 2
                        End If

                    Next
                    ' A blank fills from after the last pair through innerBorderEnd, as in the
                    ' header row.
                    Call setCellValues(shXL, getExcelColumnChar(intSubAssessCol) & xRow, innerBorderEnd & xRow, True, False, 10, True, "", True, rgbColor, False)


                End If
            Next
        End If


        ' Borders run from intAssessRowStart to the last row written, which includes the rank,
        ' attendance and additional rows.
        lastTermRow1 = xRow
        lastTermRow2 = xRow
        ' Progress reaches 60 % before the borders are drawn.
        pgbTermRC.Value = 60
        lblProgressPercentage.Text = "60 % of " & name
        ' rgbColor now carries the border colour passed to xlDrawLines.
        rgbColor = "166,166,166"
        ' newTabulation widens the bordered area to column 17 (Q) instead of 16 (P).
        If newTabulation Then
            ' The borders cover columns C (3) through Q (17), from the block's first row to the
            ' last row written.
            xlDrawLines(shXL, intAssessRowStart, lastTermRow1, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            ' Otherwise the borders cover C (3) through P (16).
            xlDrawLines(shXL, intAssessRowStart, lastTermRow1, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

        End If

        ' The footer row with internalFullName sits below the bordered block, across C to
        ' innerBorderEnd.
        xRow += 1

        ' The footer row is coloured only when fill is on.
        If Not chkShowFillColor.Checked Then
            rgbColor = ""

        Else
            rgbColor = "252,213,180"

        End If

        '********************
        Call setCellValues(shXL, "C" & xRow, innerBorderEnd & xRow, True, False, 10, True, internalFullName, False, rgbColor, False)
        ' Lets the form repaint the progress bar and label while the workbook is still being
        ' filled.
        System.Windows.Forms.Application.DoEvents()

    End Sub

End Class
