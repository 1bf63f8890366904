' Writes a grading-scale table onto an Excel worksheet and handles this report-card form's control
' events. printGradeDescription continues from the form-level row cursor xRow, reads
' dtGradeDetails_Scholastic, and reuses the shared rgbColor string for each fill, so callers must
' position xRow first and find it on the last grade row afterwards. The Print, Export and Upload
' buttons all route into ExportOrPrint with a one-letter mode, then hide the progress controls.
' The checkbox handlers enable or disable dependent inputs and keep chkBest and chkAvg mutually
' exclusive, detaching one handler where a cascade of CheckedChanged events would otherwise
' re-check a box.
Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' innerBorderEnd is the column letter that ends both the caption merge and the shaded block.
    ''' Any error closes the application's first workbook, re-enables the student-details controls
    ''' and rethrows with the Err description prefixed, so the caller must not touch the workbook
    ''' afterwards.
    ''' </summary>
    Private Sub printGradeDescription(shxl As Microsoft.Office.Interop.Excel.Worksheet, innerBorderEnd As String)
        On Error GoTo ErrPart
        Dim i As Integer
        Dim xFirstRow As Integer
        Dim xLastRow As Integer
        ' With no grade rows nothing is written and xRow is left unchanged.
        If dtGradeDetails_Scholastic.Rows.Count > 0 Then
            ' Leaves one row gap after earlier content before the caption row.
            xRow += 1
            rgbColor = If(chkShowFillColor.Checked, "231,227,249", "255,255,255")
            setCellValues(shxl, "C" & xRow, innerBorderEnd & xRow, True, False, 10, True, "Grading scale for Scholastic areas : Grades are awarded on a 8-point grading scale as follows -", True, rgbColor, False)
            xRow += 1
            ' The shaded span runs Rows.Count + 1 rows below the current row, covering a spacer
            ' row, the header row and one row per grade; e.g. caption at row 40 with 8 grades
            ' shades rows 41 to 50, with the header at 42 and the grades at 43 to 50.
            If chkShowFillColor.Checked Then
                shxl.Range("C" & xRow, innerBorderEnd & xRow + dtGradeDetails_Scholastic.Rows.Count + 1).Interior.Color = RGB(231, 227, 249)
            Else
                shxl.Range("C" & xRow, innerBorderEnd & xRow + dtGradeDetails_Scholastic.Rows.Count + 1).Interior.Color = RGB(255, 255, 255)
            End If
            xRow += 1
            ' xFirstRow is the header row, the top of the bordered area; xLastRow is 6 or 5,
            ' matching the column number of the table's left edge (F or E), while 13 passed below
            ' matches column M.
            xFirstRow = xRow
            xLastRow = 6
            rgbColor = "177,160,199"    'purple
            If chkShowGradeDescription.Checked = False Then
                setCellValues(shxl, "F" & xRow, "I" & xRow, True, True, 10, True, "MARKS RANGE", True, rgbColor, False)
                setCellValues(shxl, "J" & xRow, "M" & xRow, True, True, 10, True, "GRADE", True, rgbColor, False)
                ' Header cells keep the purple fill; data cells switch back to the same fill used
                ' for the shaded block.
                If chkShowFillColor.Checked Then
                    rgbColor = "231,227,249"
                Else
                    rgbColor = "255,255,255"
                End If

                For i = 0 To dtGradeDetails_Scholastic.Rows.Count - 1
                    xRow += 1
                    ' Only the final table row gets a suffix, "(Failed)" when confirmCourse9Or10
                    ' is set and "(Needs Improvement)" otherwise, the longer suffix using font
                    ' size 10 instead of 11. The range text joins the two columns, so
                    ' MinPercentage 91 and MaxPercentage 100 print as "91-100".
                    If i = dtGradeDetails_Scholastic.Rows.Count - 1 Then

                        setCellValues(shxl, "F" & xRow, "I" & xRow, True, False, 11, True, dtGradeDetails_Scholastic.Rows(i)("MinPercentage") & "-" & dtGradeDetails_Scholastic.Rows(i)("MaxPercentage"), True, rgbColor, False)
                        If confirmCourse9Or10 = True Then
                            setCellValues(shxl, "J" & xRow, "M" & xRow, True, False, 11, True, dtGradeDetails_Scholastic.Rows(i)("GradeName") & " (Failed)", True, rgbColor, False)
                        Else
                            setCellValues(shxl, "J" & xRow, "M" & xRow, True, False, 10, True, dtGradeDetails_Scholastic.Rows(i)("GradeName") & " (Needs Improvement)", True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shxl, "F" & xRow, "I" & xRow, True, False, 11, True, dtGradeDetails_Scholastic.Rows(i)("MinPercentage") & "-" & dtGradeDetails_Scholastic.Rows(i)("MaxPercentage"), True, rgbColor, False)
                        setCellValues(shxl, "J" & xRow, "M" & xRow, True, False, 11, True, dtGradeDetails_Scholastic.Rows(i)("GradeName"), True, rgbColor, False)
                    End If
                Next
            Else
                xLastRow = 5
                setCellValues(shxl, "E" & xRow, "G" & xRow, True, True, 10, True, "MARKS RANGE", True, rgbColor, False)
                setCellValues(shxl, "H" & xRow, "J" & xRow, True, True, 10, True, "GRADE", True, rgbColor, False)
                setCellValues(shxl, "K" & xRow, "M" & xRow, True, True, 10, False, "DESCRIPTION", True, rgbColor, False)

                If chkShowFillColor.Checked Then
                    rgbColor = "231,227,249"
                Else
                    rgbColor = "255,255,255"
                End If

                For i = 0 To dtGradeDetails_Scholastic.Rows.Count - 1
                    xRow += 1
                    If i = dtGradeDetails_Scholastic.Rows.Count - 1 Then
                        setCellValues(shxl, "E" & xRow, "G" & xRow, True, False, 11, True, dtGradeDetails_Scholastic.Rows(i)("MinPercentage") & "-" & dtGradeDetails_Scholastic.Rows(i)("MaxPercentage"), True, rgbColor, False)
                        If confirmCourse9Or10 = True Then
                            setCellValues(shxl, "H" & xRow, "J" & xRow, True, False, 11, True, dtGradeDetails_Scholastic.Rows(i)("GradeName") & " (Failed)", True, rgbColor, False)
                        Else
                            setCellValues(shxl, "H" & xRow, "J" & xRow, True, False, 10, True, dtGradeDetails_Scholastic.Rows(i)("GradeName") & " (Needs Improvement)", True, rgbColor, False)
                        End If
                        ' A null GradeRemarks is written as an empty string so the description
                        ' cell is still merged and filled like the rest of the row.
                        If Not IsDBNull(dtGradeDetails_Scholastic.Rows(i)("GradeRemarks")) Then
                            setCellValues(shxl, "K" & xRow, "M" & xRow, True, False, 11, False, dtGradeDetails_Scholastic.Rows(i)("GradeRemarks"), True, rgbColor, False)
                        Else
                            setCellValues(shxl, "K" & xRow, "M" & xRow, True, False, 11, False, "", True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shxl, "E" & xRow, "G" & xRow, True, False, 11, True, dtGradeDetails_Scholastic.Rows(i)("MinPercentage") & "-" & dtGradeDetails_Scholastic.Rows(i)("MaxPercentage"), True, rgbColor, False)
                        setCellValues(shxl, "H" & xRow, "J" & xRow, True, False, 11, True, dtGradeDetails_Scholastic.Rows(i)("GradeName"), True, rgbColor, False)
                        If Not IsDBNull(dtGradeDetails_Scholastic.Rows(i)("GradeRemarks")) Then
                            setCellValues(shxl, "K" & xRow, "M" & xRow, True, False, 11, False, dtGradeDetails_Scholastic.Rows(i)("GradeRemarks"), True, rgbColor, False)
                        Else
                            setCellValues(shxl, "K" & xRow, "M" & xRow, True, False, 11, False, "", True, rgbColor, False)
                        End If
                    End If

                Next
            End If
            ' Gray borders span from the header row down to the last grade row in xRow.
            rgbColor = "166,166,166"
            xlDrawLines(shxl, xFirstRow, xRow, xLastRow, 13, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If
        Exit Sub
ErrPart:
        ' Workbooks.Item(1) is the first open workbook of the Excel application that owns this
        ' sheet.
        closeExcelWorkBook(shxl.Application, shxl.Application.Workbooks.Item(1))
        toggleControlsInTabStudDetails(Me, True, pgbTermRC, lblProgressPercentage, lblStudCount)

        Throw New Exception("Printing Grade Description method : " & Err.Description)
    End Sub

    Private Sub frmCBSEExactReportCard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Any failure during initialisation is shown through errorTrap instead of stopping the
            ' form from loading.
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Reacts only while cboCourse itself has focus, so selection changes made from code do
            ' not start this reload chain.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboCourse" Then
                ' A Nothing selection does nothing; otherwise division, course confirmation, term
                ' and tabulation data are refreshed in that order.
                If cboCourse.SelectedValue = Nothing Then
                Else
                    fillDivision()
                    getConfirmCourse()
                    fillTerm()
                    newTabulationUsedCourses()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            ' Changing division discards the current student selection.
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
            showStudents()
            ' Students are reloaded only when gSelectStringId differs from the cached
            ' strSelStudCont, so repeated clicks with an unchanged selection skip the reload.
            If (strSelStudCont <> gSelectStringId) Then
                strSelStudCont = gSelectStringId
                loadStudents(strSelStudCont)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Mode "P" prints; the progress label, count and bar are hidden only after
            ' ExportOrPrint returns, and the cursor is reset on both the success and error paths.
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
            ' Mode "E" exports, with the same progress cleanup as printing.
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

    Private Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click
        Try

            Try
                ' When isNetwork returns False the click does nothing and shows no message.
                If isNetwork() = True Then
                    Me.Cursor = Cursors.WaitCursor
                    ' Mode "U" uploads; errors are caught by the inner handler, so the outer one
                    ' only covers failures of the inner error handling itself.
                    ExportOrPrint("U")
                    lblProgressPercentage.Visible = False
                    lblStudCount.Visible = False
                    pgbTermRC.Visible = False
                    lblProgressPercentage.Text = "100%"
                    Me.Cursor = Cursors.Default
                End If
            Catch ex As Exception
                errorTrap(ex.Message, "Item")
                Me.Cursor = Cursors.Default
            End Try

        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            ' refreshForm does the work; any exception is reported through errorTrap.
            refreshForm()
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Dispose runs before Close on the same form.
            Dispose()
            Close()
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub
    Private Sub btnDefaultValues_Click(sender As Object, e As EventArgs) Handles btnDefaultValues.Click
        Try

            ' Without the CBSE logo the school logo starts at left 0 with width 18.05; with it,
            ' the school logo starts at left 2.2, the same value as the CBSE logo width set below,
            ' and narrows to 16.
            If chkCBSELogo.Checked = False Then
                ' Numbers assigned to Text are converted implicitly to strings such as "0" and
                ' "18.05".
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

            ' The placeholder value is set only when at least one logo is shown; otherwise its
            ' current text is kept.
            If chkCBSELogo.Checked = True Or chkLogo.Checked = True Then
                txtLogoPlaceHolder.Text = 2
            End If

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = 2
            txtCbseLogoWidth.Text = 2.2

            txtPhotoTop.Text = 0.6
            txtPhotoLeft.Text = 14.5
            txtPhotoHeight.Text = 2.9
            txtPhotoWidth.Text = 2.5
            txtPhotoHeightWidth.Text = 3

        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub
    Private Sub trackBar_Scroll(sender As Object, e As EventArgs) Handles trackBar.Scroll
        ' Reports the slider value as a percentage, e.g. 80 gives "Reduced to 80% of normal size".
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
    End Sub

    Private Sub chkShowCo_Scholastic_Subjects_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowCo_Scholastic_Subjects.CheckedChanged
        ' Best and Avg are usable only when co-scholastic subjects are shown for a confirmed 9 or
        ' 10 course; checking chkBest there makes its handler uncheck chkAvg.
        If chkShowCo_Scholastic_Subjects.Checked Then
            If confirmCourse9Or10 = True Then
                chkBest.Checked = True
                chkBest.Enabled = True
                chkAvg.Enabled = True
            Else
                ' chkAvg's handler is detached while both boxes are cleared: unchecking chkBest
                ' makes its handler check chkAvg, and without the detach the following uncheck of
                ' chkAvg would re-check chkBest, ending with Best checked.
                RemoveHandler chkAvg.CheckedChanged, AddressOf chkAvg_CheckedChanged
                chkBest.Checked = False
                chkAvg.Checked = False
                AddHandler chkAvg.CheckedChanged, AddressOf chkAvg_CheckedChanged
                chkBest.Enabled = False
                chkAvg.Enabled = False
            End If
        Else
            RemoveHandler chkAvg.CheckedChanged, AddressOf chkAvg_CheckedChanged
            chkBest.Checked = False
            chkAvg.Checked = False
            AddHandler chkAvg.CheckedChanged, AddressOf chkAvg_CheckedChanged
            chkBest.Enabled = False
            chkAvg.Enabled = False
        End If
    End Sub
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

    Private Sub chkBest_CheckedChanged(sender As Object, e As EventArgs) Handles chkBest.CheckedChanged
        ' Unchecking either box checks the other, so while both handlers are attached exactly one
        ' stays checked; the cascade stops because assigning an unchanged Checked value raises no
        ' event.
        If chkBest.Checked = True Then
            chkAvg.Checked = False
        Else
            chkAvg.Checked = True
        End If
    End Sub

    Private Sub chkAvg_CheckedChanged(sender As Object, e As EventArgs) Handles chkAvg.CheckedChanged
        ' Mirror of chkBest_CheckedChanged; the two handlers call each other through the Checked
        ' setters.
        If chkAvg.Checked = True Then
            chkBest.Checked = False
        Else
            chkBest.Checked = True
        End If
    End Sub
    Private Sub chkShowPromotionGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPromotionGrade.CheckedChanged
        ' The saved promotion and overall choices are reloaded from form settings on every toggle,
        ' before the branch below overrides them.
        rdbPromotionGrade.Checked = getFormSettings(Me.Name, "SHOW_PROMOTION_GRADE", conReg, Nothing)
        rdbOverAllGrade.Checked = getFormSettings(Me.Name, "SHOW_OVERALL_GRADE", conReg, Nothing)
        ' When enabled, one of the two grade options must be selected, falling back to overall
        ' grade, and rbnOverall is cleared and locked; when disabled, both are cleared and
        ' rbnOverall becomes the selected, editable option.
        If chkShowPromotionGrade.Checked = True Then
            If rdbPromotionGrade.Checked = False Then
                rdbOverAllGrade.Checked = True
            End If
            rdbPromotionGrade.Enabled = True
            rdbOverAllGrade.Enabled = True
            rbnOverall.Checked = False
            rbnOverall.Enabled = False
        Else
            rdbOverAllGrade.Checked = False
            rdbPromotionGrade.Checked = False
            rdbPromotionGrade.Enabled = False
            rdbOverAllGrade.Enabled = False
            rbnOverall.Checked = True
            rbnOverall.Enabled = True
        End If
    End Sub
End Class
