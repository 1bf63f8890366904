' Event handlers for the criteria mark-entry grid. They paint grouped tool and criterion captions
' over the column headers, recolour rows as the user moves between them, and attach input handlers
' to each editing control. When a grade combo box changes, the handlers recompute the tool-level
' and overall grades. The handlers share the form's dtTools, dtCriterias, dt, flagDelete,
' entryMethod, colIndex, grandColIndexList, editColIndexList and valueChanged state.
' EditingControlShowing is the step that subscribes EditingComboTax_SelectedIndexChanged, so grade
' recalculation runs only after the grid has shown a combo editing control.
Imports eSSOnline.Common
Imports eSSOnline.Common.DB

Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Draws each tool's name across the header cells of all its columns. Where the tool has
    ''' criteria, it also draws each criterion's name above that criterion's own column(s). Both
    ''' captions are painted over the grid's normal header text. There are three layouts: part 1,
    ''' marks entry ("M"), and everything else. They differ in how many columns a criterion caption
    ''' spans and where it sits vertically.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles dgvCriteriaMarkEntry.Paint
        Try
            Dim startColIndex As Integer
            Dim criteriaColIndex As Integer
            Dim colSpan As Integer = 0
            Dim strText As String
            Dim strFormat As New StringFormat()
            Dim width As Integer
            Dim rowSpan As Integer
            ' Centres captions both ways inside the merged rectangle, so a caption spanning
            ' several columns sits in the middle of the group.
            strFormat.Alignment = StringAlignment.Center
            strFormat.LineAlignment = StringAlignment.Center
            ' Tool groups are laid out left to right from column 4, in dtTools row order.
            ' startColIndex advances by each tool's NoOfColumns, so the captions assume the tools'
            ' columns are contiguous and in that order.
            startColIndex = 4
            ' Nothing is painted unless flagDelete is 1 and a part has been chosen (cboPart.Tag
            ' set); otherwise the grid shows its ordinary headers.
            If flagDelete = 1 Then
                If cboPart.Tag <> Nothing Then
                    ' Part 1 layout: each criterion caption covers one column and sits at a fixed
                    ' offset 20 pixels below the header top.
                    If cboPart.Tag = gcnstPart1Id Then
                        If dtTools.Rows.Count > 0 Then
                            For Each row In dtTools.Rows
                                Dim dtToolCriteria As New DataTable
                                Dim dRow() As DataRow
                                ' Criteria belong to a tool through CourseSubjectTrialToolId; the
                                ' id is concatenated into the filter expression, so it must be
                                ' numeric.
                                dRow = dtCriterias.Select("CourseSubjectTrialToolId = " & row("CourseSubjectTrialToolId"))
                                If dRow.Length > 0 Then
                                    For Each dr As DataRow In dRow
                                        strText = dr("CriteriaName")
                                        criteriaColIndex = dr("ColIndex")
                                        colSpan = 1
                                        ' Row index -1 makes GetCellDisplayRectangle return the
                                        ' column header cell; only its X and height are kept,
                                        ' because the width is replaced by the summed width below.
                                        Dim r3 As Rectangle = dgvCriteriaMarkEntry.GetCellDisplayRectangle(criteriaColIndex, -1, True)
                                        Dim w As Integer = 0
                                        ' The criterion band starts 20 pixels below the header top
                                        ' regardless of header height, leaving the strip above it
                                        ' for the tool caption.
                                        r3.Y = 20
                                        For i As Integer = 0 To colSpan - 1
                                            w += dgvCriteriaMarkEntry.GetCellDisplayRectangle(criteriaColIndex + i, -1, True).Width
                                        Next
                                        ' Shifting one pixel right and down and trimming two from
                                        ' the width keeps the grid's own header borders visible
                                        ' around the painted block.
                                        r3.X += 1
                                        r3.Y += 1
                                        r3.Width = w - 2
                                        ' The criterion caption takes half the header height less
                                        ' 4; with a 60-pixel header it is 26 pixels tall, from Y
                                        ' 21 to 47.
                                        r3.Height = (r3.Height / 2) - 4
                                        Using cellBorderPen As New Pen(SystemColors.ActiveBorder)
                                            e.Graphics.DrawLine(cellBorderPen, r3.X, r3.Bottom, r3.Right, r3.Bottom)
                                        End Using
                                        Using backBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.BackColor), foreBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor)
                                            e.Graphics.FillRectangle(backBrush, r3)
                                            e.Graphics.DrawString(strText, dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.Font, foreBrush, r3, strFormat)
                                        End Using
                                    Next
                                    ' rowSpan records whether the tool caption must leave room for
                                    ' criterion captions (1) or may extend down over the empty
                                    ' band (2).
                                    rowSpan = 1
                                Else
                                    rowSpan = 2
                                End If

                                strText = row("ToolName")
                                colSpan = row("NoOfColumns")
                                ' Starts from the header cell of the tool's first column; the
                                ' widths of all NoOfColumns columns are then summed so one caption
                                ' covers the whole group.
                                Dim r2 As Rectangle = dgvCriteriaMarkEntry.GetCellDisplayRectangle(startColIndex, -1, True)
                                width = 0
                                For i As Integer = 0 To colSpan - 1
                                    width += dgvCriteriaMarkEntry.GetCellDisplayRectangle(startColIndex + i, -1, True).Width
                                Next
                                r2.X += 1
                                r2.Y += 1
                                r2.Width = width - 2
                                ' With a 60-pixel header, a tool without criteria gets 60/3 + 60/2
                                ' - 4 = 46 pixels; a tool with criteria gets 60/3 - 4 = 16 pixels,
                                ' staying above the criterion band that begins at Y 21.
                                r2.Height = IIf(rowSpan = 2, (r2.Height / 3 + r2.Height / 2), r2.Height / 3) - 4
                                Using backBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.BackColor), foreBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor)
                                    e.Graphics.FillRectangle(backBrush, r2)
                                    Using cellBorderPen As New Pen(SystemColors.ActiveBorder)
                                        e.Graphics.DrawLine(cellBorderPen, r2.Left, r2.Bottom, r2.Right, r2.Bottom)
                                    End Using
                                    e.Graphics.DrawString(strText, dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.Font, foreBrush, r2, strFormat)
                                End Using
                                ' Moves to the first column of the next tool; an incorrect
                                ' NoOfColumns would shift every later caption.
                                startColIndex += colSpan
                            Next
                        End If
                    Else
                        ' Marks-entry layout: identical to part 1, except each criterion caption
                        ' spans three columns starting at its ColIndex.
                        If entryMethod = "M" Then
                            If dtTools.Rows.Count > 0 Then
                                For Each row In dtTools.Rows
                                    Dim dtToolCriteria As New DataTable
                                    Dim dRow() As DataRow
                                    dRow = dtCriterias.Select("CourseSubjectTrialToolId = " & row("CourseSubjectTrialToolId"))
                                    If dRow.Length > 0 Then
                                        For Each dr As DataRow In dRow
                                            strText = dr("CriteriaName")
                                            criteriaColIndex = dr("ColIndex")
                                            ' Three columns per criterion here, against one in the
                                            ' other layouts.
                                            colSpan = 3
                                            Dim r3 As Rectangle = dgvCriteriaMarkEntry.GetCellDisplayRectangle(criteriaColIndex, -1, True)
                                            Dim w As Integer = 0
                                            r3.Y = 20
                                            For i As Integer = 0 To colSpan - 1
                                                w += dgvCriteriaMarkEntry.GetCellDisplayRectangle(criteriaColIndex + i, -1, True).Width
                                            Next
                                            r3.X += 1
                                            r3.Y += 1
                                            r3.Width = w - 2
                                            r3.Height = (r3.Height / 2) - 4
                                            Using cellBorderPen As New Pen(SystemColors.ActiveBorder)
                                                e.Graphics.DrawLine(cellBorderPen, r3.X, r3.Bottom, r3.Right, r3.Bottom)
                                            End Using
                                            Using backBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.BackColor), foreBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor)
                                                e.Graphics.FillRectangle(backBrush, r3)
                                                e.Graphics.DrawString(strText, dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.Font, foreBrush, r3, strFormat)
                                            End Using
                                        Next
                                        rowSpan = 1
                                    Else
                                        rowSpan = 2
                                    End If

                                    strText = row("ToolName")
                                    colSpan = row("NoOfColumns")
                                    Dim r2 As Rectangle = dgvCriteriaMarkEntry.GetCellDisplayRectangle(startColIndex, -1, True)
                                    width = 0
                                    For i As Integer = 0 To colSpan - 1
                                        width += dgvCriteriaMarkEntry.GetCellDisplayRectangle(startColIndex + i, -1, True).Width
                                    Next
                                    r2.X += 1
                                    r2.Y += 1
                                    r2.Width = width - 2
                                    r2.Height = IIf(rowSpan = 2, (r2.Height / 3 + r2.Height / 2), r2.Height / 3) - 4
                                    Using backBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.BackColor), foreBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor)
                                        e.Graphics.FillRectangle(backBrush, r2)
                                        Using cellBorderPen As New Pen(SystemColors.ActiveBorder)
                                            e.Graphics.DrawLine(cellBorderPen, r2.Left, r2.Bottom, r2.Right, r2.Bottom)
                                        End Using
                                        e.Graphics.DrawString(strText, dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.Font, foreBrush, r2, strFormat)
                                    End Using
                                    startColIndex += colSpan
                                Next
                            End If
                        Else
                            ' Remaining layout: criterion captions fill the lower half of the
                            ' header, and rowSpan is used the other way round, as a divisor of the
                            ' tool caption's height.
                            If dtTools.Rows.Count > 0 Then
                                For Each row In dtTools.Rows
                                    Dim dtToolCriteria As New DataTable
                                    Dim dRow() As DataRow
                                    dRow = dtCriterias.Select("CourseSubjectTrialToolId = " & row("CourseSubjectTrialToolId"))
                                    If dRow.Length > 0 Then
                                        For Each dr As DataRow In dRow
                                            strText = dr("CriteriaName")
                                            criteriaColIndex = dr("ColIndex")
                                            colSpan = 1
                                            Dim r3 As Rectangle = dgvCriteriaMarkEntry.GetCellDisplayRectangle(criteriaColIndex, -1, True)
                                            Dim w As Integer = 0
                                            ' Integer division places the criterion band at the
                                            ' header's vertical midpoint; a 60-pixel header puts
                                            ' it at Y 30 (31 after the inset).
                                            r3.Y += r3.Height \ 2
                                            For i As Integer = 0 To colSpan - 1
                                                w += dgvCriteriaMarkEntry.GetCellDisplayRectangle(criteriaColIndex + i, -1, True).Width
                                            Next
                                            r3.X += 1
                                            r3.Y += 1
                                            r3.Width = w - 2
                                            r3.Height = (r3.Height / 2) - 4
                                            Using cellBorderPen As New Pen(SystemColors.ActiveBorder)
                                                e.Graphics.DrawLine(cellBorderPen, r3.X, r3.Bottom, r3.Right, r3.Bottom)
                                            End Using
                                            Using backBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.BackColor), foreBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor)
                                                e.Graphics.FillRectangle(backBrush, r3)
                                                e.Graphics.DrawString(strText, dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.Font, foreBrush, r3, strFormat)
                                            End Using
                                        Next
                                        ' Here rowSpan 2 means criteria exist, so the tool caption
                                        ' is limited to the upper half.
                                        rowSpan = 2
                                    Else
                                        rowSpan = 1
                                    End If

                                    strText = row("ToolName")
                                    colSpan = row("NoOfColumns")
                                    Dim r2 As Rectangle = dgvCriteriaMarkEntry.GetCellDisplayRectangle(startColIndex, -1, True)
                                    width = 0
                                    For i As Integer = 0 To colSpan - 1
                                        width += dgvCriteriaMarkEntry.GetCellDisplayRectangle(startColIndex + i, -1, True).Width
                                    Next
                                    r2.X += 1
                                    r2.Y += 1
                                    r2.Width = width - 2
                                    ' With a 60-pixel header, a tool with criteria is 60/2 - 4 =
                                    ' 26 pixels tall; a tool without criteria is 60/1 - 4 = 56
                                    ' pixels and covers the whole header.
                                    r2.Height = (r2.Height / rowSpan) - 4
                                    Using cellBorderPen As New Pen(SystemColors.ActiveBorder)
                                        e.Graphics.DrawLine(cellBorderPen, r2.Left, r2.Bottom, r2.Right, r2.Bottom)
                                    End Using
                                    Using backBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.BackColor), foreBrush As New SolidBrush(dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor)
                                        e.Graphics.FillRectangle(backBrush, r2)
                                        e.Graphics.DrawString(strText, dgvCriteriaMarkEntry.ColumnHeadersDefaultCellStyle.Font, foreBrush, r2, strFormat)
                                    End Using
                                    startColIndex += colSpan
                                Next
                            End If
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            ' Any exception during painting is reported through errorTrap instead of leaving the
            ' handler.
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Restores the default colouring of the row the user has just left; rows 0 to 2 are excluded
    ''' and keep their own appearance.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCriteriaMarkEntry.RowLeave
        Try
            If e.RowIndex > 2 Then
                rowDefaultColor(e.RowIndex)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Highlights the newly current row once the grid is in its loaded state (flagDelete not 0).
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCriteriaMarkEntry.SelectionChanged
        Try
            If flagDelete <> 0 Then
                Dim SelectedRow As Integer = dgvCriteriaMarkEntry.CurrentRow.Index
                ' Rows 0 and 1 are never highlighted; row 0 holds each column's
                ' CourseSubjectTrialToolId, which the grade handler reads.
                If Not SelectedRow = -1 And SelectedRow <> 0 And Not SelectedRow = 1 Then
                    SetSelectionColor(SelectedRow)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Attaches input handlers to the control the grid shows for editing a cell. The grid reuses
    ''' editing controls between cells, so handlers are detached before being attached again.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvCriteriaMarkEntry.EditingControlShowing
        Try
            ' In marks-entry mode, cells in these columns are edited as text, and the editing
            ' control is cast to a TextBox.
            If (dgvCriteriaMarkEntry.CurrentCell.ColumnIndex > 4 Or dgvCriteriaMarkEntry.CurrentCell.ColumnIndex <= colIndex) And entryMethod = "M" Then
                Dim textbox As System.Windows.Forms.TextBox = CType(e.Control, System.Windows.Forms.TextBox)
                ' Removing before adding keeps exactly one subscription per event. Without this,
                ' each edit on the reused text box would stack another copy of each handler.
                RemoveHandler textbox.KeyPress, AddressOf dgvTxbx_Decimal
                RemoveHandler textbox.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                RemoveHandler textbox.Leave, AddressOf dgvTxbx_CheckDot
                textbox.ReadOnly = False
                AddHandler textbox.KeyPress, AddressOf dgvTxbx_Decimal
                AddHandler textbox.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                AddHandler textbox.Leave, AddressOf dgvTxbx_CheckDot
                ' Limits a typed mark to six characters.
                textbox.MaxLength = 6
            ElseIf TypeOf e.Control Is ComboBox Then
                Dim comboTaxCode As New ComboBox
                comboTaxCode = CType(e.Control, ComboBox)
                comboTaxCode.Name = "Grade"
                comboTaxCode.DropDownStyle = ComboBoxStyle.DropDownList
                ' Same remove-then-add pattern, so a grade change triggers the recalculation only
                ' once.
                RemoveHandler comboTaxCode.SelectedIndexChanged, AddressOf EditingComboTax_SelectedIndexChanged
                comboTaxCode.DropDownStyle = ComboBoxStyle.DropDownList
                AddHandler comboTaxCode.SelectedIndexChanged, AddressOf EditingComboTax_SelectedIndexChanged
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates derived grades when the user picks a grade. First it averages grade points
    ''' across the current tool's criterion columns and writes that tool's resulting grade. Then it
    ''' averages across the grand-total columns and writes the overall grade. Each average is
    ''' rounded up to a whole grade point and mapped back to a grade through the grade table.
    ''' </summary>
    Private Sub EditingComboTax_SelectedIndexChanged(sender As Object, e As EventArgs)
        With dgvCriteriaMarkEntry
            Dim gradeId As Integer
            Dim noOfColumns As Integer = 0
            Dim noOfRows As Integer = 0
            Dim dRow() As DataRow
            Dim grandTotal As Integer = 0
            Dim selectedComboTaxCodeCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
            Dim targetGradeComboBox As New ComboBox
            Dim gradeCode As Decimal
            Dim totalGradeCode As Decimal = 0
            Dim grandCol As Integer

            ' Reloads the grade table into the shared dt before every recalculation, so the
            ' lookups below use the grades getGrade currently returns.
            dt = getGrade(Nothing)
            ' SelectedValue is Nothing, or a DataRowView, while a combo box is still being bound;
            ' such events are ignored so no recalculation runs on a half-bound list.
            If IsNothing(CType(sender, ComboBox).SelectedValue) = False Then
                If TypeOf CType(sender, ComboBox).SelectedValue Is DataRowView = False Then
                    ' -99999 marks "no grade"; such a selection adds no points, but the averages
                    ' below are still recomputed.
                    If Not CType(sender, ComboBox).SelectedValue = -99999 Then
                        dRow = dt.Select("GradeId=" & CType(sender, ComboBox).SelectedValue)
                        If dRow.Count > 0 Then
                            ' The edited cell's value is not committed yet, so its points come
                            ' from SelectedValue here; the loops below skip the current column for
                            ' the same reason.
                            If grandColIndexList.Contains(.CurrentCell.ColumnIndex) Then
                                grandTotal += dRow(0)("GradePoint")
                            End If
                            totalGradeCode += dRow(0)("GradePoint")
                        End If
                    End If

                    ' The tool's summary entry in dtCriterias has CourseSubjectToolCriteriaId -1.
                    ' Its ColIndex, kept in noOfRows, is the column where the tool grade name
                    ' goes; the grade id goes in the next column.
                    dRow = dtCriterias.Select("CourseSubjectTrialToolId=" & .Rows(0).Cells(.CurrentCell.ColumnIndex).Value & " And CourseSubjectToolCriteriaId=" & -1L)
                    If dRow.Count > 0 Then
                        noOfRows = dRow(0)("ColIndex")
                        dRow = dtTools.Select("CourseSubjectTrialToolId=" & .Rows(0).Cells(.CurrentCell.ColumnIndex).Value)
                        ' The tool's first column comes from dtTools, so columns startCol through
                        ' noOfRows - 1 are that tool's criterion grade cells.
                        Dim startCol As Integer = dRow(0)("ColIndex")
                        For i = startCol To noOfRows - 1

                            ' Reads the committed grade id of every other criterion cell in the
                            ' tool and adds its grade points.
                            If i <> .CurrentCell.ColumnIndex Then
                                gradeId = CType(CType(.CurrentRow.Cells(i), DataGridViewComboBoxCell).Value, Integer)
                                If gradeId <> -99999 Then
                                    dRow = dt.Select("GradeId=" & gradeId)
                                    If dRow.Count > 0 Then
                                        totalGradeCode += dRow(0)("GradePoint")
                                    End If
                                End If
                            End If
                            ' Every column is counted, including blanks, so an empty criterion
                            ' lowers the average as a zero.
                            noOfColumns += 1
                        Next

                        ' Example: points 3 and 4 with one blank give 7 / 3 = 2.33. This has a
                        ' fraction, so it is raised to 3, and the grade whose GradePoint is 3 is
                        ' written.
                        If Not totalGradeCode = 0 Then
                            gradeCode = totalGradeCode / noOfColumns
                            If gradeCode = 0 Or gradeCode - Int(gradeCode) > 0 Then
                                gradeCode = Int(gradeCode) + 1
                            End If
                            ' If no grade has exactly the rounded point value, the tool result
                            ' cells are left unchanged.
                            dRow = dt.Select("GradePoint=" & gradeCode)
                            If dRow.Count > 0 Then
                                .CurrentRow.Cells(noOfRows).Value = dRow(0)("GradeName")
                                .CurrentRow.Cells(noOfRows + 1).Value = dRow(0)("GradeId")
                            End If
                        ElseIf noOfRows <> 0 And totalGradeCode = 0 Then
                            .CurrentRow.Cells(noOfRows).Value = Nothing
                            .CurrentRow.Cells(noOfRows + 1).Value = -99999
                        End If
                    End If

                    ' Overall grade: columns 4 to colIndex that appear in grandColIndexList are
                    ' averaged. grandCol counts each of them, including the current one and
                    ' blanks.
                    For col = 4 To colIndex
                        If grandColIndexList.Contains(col) Then
                            grandCol += 1
                            If col <> .CurrentCell.ColumnIndex Then
                                ' Columns in editColIndexList are combo cells whose value is the
                                ' grade id. Other grand columns are computed results, and their
                                ' grade id sits in the next column.
                                If editColIndexList.Contains(col) Then
                                    gradeId = CType(CType(.CurrentRow.Cells(col), DataGridViewComboBoxCell).Value, Integer)
                                    If gradeId <> -99999 Then
                                        dRow = dt.Select("GradeId=" & gradeId)
                                        If dRow.Count > 0 Then
                                            grandTotal += dRow(0)("GradePoint")
                                        End If
                                    End If
                                Else
                                    ' If that computed column is the tool result just written,
                                    ' this reads the updated id, because the tool result is
                                    ' written before this loop.
                                    If .CurrentRow.Cells(col + 1).Value <> -99999 Then
                                        gradeId = .CurrentRow.Cells(col + 1).Value
                                        dRow = dt.Select("GradeId=" & gradeId)
                                        If dRow.Count > 0 Then
                                            grandTotal += dRow(0)("GradePoint")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' Example: grand columns with points 5 (current), 4 and blank give 9 / 3 = 3.
                    ' This is a whole number, so grade point 3 is looked up unchanged.
                    If Not grandTotal = 0 Then
                        gradeCode = grandTotal / grandCol
                        If gradeCode = 0 Or gradeCode - Int(gradeCode) > 0 Then
                            gradeCode = Int(gradeCode) + 1
                        End If
                        dRow = dt.Select("GradePoint=" & gradeCode)

                        If dRow.Count > 0 Then
                            ' The overall grade is stored id first, then name, at colIndex + 3 and
                            ' + 4, which is the reverse of the tool result columns.
                            .CurrentRow.Cells(colIndex + 3).Value = dRow(0)("GradeId")
                            .CurrentRow.Cells(colIndex + 4).Value = dRow(0)("GradeName")
                        End If
                    Else
                        ' With no grand-total points, both overall grade cells are emptied.
                        .CurrentRow.Cells(colIndex + 3).Value = Nothing
                        .CurrentRow.Cells(colIndex + 4).Value = Nothing
                    End If

                    ' Marks the form as holding unsaved changes.
                    valueChanged = True

                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs when the mark text box loses focus. A lone decimal point is not a mark, so the cell is
    ''' emptied rather than kept with "." as its value.
    ''' </summary>
    Private Sub dgvTxbx_CheckDot(sender As Object, e As EventArgs)
        Try
            ' The text is read through a late-bound call on the sender, which is the TextBox
            ' editing control the handler was attached to.
            If sender.text = "." Then
                dgvCriteriaMarkEntry.CurrentCell.Value = Nothing
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
