Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Amazon.S3
Imports Amazon.S3.Model

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    Private Sub term2GraphSecondPage(ByVal shXL As Excel.Worksheet, ByVal shXL2 As Excel.Worksheet, ByRef xrow As Integer, ByRef xChartRowTerm1 As Long, ByRef xChartRowTerm2 As Long)
        Dim xGraphstartRow As Integer

        Dim xGraphEndRow As Long
        Dim chartGraphRange As Excel.Range
        Dim chartGraph As Excel.Chart
        Dim oChartObjGraph As Excel.ChartObject

        ' strRange is the column letter passed as the end cell of the heading range, so the
        ' heading spans from column C to Q, R or P depending on the tabulation layout.
        Dim strRange As String
        If newTabulation Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                strRange = "Q" 'For Desktop Application
            Else
                strRange = "R" 'For Desktop Application
            End If
        Else
            strRange = "P" 'For Desktop Application
        End If


        ' Despite its name, dblTopPos is the third argument of ChartObjects.Add, which is the
        ' chart width in centimetres. The two rdbPromotionGrade branches differ only in the
        ' single-term 9/10 case, 18.8 against 18.7.
        Dim dblTopPos As Decimal
        If newTabulation Then
            If rdbPromotionGrade.Checked = True Then
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    dblTopPos = 18.8
                Else
                    dblTopPos = 19.65
                End If
            Else
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    dblTopPos = 18.7
                Else
                    dblTopPos = 19.65
                End If
            End If
        Else
            dblTopPos = 18.7
        End If
        ' xrow is moved past the caller's last row before the heading is written, so the heading
        ' lands on a fresh row.
        xrow = xrow + 1
        ' rgbColor is a form-level field holding an "r,g,b" string, and it must be set before each
        ' setCellValues call that passes it.
        If chkShowFillColor.Checked = True Then
            rgbColor = "253,203,61"
        Else
            rgbColor = "255,255,255"
        End If
        setCellValues(shXL, "C" & xrow, strRange & xrow, True, True, 10, False, "Term 2- OverAll", False, rgbColor, False)
        ' The next row becomes the placeholder the chart sits on. Its height comes from
        ' txtGraphHeightPholder in centimetres. Val of non-numeric text gives 0, which gives a
        ' zero-height row.
        xrow = xrow + 1
        If chkShowFillColor.Checked = True Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255,255,255"
        End If
        shXL.Rows(xrow).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))
        imgNo = imgNo + 1

        ' The start row is the header row, so the chart range takes in the series names written in
        ' G to I.
        xGraphstartRow = xChartRowTerm2


        ' F is left empty in the header row, and Excel then reads row one of the range as series
        ' names and column F as category labels. This gives three series: class average, class top
        ' and the student.
        shXL2.Cells(xChartRowTerm2, 7).Value = "Class Avg. %"
        shXL2.Cells(xChartRowTerm2, 8).Value = "Class Top %"
        shXL2.Cells(xChartRowTerm2, 9).Value = "Student %"

        For i As Integer = 0 To dtGraphTerm2.Rows.Count - 1
            xChartRowTerm2 = xChartRowTerm2 + 1
            shXL2.Cells(xChartRowTerm2, 6).Value = dtGraphTerm2.Rows(i).Item("SubjectName")
            shXL2.Cells(xChartRowTerm2, 7).Value = dtGraphTerm2.Rows(i).Item("AvgPer")
            shXL2.Cells(xChartRowTerm2, 8).Value = dtGraphTerm2.Rows(i).Item("MaxPer")
            shXL2.Cells(xChartRowTerm2, 9).Value = dtGraphTerm2.Rows(i).Item("MarkInPer")

        Next

        ' Pads a short subject list with blank rows. For n subjects below five, the loop runs from
        ' n-1 to 3. For example, 3 subjects give rows 2..3, which is 2 blank rows, so the range
        ' holds 5 rows under the header. Five or more subjects get no padding.
        Dim xrowIndex As Integer = dtGraphTerm2.Rows.Count - 1

        ' With no subjects at all, xrowIndex is -1 and the loop runs from -1 to 3, writing 5 blank
        ' rows so the chart still has a range. With 4 subjects it writes 1 blank row.
        If xrowIndex < 4 Then
            For ro As Integer = xrowIndex To 3
                xChartRowTerm2 = xChartRowTerm2 + 1
                shXL2.Cells(xChartRowTerm2, 6).Value = ""
                shXL2.Cells(xChartRowTerm2, 7).Value = ""
                shXL2.Cells(xChartRowTerm2, 8).Value = ""
                shXL2.Cells(xChartRowTerm2, 9).Value = ""
            Next
        End If

        ' The end row is the last row written, whether it holds data or padding.
        xGraphEndRow = xChartRowTerm2
        ' One extra row is skipped, so the next chart's block on shXL2 starts after a blank gap.
        xChartRowTerm2 = xChartRowTerm2 + 1

        ' The left edge is fixed at 0.5 cm and the top is aligned with the placeholder row's top
        ' in column C. The height comes from txtGraphHeight, independent of the placeholder row.
        ' If the chart is taller than that row, it overlaps the rows below it.
        oChartObjGraph = shXL.ChartObjects.Add(appXL.CentimetersToPoints(Val(0.5)), shXL.Cells(xrow, 3).Top, appXL.CentimetersToPoints(Val(dblTopPos)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
        chartGraph = oChartObjGraph.Chart

        chartGraphRange = shXL2.Range("F" & xGraphstartRow, "I" & xGraphEndRow)
        chartGraph.SetSourceData(Source:=chartGraphRange)
        chartGraph.ChartType = Excel.XlChartType.xlColumnClustered


        Dim xaxis As Microsoft.Office.Interop.Excel.Axis
        ' The value axis is fixed at 0 to 100. This keeps every student's chart on the same
        ' percentage scale instead of Excel auto-scaling each one to its own data.
        xaxis = CType(oChartObjGraph.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary), Microsoft.Office.Interop.Excel.Axis)
        xaxis.MinimumScale = 0
        xaxis.MaximumScale = 100
        ' In pattern mode all three series share one colour and are told apart by their hatch. In
        ' colour mode the series keep Excel's default fills.
        If rdbPattern.Checked = True Then
            ' Formatting is applied only when subject rows exist. An all-blank padding range may
            ' not produce the three series being indexed here.
            If dtGraphTerm2.Rows.Count > 0 Then
                chartGraph.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                chartGraph.SeriesCollection(1).Interior.Pattern = XlPattern.xlPatternLightUp
                chartGraph.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                chartGraph.SeriesCollection(2).Interior.Pattern = XlPattern.xlPatternLightVertical
                chartGraph.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                chartGraph.SeriesCollection(3).Interior.Pattern = XlPattern.xlPatternSemiGray75
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any exception from init is reported through errorTrap with its message instead of escaping
    ''' the Load event.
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
            ' The handler reacts only while the combo itself has focus. Changes to the selection
            ' made in code while focus is elsewhere therefore do not trigger the reloads.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' When no value is selected, the four dependent loads are skipped. Otherwise
                    ' they always run in this order.
                    If cboCourse.SelectedValue <> Nothing Then
                        fillDivision()
                        getConfirmCourse()
                        fillTerm()
                        newTabulationUsedCourses()
                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            ' Changing the division runs clearStdents, so a student selection made for the
            ' previous division is not reused.
            clearStdents()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnSelStudents_Click(sender As Object, e As EventArgs) Handles btnSelStudents.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            frmSelectPanel1.BringToFront()
            frmSelectPanel1.pnlSms.Visible = True
            Call showStudents()
            ' loadStudents runs only when gSelectStringId differs from the cached strSelStudCont.
            ' Reopening the panel with an unchanged selection skips the reload.
            If strSelStudCont <> gSelectStringId Then
                strSelStudCont = gSelectStringId
                Call loadStudents(strSelStudCont)
            End If
            ' The cursor is restored on both the success path and the error path.
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            ' "P" selects the print path of ExportOrPrint. Afterwards the progress controls are
            ' hidden and the percentage text is set to "100%".
            ExportOrPrint("P")

            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' "E" selects the export path. The post-run cleanup is identical to the print handler.
            ExportOrPrint("E")

            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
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
            Me.Dispose()
            Me.Close()
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub btnDefaultValues_Click(sender As Object, e As EventArgs) Handles btnDefaultValues.Click
        Try
            ' The defaults depend on the CBSE logo. When it is shown, the main logo starts 2.2
            ' from the left, which is the CBSE logo's default width set below. Its width shrinks
            ' from 18.05 to 16.
            If Not chkCBSELogo.Checked Then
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

            ' The logo placeholder is reset to 2 only when at least one logo is enabled. Otherwise
            ' its current value is left as it is.
            If chkCBSELogo.Checked = True Or chkLogo.Checked = True Then
                txtLogoPlaceHolder.Text = 2
            End If

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = 2
            txtCbseLogoWidth.Text = 2.2

            ' Graph height and placeholder height get the same default. term2GraphSecondPage turns
            ' both into centimetres, so the chart exactly fills its reserved row.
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

    ''' <summary>
    ''' Enabling the graph restores the saved GRAPH_PATTERN preference: True selects the pattern
    ''' style and anything else selects colour. Disabling only greys out the options and keeps the
    ''' current choice.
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
    ''' This handler and chkShowPercentileRank_CheckedChanged share the two rank-scope radio
    ''' buttons. The buttons stay enabled while either checkbox is checked, and default to
    ''' division-wise when neither is chosen. They are cleared and disabled only once both
    ''' checkboxes are unchecked.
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
    ''' This mirrors chkShowRank_CheckedChanged with the two checkboxes swapped. For example,
    ''' unchecking percentile rank while rank stays checked leaves the scope selection untouched.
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
    ''' Grade-only forces single-page output and clears mark-only, keeping the two options
    ''' exclusive. Setting rdbSinglePage.Checked runs its handler, which locks cboPrint. Turning
    ''' grade-only off re-enables the options but leaves grand total and double page unchecked.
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
    ''' Manual sizing shows the separate height and width boxes. Any other choice shows the single
    ''' size box with its height/width selector.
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
    ''' Both photo-size handlers run when the selection moves between their radio buttons. The
    ''' combined result decides which size boxes end up visible.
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
    ''' Only the checking direction is enforced here; the grade-only handler clears this box from
    ''' the other side.
    ''' </summary>
    Private Sub chkShowMarkOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowMarkOnly.CheckedChanged
        If chkShowMarkOnly.Checked = True Then
            chkGradeOnly.Checked = False

        End If
    End Sub

    Private Sub txtRemarksHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtRemarksHeight.KeyPress
        Try
            ' This uses the same decimalTextBox call as the other numeric size boxes below.
            decimalTextBox(txtRemarksHeight, False, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub trackBar_Scroll(sender As Object, e As EventArgs) Handles trackBar.Scroll
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
    End Sub

    Private Sub rdbSinglePage_CheckedChanged(sender As Object, e As EventArgs) Handles rdbSinglePage.CheckedChanged
        ' The handler does not test Checked, so it runs both when this button is checked and when
        ' it is unchecked. In both cases it resets cboPrint to 1.
        cboPrint.SelectedValue = 1
        cboPrint.Enabled = False


    End Sub
    Private Sub rdbDoublePage_CheckedChanged(sender As Object, e As EventArgs) Handles rdbDoublePage.CheckedChanged
        ' This also runs on both transitions. It resets cboPrint to 1 and leaves it selectable.
        cboPrint.SelectedValue = 1
        cboPrint.Enabled = True


    End Sub

    ''' <summary>
    ''' chkBest and chkAvg are kept exclusive. Checking one clears the other, and both may be left
    ''' unchecked.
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
    ''' Logo position and size can be edited only while the logo is enabled. Values stay in place
    ''' while the boxes are disabled.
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
    ''' Turning off co-scholastic subjects unchecks and disables tools, best and average. Turning it
    ''' back on re-enables them without restoring their previous state.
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
    ''' Each KeyPress handler from here on applies the same decimalTextBox filter with identical
    ''' arguments to its own box.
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

    Private Sub btnUploadToeSSOnline_Click(sender As Object, e As EventArgs) Handles btnUploadToeSSOnline.Click
        Try
            ' The upload is skipped silently when isNetwork reports no network, and it stops when
            ' isValidUpload fails.
            If isNetwork() = True Then
                If isValidUpload() = False Then Exit Sub
                ' The stored parameter is compared with a fixed value. On a match, upload starts
                ' at once. Otherwise the login dialog opens, with strFormName identifying this
                ' form in both paths.
                If getParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", conReg, Nothing) = "z†‰‰|z‹" Then
                    frmUserLogin.strFormName = Me.Name
                    upload()
                Else
                    frmUserLogin.strFormName = Me.Name
                    frmUserLogin.BringToFront()
                    frmUserLogin.ShowDialog()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' upload is Public, unlike the event handlers. getS3Client is called before ExportOrPrint runs
    ''' in the "eSSOnline" mode. The cursor is reset after errorTrap when the call fails.
    ''' </summary>
    Public Sub upload()
        Try
            Me.Cursor = Cursors.WaitCursor
            Call clsAmazonS3.getS3Client()
            ExportOrPrint("eSSOnline")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try

    End Sub

End Class
