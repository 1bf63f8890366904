' Handles the control events of the final report card form and draws the "Term 2- OverAll" chart
' on the report sheet. term2GraphSecondPage writes a caption row on the report sheet and reserves
' the next row as a chart placeholder. It writes the term 2 figures into a helper sheet, then
' places a clustered column chart over the placeholder row, bound to those figures. The event
' handlers keep related options consistent with each other and send print, export and upload
' through ExportOrPrint with the mode letters "P", "E" and "U". Several handlers report exceptions
' through errorTrap instead of rethrowing them.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmFinalReportCardWelbetra
    Inherits Form

    ''' <summary>
    ''' Both row counters are ByRef, so the caller gets them back advanced. xrow moves down two
    ''' rows: one for the caption and one for the chart placeholder. xChartRowTerm2 ends on the
    ''' first free row below this chart's data block, ready for the next block on shXL2.
    ''' </summary>
    Private Sub term2GraphSecondPage(ByVal shXL As Excel.Worksheet, ByVal shXL2 As Excel.Worksheet, ByRef xrow As Integer, ByRef xChartRowTerm1 As Long, ByRef xChartRowTerm2 As Long)
        'main table left side
        Dim xtopRange As Integer
        Dim strRange As String
        Dim decLeftRange As Decimal

        Dim xBottomRange As Long

        ' strRange is the last column of the caption row. With new tabulation it is Q when the
        ' course 9/10 single-term layout applies and R otherwise. Without new tabulation it is P.
        If newTabulation Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                strRange = "Q"
            Else
                strRange = "R"
            End If
        Else
            strRange = "P"
        End If

        ' decLeftRange is passed to ChartObjects.Add as the chart width in centimetres, not as its
        ' left edge. Each width is chosen along with the caption's last column above, so the chart
        ' spans roughly the same columns as its caption.
        If newTabulation Then
            If rdbPromotionGrade.Checked Then
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    decLeftRange = 18.8
                Else
                    decLeftRange = 19.65
                End If
            Else
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    decLeftRange = 18.7
                Else
                    decLeftRange = 19.65
                End If
            End If
        Else
            decLeftRange = 18.7
        End If

        ' rgbColor is a shared field read by setCellValues, so it must be set before each call.
        ' When the fill option is off it is reset to white.
        xrow = xrow + 1
        If chkShowFillColor.Checked Then
            rgbColor = "253,203,61"
        Else
            rgbColor = "255,255,255"
        End If
        ' Writes the caption from column C to the chosen last column on the current row.
        setCellValues(shXL, "C" & xrow, strRange & xrow, True, True, 10, False, "Term 2- OverAll", False, rgbColor, False)

        xrow = xrow + 1
        If chkShowFillColor.Checked Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255,255,255"
        End If
        ' The placeholder row's height comes from txtGraphHeightPholder, converted from
        ' centimetres to points. Val returns 0 for text that is not numeric, which gives a
        ' zero-height row.
        shXL.Rows(xrow).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))

        imgNo += 1

        ''Excel Graph 2
        xtopRange = xChartRowTerm2

        ' Column F is left empty in the header row. Excel then reads the header row as series
        ' names and column F as category labels, which gives three series: average, top and
        ' student percentages.
        shXL2.Cells(xChartRowTerm2, 7).Value = "Class Avg. %"
        shXL2.Cells(xChartRowTerm2, 8).Value = "Class Top %"
        shXL2.Cells(xChartRowTerm2, 9).Value = "Student %"

        ' Each subject takes one row: its name in F and its three percentages in G to I. The rows
        ' run contiguously below the header.
        For xGraph As Integer = 0 To dtGraphTerm2.Rows.Count - 1
            xChartRowTerm2 = xChartRowTerm2 + 1
            shXL2.Cells(xChartRowTerm2, 6).Value = dtGraphTerm2.Rows(xGraph)!SubjectName
            shXL2.Cells(xChartRowTerm2, 7).Value = dtGraphTerm2.Rows(xGraph)!AvgPer
            shXL2.Cells(xChartRowTerm2, 8).Value = dtGraphTerm2.Rows(xGraph)!MaxPer
            shXL2.Cells(xChartRowTerm2, 9).Value = dtGraphTerm2.Rows(xGraph)!MarkInPer
        Next

        ' Subject lists of up to five rows (Count - 1 below 4) get blank rows appended so the
        ' chart keeps a fixed number of category slots. With 2 subjects the loop runs 1 To 3,
        ' adding three blank rows, so the range holds the header plus five rows.
        Select Case dtGraphTerm2.Rows.Count - 1
            Case Is < 4
                For xGraph As Integer = dtGraphTerm2.Rows.Count - 1 To 3
                    xChartRowTerm2 = xChartRowTerm2 + 1
                    shXL2.Cells(xChartRowTerm2, 6).Value = ""
                    shXL2.Cells(xChartRowTerm2, 7).Value = ""
                    shXL2.Cells(xChartRowTerm2, 8).Value = ""
                    shXL2.Cells(xChartRowTerm2, 9).Value = ""
                Next
        End Select

        ' Example: the block starts at row 1 with 3 subjects. Then the header is row 1, the data
        ' fills rows 2–4, and padding adds rows 5–6. xBottomRange becomes 6 and xChartRowTerm2
        ' becomes 7, so the next block starts directly below.
        xBottomRange = xChartRowTerm2
        xChartRowTerm2 = xChartRowTerm2 + 1

        ''Add chart
        Dim oChartObject As Excel.ChartObject = CType(shXL.ChartObjects(), Excel.ChartObjects).Add(appXL.CentimetersToPoints(Val(0.5)), shXL.Cells(xrow, 3).Top, appXL.CentimetersToPoints(Val(decLeftRange)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))

        ' The chart is anchored 0.5 cm from the sheet's left edge, at the top of the placeholder
        ' row. Its height comes from txtGraphHeight, separately from the row height taken from
        ' txtGraphHeightPholder, so the two fields must agree for the chart to fit its row.
        Dim oChart As Excel.Chart = oChartObject.Chart
        ' The plot range covers the header row down to the last padded row, so blank padding rows
        ' show up as empty category slots.
        Dim plotRange As Excel.Range = shXL2.Range("F" & xtopRange, "I" & xBottomRange)

        oChart.SetSourceData(plotRange)

        ' The chart type is set after the source data is bound. The axis and series settings below
        ' depend on those series already existing.
        oChart.ChartType = Excel.XlChartType.xlColumnClustered

        ''Set the scale range from 0 to 100
        Dim yAxis As Excel.Axis = oChartObject.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
        ' A fixed 0–100 axis stops Excel from autoscaling to each student's figures. Bar heights
        ' then compare directly between report cards.
        yAxis.MinimumScale = 0
        yAxis.MaximumScale = 100

        ' In pattern mode all three series share one colour and differ only by fill pattern. The
        ' code skips this when the term 2 table is empty, because then the data rows hold only
        ' blank padding.
        If rdbPattern.Checked = True Then
            If dtGraphTerm2.Rows.Count > 0 Then
                oChart.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                oChart.SeriesCollection(1).Interior.Pattern = 14
                oChart.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                oChart.SeriesCollection(2).Interior.Pattern = 12
                oChart.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                oChart.SeriesCollection(3).Interior.Pattern = 10
            End If
        End If
    End Sub
#Region "Form Controls Events"
    ''' <summary>
    ''' Runs init when the form loads. Any failure is reported through errorTrap rather than
    ''' stopping the form from opening.
    ''' </summary>
    Private Sub frmFinalReportCard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' The handler acts only when cboCourse has focus, so it ignores SelectedIndexChanged
            ' events raised while the combo is filled or set from code. It refreshes the
            ' divisions, reads the course confirmation, refills the terms and checks whether the
            ' course uses new tabulation.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboCourse" AndAlso cboCourse.SelectedValue <> Nothing Then
                fillDivision()
                getConfirmCourse()
                fillTerm()
                newTabulationUsedCourses()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            ' Changing the division clears the chosen students, because they belong to the
            ' previous division.
            clearStdents()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the student selection panel. The students are reloaded only when the global selection
    ''' string gSelectStringId differs from the cached strSelStudCont, so an unchanged selection is
    ''' not reloaded.
    ''' </summary>
    Private Sub btnSelStudents_Click(sender As Object, e As EventArgs) Handles btnSelStudents.Click
        Try
            Cursor = Cursors.WaitCursor
            My.Forms.frmSelectPanel1.BringToFront()
            My.Forms.frmSelectPanel1.pnlSms.Visible = True
            showStudents()
            If strSelStudCont <> gSelectStringId Then
                strSelStudCont = gSelectStringId
                Call loadStudents(strSelStudCont)
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' After printing, the progress controls are hidden and the percentage text is reset. If
    ''' ExportOrPrint throws, only the cursor is restored and the progress controls stay as they
    ''' were.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            Cursor = Cursors.WaitCursor
            ExportOrPrint("P")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as printing, but ExportOrPrint runs in mode "E".
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            Cursor = Cursors.WaitCursor
            ExportOrPrint("E")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Upload stops quietly when isNetwork reports no connection. The S3 client is prepared before
    ''' ExportOrPrint runs in mode "U". The outer handler reports through Err.Description, while the
    ''' inner one uses the exception message.
    ''' </summary>
    Private Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click
        Try
            Try
                If isNetwork() = False Then
                    Exit Sub
                End If

                Cursor = Cursors.WaitCursor
                Call clsAmazonS3.getS3Client()
                ExportOrPrint("U")
                lblProgressPercentage.Visible = False
                lblStudCount.Visible = False
                pgbTermRC.Visible = False
                lblProgressPercentage.Text = "100%"
                Cursor = Cursors.Default
            Catch ex As Exception
                errorTrap(ex.Message, "Item")
                Cursor = Cursors.Default
            End Try
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Dispose()
            Me.Close()
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Without the board logo, the school logo starts at the left edge and spans 18.05 cm. With the
    ''' board logo, it starts at 2.2 cm and spans 16 cm, which leaves room for the board logo's 2.2
    ''' cm default width set below. Numbers assigned to Text are stored as their string form.
    ''' </summary>
    Private Sub btnDefaultValues_Click(sender As Object, e As EventArgs) Handles btnDefaultValues.Click
        Try
            If chkCBSELogo.Checked = False Then
                txtLogoTop.Text = 0
                txtLogoLeft.Text = 0
                txtLogoHeight.Text = 2
                txtLogoWidth.Text = 18.05
            Else
                txtLogoTop.Text = 0
                txtLogoLeft.Text = 2.2
                txtLogoHeight.Text = 2
                txtLogoWidth.Text = 16
            End If
            ' The logo placeholder is set to 2 only when a logo is shown, matching the 2 cm
            ' default logo height. Otherwise its current value is kept.
            If chkCBSELogo.Checked = True Or chkLogo.Checked = True Then
                txtLogoPlaceHolder.Text = 2
            End If

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = 2
            txtCbseLogoWidth.Text = 2.2

            ' The graph and its placeholder row both default to 5 cm, so the chart fills exactly
            ' the row reserved for it.
            txtGraphHeight.Text = 5
            txtGraphHeightPholder.Text = 5
            txtPhotoTop.Text = 0.6
            txtPhotoLeft.Text = 14.5
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5
            txtPhotoHeightWidth.Text = 3
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' When the graph option is enabled, the pattern or colour choice is restored from the saved
    ''' form setting GRAPH_PATTERN. When it is disabled, the current radio choice is kept and only
    ''' locked.
    ''' </summary>
    Private Sub chkGraph_CheckedChanged(sender As Object, e As EventArgs) Handles chkGraph.CheckedChanged
        If chkGraph.Checked = True Then
            txtGraphHeight.Enabled = True
            txtGraphHeightPholder.Enabled = True
            rdbPattern.Enabled = True
            rdbColor.Enabled = True
            If getFormSettings(Me.Name, "GRAPH_PATTERN", conReg, Nothing) = True Then
                rdbPattern.Checked = True
            Else
                rdbColor.Checked = True
            End If
        Else
            txtGraphHeight.Enabled = False
            txtGraphHeightPholder.Enabled = False
            rdbPattern.Enabled = False
            rdbColor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The rank radios are shared with chkShowPercentileRank. They are cleared and disabled only
    ''' when both checkboxes are off. When one checkbox turns on with neither radio set,
    ''' division-wise rank becomes the default.
    ''' </summary>
    Private Sub chkShowRank_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowRank.CheckedChanged
        If chkShowRank.Checked = True Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            If chkShowPercentileRank.Checked = False Then
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False
                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the rank handler. Either checkbox can enable the shared radios.
    ''' </summary>
    Private Sub chkShowPercentileRank_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPercentileRank.CheckedChanged
        If chkShowPercentileRank.Checked = True Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            If chkShowRank.Checked = False Then
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False
                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Grade-only output is limited to one page with no grand total, so the double-page and
    ''' grand-total options are locked off. It also excludes mark-only. Unchecking it unlocks those
    ''' options but leaves them unchecked.
    ''' </summary>
    Private Sub chkGradeOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkGradeOnly.CheckedChanged
        Try
            If chkGradeOnly.Checked = True Then
                chkShowGrandTotal.Enabled = False
                chkShowGrandTotal.Checked = False
                rdbDoublePage.Enabled = False
                rdbDoublePage.Checked = False
                rdbSinglePage.Checked = True
                chkShowMarkOnly.Checked = False
            Else
                chkShowGrandTotal.Enabled = True
                chkShowGrandTotal.Checked = False
                rdbDoublePage.Enabled = True
                rdbDoublePage.Checked = False
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Manual mode shows separate height and width boxes. The other mode shows one size box and a
    ''' choice of which side it applies to.
    ''' </summary>
    Private Sub rdbManualHW_CheckedChanged(sender As Object, e As EventArgs) Handles rdbManualHW.CheckedChanged
        If rdbManualHW.Checked = True Then
            lblManuaelWidth.Visible = True
            lblManualHeight.Visible = True
            txtPhotoHeight.Visible = True
            txtPhotoWidth.Visible = True
            rdbStudentPhotoHeight.Visible = False
            rdbStudentPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = False
        Else
            lblManuaelWidth.Visible = False
            lblManualHeight.Visible = False
            txtPhotoHeight.Visible = False
            txtPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = True
            rdbStudentPhotoHeight.Visible = True
            rdbStudentPhotoWidth.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Proportional sizing uses the single size box instead of separate height and width boxes.
    ''' </summary>
    Private Sub rdbAsPerProportion_CheckedChanged(sender As Object, e As EventArgs) Handles rdbAsPerProportion.CheckedChanged
        If rdbAsPerProportion.Checked = True Then
            txtPhotoHeight.Visible = False
            txtPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = True

        Else
            txtPhotoHeight.Visible = True
            txtPhotoWidth.Visible = True
            txtPhotoHeightWidth.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Grade-only and mark-only exclude each other. Each handler acts only when its box becomes
    ''' checked, so clearing the other box does not trigger an endless chain of events.
    ''' </summary>
    Private Sub chkShowMarkOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowMarkOnly.CheckedChanged
        If chkShowMarkOnly.Checked = True Then
            chkGradeOnly.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Every size field passes its keystrokes through decimalTextBox with the same arguments, so
    ''' all of them accept the same input.
    ''' </summary>
    Private Sub txtRemarksHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtRemarksHeight.KeyPress
        Try
            decimalTextBox(txtRemarksHeight, False, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the scale chosen on the track bar as a percentage of normal size.
    ''' </summary>
    Private Sub trackBar_Scroll(sender As Object, e As EventArgs) Handles trackBar.Scroll
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
    End Sub

    ''' <summary>
    ''' Single-page output sets the print selection to value 1 and locks it. Double-page output sets
    ''' the same value but leaves it open to change.
    ''' </summary>
    Private Sub rdbSinglePage_CheckedChanged(sender As Object, e As EventArgs) Handles rdbSinglePage.CheckedChanged
        cboPrint.SelectedValue = 1
        cboPrint.Enabled = False
    End Sub

    Private Sub rdbDoublePage_CheckedChanged(sender As Object, e As EventArgs) Handles rdbDoublePage.CheckedChanged
        cboPrint.SelectedValue = 1
        cboPrint.Enabled = True
    End Sub

    ''' <summary>
    ''' Best and average exclude each other. Both may be off at the same time.
    ''' </summary>
    Private Sub chkBest_CheckedChanged(sender As Object, e As EventArgs) Handles chkBest.CheckedChanged
        If chkBest.Checked = True Then
            chkAvg.Checked = False
        End If
    End Sub

    Private Sub chkAvg_CheckedChanged(sender As Object, e As EventArgs) Handles chkAvg.CheckedChanged
        If chkAvg.Checked = True Then
            chkBest.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The logo position and size fields are editable only while the school logo is shown.
    ''' </summary>
    Private Sub chkLogo_CheckedChanged(sender As Object, e As EventArgs) Handles chkLogo.CheckedChanged
        If chkLogo.Checked = True Then
            txtLogoHeight.Enabled = True
            txtLogoWidth.Enabled = True
            txtLogoLeft.Enabled = True
            txtLogoTop.Enabled = True
        Else
            txtLogoHeight.Enabled = False
            txtLogoWidth.Enabled = False
            txtLogoLeft.Enabled = False
            txtLogoTop.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the board logo's position and size fields.
    ''' </summary>
    Private Sub chkCBSELogo_CheckedChanged(sender As Object, e As EventArgs) Handles chkCBSELogo.CheckedChanged
        Try
            If chkCBSELogo.Checked = True Then
                txtCbseLogoHeight.Enabled = True
                txtCbseLogoLeft.Enabled = True
                txtCbseLogoTop.Enabled = True
                txtCbseLogoWidth.Enabled = True
            Else
                txtCbseLogoHeight.Enabled = False
                txtCbseLogoLeft.Enabled = False
                txtCbseLogoTop.Enabled = False
                txtCbseLogoWidth.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Tools, best and average apply only to co-scholastic subjects. Turning that option off clears
    ''' and locks all three, so none of them stays on without it.
    ''' </summary>
    Private Sub chkShowCo_Scholastic_Subjects_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowCo_Scholastic_Subjects.CheckedChanged
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            chkShowTools.Enabled = True
            chkBest.Enabled = True
            chkAvg.Enabled = True
        Else
            chkShowTools.Enabled = False
            chkShowTools.Checked = False
            chkBest.Checked = False
            chkBest.Enabled = False
            chkAvg.Checked = False
            chkAvg.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same key filtering as the other size fields. This handler has no error trap of its own.
    ''' </summary>
    Private Sub txtLogoTop_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoTop.KeyPress
        decimalTextBox(txtLogoTop, False, e, 2, False)
    End Sub

    Private Sub txtLogoLeft_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoLeft.KeyPress
        decimalTextBox(txtLogoLeft, False, e, 2, False)
    End Sub

    Private Sub txtLogoHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoHeight.KeyPress
        decimalTextBox(txtLogoHeight, False, e, 2, False)
    End Sub

    Private Sub txtLogoWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoWidth.KeyPress
        decimalTextBox(txtLogoWidth, False, e, 2, False)
    End Sub

    Private Sub txtCbseLogoTop_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCbseLogoTop.KeyPress
        decimalTextBox(txtCbseLogoTop, False, e, 2, False)
    End Sub

    Private Sub txtCbseLogoLeft_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCbseLogoLeft.KeyPress
        decimalTextBox(txtCbseLogoLeft, False, e, 2, False)
    End Sub

    Private Sub txtCbseLogoHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCbseLogoHeight.KeyPress
        decimalTextBox(txtCbseLogoHeight, False, e, 2, False)
    End Sub

    Private Sub txtCbseLogoWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCbseLogoWidth.KeyPress
        decimalTextBox(txtCbseLogoWidth, False, e, 2, False)
    End Sub

    Private Sub txtGraphHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtGraphHeight.KeyPress
        decimalTextBox(txtGraphHeight, False, e, 2, False)

    End Sub

    Private Sub txtGraphHeightPholder_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtGraphHeightPholder.KeyPress
        decimalTextBox(txtGraphHeightPholder, False, e, 2, False)
    End Sub

    Private Sub txtLogoPlaceHolder_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoPlaceHolder.KeyPress
        decimalTextBox(txtLogoPlaceHolder, False, e, 2, False)
    End Sub

End Class
