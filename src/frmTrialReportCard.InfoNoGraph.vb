' Renders a student's personal details as labelled rows on an Excel worksheet, and saves or prints
' a finished workbook. It also wires this report-card form's load, combo-box and button events.
' studPersonalInfoNoGraph writes one label/value row per field from a given start row and returns
' the next free row, so the caller can keep laying out the sheet below it. The course, term and
' division handlers clear or refill dependent lists and data as the user narrows the selection.
' The student button opens a selection panel and reloads students only when the selection string
' has changed.
Imports Microsoft.Office.Interop

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each row puts the label in merged C:D, a colon in E and the value from F, at height 15.
    ''' Starting at row 10: Name 10, Adm.No. 11, Class 12, Class No. 13, D.O.B. 14, guardian 15. A
    ''' "Father" or "Mother" caption adds the other parent on row 16 and returns 17; any other
    ''' caption returns 16.
    ''' </summary>
    Private Function studPersonalInfoNoGraph(shXL As Excel.Worksheet, xRowLeft As Integer, name As String,
                                admno As String, className As String, classNo As String,
                                dob As String, guardCaption As String, gName As String,
                                endCol As String, mName As String, fName As String) As Integer
        Dim cellColor As String = "231, 227, 249"
        ' Shades only the first six rows (xRowLeft to xRowLeft+5); the optional second-parent row
        ' gets its own shading further down.
        shXL.Range("C" & xRowLeft, endCol & xRowLeft + 5).Interior.Color = RGB(231, 227, 249)

        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
        shXL.Cells(xRowLeft, 3).Value = "Name"
        shXL.Cells(xRowLeft, 5).Value = ":"
        shXL.Cells(xRowLeft, 6).Value = name
        ' Only the name spans F:J, giving long names room; the other plain values stay in column F
        ' alone.
        shXL.Range("F" & xRowLeft, "J" & xRowLeft).Merge()
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        xRowLeft = xRowLeft + 1
        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
        shXL.Cells(xRowLeft, 3).Value = "Adm.No."
        shXL.Cells(xRowLeft, 5).Value = ":"
        shXL.Cells(xRowLeft, 6).Value = admno
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        Dim cName As String

        xRowLeft = xRowLeft + 1
        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
        shXL.Cells(xRowLeft, 3).Value = "Class"
        shXL.Cells(xRowLeft, 5).Value = ":"
        shXL.Cells(xRowLeft, 6).Value = className
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        xRowLeft = xRowLeft + 1

        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
        shXL.Cells(xRowLeft, 3).Value = "Class No."
        shXL.Cells(xRowLeft, 5).Value = ":"
        shXL.Cells(xRowLeft, 6).Value = classNo
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        xRowLeft = xRowLeft + 1

        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
        shXL.Cells(xRowLeft, 3).Value = "D.O.B."
        shXL.Cells(xRowLeft, 4).Font.Size = 10
        shXL.Cells(xRowLeft, 5).Value = ":"
        ' Columns F:G take a day/month/year format before setCellValues writes the birth date
        ' there with the same shading colour as the block.
        wbXl.ActiveSheet.Range("F" & xRowLeft, "G" & xRowLeft).NumberFormat = "dd/mm/yyyy ;@"
        setCellValues(shXL, "F" & xRowLeft, "G" & xRowLeft, True, False, 10, False, dob, False, cellColor, False)
        shXL.Cells(xRowLeft, 6).Font.Size = 10
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        xRowLeft = xRowLeft + 1

        ' The comparison ignores case, so "father" or "FATHER" both pick "Father"; anything else,
        ' including an empty caption, is shown as "Guardian".
        If guardCaption.ToUpper = "FATHER" Then
            cName = "Father"
        ElseIf guardCaption.ToUpper = "MOTHER" Then
            cName = "Mother"
        Else
            cName = "Guardian"
        End If

        Dim cultInfo As New System.Globalization.CultureInfo("en-US")
        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
        shXL.Cells(xRowLeft, 3).Value = cName
        shXL.Cells(xRowLeft, 5).Value = ":"
        ' Lowercasing first makes ToTitleCase change all-caps input, so "ABC DEF" becomes "Abc
        ' Def".
        shXL.Cells(xRowLeft, 6).Value = cultInfo.TextInfo.ToTitleCase(cultInfo.TextInfo.ToLower(gName))
        shXL.Range("F" & xRowLeft, "H" & xRowLeft).Merge()
        shXL.Range("F" & xRowLeft, "H" & xRowLeft).WrapText = False

        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        ' When the guardian is one parent, the next row shows the other parent, so both appear; a
        ' "Guardian" caption adds neither.
        If cName = "Father" Then
            xRowLeft = xRowLeft + 1
            shXL.Rows(xRowLeft).RowHeight = 15
            shXL.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
            shXL.Cells(xRowLeft, 3).Value = "Mother"
            shXL.Cells(xRowLeft, 5).Value = ":"
            ' An empty name still produces the labelled row, just with a blank value.
            If mName = "" Then
                shXL.Cells(xRowLeft, 6).Value = ""
            Else
                shXL.Cells(xRowLeft, 6).Value = cultInfo.TextInfo.ToTitleCase(cultInfo.TextInfo.ToLower(mName))
            End If

            shXL.Range("F" & xRowLeft, "H" & xRowLeft).Merge()
            shXL.Range("F" & xRowLeft, "H" & xRowLeft).WrapText = False
            shXL.Range("C" & xRowLeft, endCol & xRowLeft).Interior.Color = RGB(231, 227, 249)
        End If

        If cName = "Mother" Then
            xRowLeft = xRowLeft + 1
            shXL.Rows(xRowLeft).RowHeight = 15
            shXL.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
            shXL.Cells(xRowLeft, 3).Value = "Father"
            shXL.Cells(xRowLeft, 5).Value = ":"
            If fName = "" Then
                shXL.Cells(xRowLeft, 6).Value = ""
            Else
                shXL.Cells(xRowLeft, 6).Value = cultInfo.TextInfo.ToTitleCase(cultInfo.TextInfo.ToLower(fName))
            End If

            shXL.Range("F" & xRowLeft, "H" & xRowLeft).Merge()
            shXL.Range("F" & xRowLeft, "H" & xRowLeft).WrapText = False
            shXL.Range("C" & xRowLeft, endCol & xRowLeft).Interior.Color = RGB(231, 227, 249)
        End If

        ' Moves past the last written row so the returned value is where the caller's next content
        ' can start.
        xRowLeft = xRowLeft + 1


        Return xRowLeft
    End Function


    ''' <summary>
    ''' With toPrint, Excel is shown only for the preview or print, then hidden, and the sheet is
    ''' saved to a temporary file under prnDir; otherwise the user picks where to save.
    ''' </summary>
    Public Sub xlSave(xlApp As Excel.Application,
                        xlBook As Excel.Workbook,
                        xlsheet As Excel.Worksheet,
                        Optional ByVal toPrint As Boolean = False,
                   Optional ByVal previewCaption As String = "",
                   Optional ByVal Showpreview As Boolean = True)
        ' Any runtime error makes execution continue with the next statement, so a failed delete,
        ' print or save does not stop the procedure.
        On Error Resume Next
        Dim xlSD As New SaveFileDialog

        ' Removes a leftover Temp.xls first so the later SaveAs writes to a fresh file.
        If Dir(prnDir & "Temp.xls") <> "" Then Kill(prnDir & "Temp.xls")

        If toPrint = True Then
            xlApp.Visible = True
            xlApp.Application.Caption = previewCaption
            xlApp.ActiveWindow.Caption = ""
            If Showpreview = True Then
                xlBook.PrintPreview(True)
            Else
                xlBook.PrintOut()
            End If

            xlApp.Visible = False
            xlsheet.SaveAs(prnDir & "Temp.xls")
        Else
            With xlSD
                ' The filter is set only for the dialog shown here; the change after ShowDialog
                ' has no effect on that dialog.
                .Filter = "*.xls (Excel)|*.xls"
                .ShowDialog()
                .Filter = "All Files|*.*"
            End With
            xlsheet.SaveAs(xlSD.FileName)
        End If
    End Sub

    Private Sub frmTrialReportCard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' These checks exit unless this combo has focus and holds a value, so changes made
            ' while another control has focus do not refill division, term and course data.
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name <> "cboCourse" Then Exit Sub
            If cboCourse.SelectedValue = Nothing Then Exit Sub
            fillDivision()
            fillTerm()
            newTabulationUsedCourses()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name <> "cboTerm" Then Exit Sub
            If cboTerm.SelectedValue = Nothing Then Exit Sub
            ' A new term clears the assessments and students already loaded, since they belong to
            ' the earlier choice.
            clearAssessments()
            clearStdents()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            ' Unlike the course and term handlers, this one has no focus check and clears on every
            ' selection change.
            clearAssessments()
            clearStdents()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnSelStudents_Click(sender As Object, e As EventArgs) Handles btnSelStudents.Click
        Try
            Cursor = Cursors.WaitCursor
            frmSelectPanel1.BringToFront()
            frmSelectPanel1.pnlSms.Visible = True
            showStudents()

            ' Students are reloaded only when the global selection string differs from the one
            ' last loaded, so the same set is not fetched twice.
            If strSelCont <> gSelectStringId Then
                strSelCont = gSelectStringId
                loadStudents(strSelCont)
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            ' Restores the normal cursor on failure as well, since the success path's reset is
            ' skipped.
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
