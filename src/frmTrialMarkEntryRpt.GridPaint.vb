' Paints a layered column header over the report grid each time the grid repaints. It merges runs
' of adjacent header cells under one label by adding up their on-screen widths. The bands are
' stacked from top to bottom: subject names, then assessment short names at Y 20, then trial names
' at Y 40. In two of the modes, the totals area also gets a max-mark band at Y 60. The grade and
' mark-only check boxes pick one of three modes, which differ in the first data column, in whether
' a subject is skipped when it would pass HeaderList.Count, and in how wide the total cells are.
Option Explicit On

Partial Public Class frmTrialMarkEntryRpt
    Inherits Form

    ''' <summary>
    ''' Runs when the grid raises Paint, and nothing extra is drawn unless ShowHeaders is True.
    ''' Every band rectangle starts from GetCellDisplayRectangle(column, -1, True). Row -1 is the
    ''' column header row, and True clips the result to the visible area, so a column that is not
    ''' displayed adds zero width to a merged span. The assessment cursor and the trial cursor
    ''' always move by the same amount, since both come from the same filtered trial rows. The
    ''' subject cursor moves by the count held in hashTable.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_Paint(sender As Object, e As PaintEventArgs) Handles dgvTrialMarkEntryRpt.Paint
        Try
            Dim x, y, z, sub_x, sub_y, sub_z, trial_x, maxQAxis, assessmentCount, AxisSpaceBtwn, FirstAxisSpace, NextAxisSpc As Integer
            Dim stringFormat As StringFormat
            Dim rect, assessmentRect, trialRect, assessRect As Rectangle
            Dim sXAxis As String

            ' When ShowHeaders is False the grid keeps only its own header cells and this whole
            ' block is skipped.
            If ShowHeaders Then
                'For the Subject
                AxisSpaceBtwn = 7
                ' Column cursors: AxisSpaceBtwn is where the next subject label starts,
                ' NextAxisSpc is where the next assessment label starts, and FirstAxisSpace is
                ' where the next trial label starts. Columns 0 to 6 get no merged band in this
                ' mode.
                NextAxisSpc = 7
                FirstAxisSpace = 7

                ' A single StringFormat, centred both ways, is shared by every label in every
                ' band. Each text is therefore centred in the merged rectangle, not in its first
                ' cell.
                stringFormat = New StringFormat()
                stringFormat.Alignment = StringAlignment.Center
                stringFormat.LineAlignment = StringAlignment.Center

                ' The sub_ variables are scratch width and span totals. Each is reset to 0 right
                ' before the loop that sums it, so a value left over from the previous band never
                ' carries into the next one.
                sub_x = 0
                sub_y = 0
                sub_z = 0

                'For the Header string format 

                If Not chkGrade.Checked And Not chkMarkOnly.Checked Then
                    ' In this mode the work goes ahead only when dtTotalSubject is set, but the
                    ' loop itself walks dtSubject. It handles subjects in that table's row order,
                    ' from left to right.
                    If dtTotalSubject IsNot Nothing Then
                        Dim trialcontent As Integer = 0
                        Dim i As Integer = 0
                        For Each dr In dtSubject.Rows
                            sXAxis = dr("SubjectName")
                            ' trialcontent is the number of grid columns the subject label covers,
                            ' looked up by CourseSubjectId. For example, a subject with two
                            ' assessments of one trial each lines up with its assessment bands
                            ' only if this count is 6.
                            trialcontent = hashTable.Item(dr("CourseSubjectId"))

                            'For the Header Subject Text
                            rect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn, -1, True)

                            ' Adds the widths of trialcontent columns starting at AxisSpaceBtwn.
                            ' With trialcontent 0 the loop does not run, sub_x stays 0, and the
                            ' label width becomes -2.
                            sub_x = 0
                            For j = 0 To (trialcontent - 1)
                                sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn + j, -1, True).Width
                            Next

                            ' Moving X right by 1 and cutting the width by 2 leaves a one-pixel
                            ' gap on each side. This lets the borders of the cells underneath show
                            ' between neighbouring merged labels.
                            rect.X += 1
                            rect.Y += 1
                            rect.Width = sub_x - 2
                            ' The subject band is a quarter of the header height minus 4 pixels.
                            ' The / operator gives a Double, which is rounded back to Integer, so
                            ' an 84-pixel header gives 21 - 4 = 17. Every lower band copies this
                            ' reduced rect.Height, so all bands share one height.
                            rect.Height = (rect.Height / 4) - 4
                            ' The separator is drawn on Bottom, the first pixel row below the
                            ' rectangle. The fill that follows covers only the rectangle itself,
                            ' so it leaves the separator in place.
                            Using p As New Pen(SystemColors.ActiveBorder)
                                e.Graphics.DrawLine(p, rect.X, rect.Bottom, rect.Right, rect.Bottom)
                            End Using

                            ' Filling with the header back colour blanks out the grid's own header
                            ' text under the merged area before the subject name is drawn on top.
                            e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), rect)
                            e.Graphics.DrawString(sXAxis, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), rect, stringFormat)

                            ' These are the assessments of this subject, taken from dtAssessment
                            ' in the order the filter returns them. Each one gets a band that
                            ' starts where the previous assessment of the run ended.
                            For Each row As DataRow In dtAssessment.Select("CourseSubjectId=" & dr("CourseSubjectId"))

                                ' Counts the trial rows for this assessment and subject.
                                ' Multiplied by 3 below, this becomes the assessment's column
                                ' span, because each trial takes three columns. For example, 2
                                ' trials give a span of 6.
                                sub_y = dtCoursesubjectId.Select("AssessmentId=" & row("AssessmentId") & "And CourseSubjectId=" & dr("CourseSubjectId")).Count


                                sub_y = sub_y * 3

                                'For the header Assessment Text
                                assessmentRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc, -1, True)
                                ' The assessment band is placed at a fixed Y of 20, or 21 after
                                ' the 1-pixel inset. Its placement does not depend on where the
                                ' header cell itself begins.
                                assessmentRect.Y = 20
                                sub_x = 0

                                For k = 0 To (sub_y - 1)
                                    'Loop for Finding a X-Axis Total Merge Width
                                    sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc + k, -1, True).Width
                                Next

                                'Assessment Name Draw the String in the Rectngle
                                assessmentRect.X += 1
                                assessmentRect.Y += 1
                                ' Copies the height of the already reduced subject band, so the
                                ' assessment band fits between Y 21 and the trial band at Y 41 on
                                ' a header of about 84 pixels.
                                assessmentRect.Height = rect.Height
                                assessmentRect.Width = sub_x - 2

                                Using p As New Pen(SystemColors.ActiveBorder)
                                    e.Graphics.DrawLine(p, assessmentRect.X, assessmentRect.Bottom, assessmentRect.Right, assessmentRect.Bottom)
                                End Using

                                e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), assessmentRect)
                                e.Graphics.DrawString(row("AssessmentShort"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), assessmentRect, stringFormat)


                                'Increment the Rectangle Width to the Next Sheet
                                NextAxisSpc += sub_y


                                ' The same filter as the count above, so exactly sub_y / 3 trial
                                ' labels are drawn. Their three-column spans together fill the
                                ' assessment band just drawn, moving from left to right.
                                For Each row1 As DataRow In dtCoursesubjectId.Select("AssessmentId=" & row("AssessmentId") & "And CourseSubjectId=" & dr("CourseSubjectId"))

                                    'For the Header Trial Text
                                    trialRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace, -1, True)
                                    ' Trial labels form the third band, starting at Y 40 and inset
                                    ' to 41.
                                    trialRect.Y = 40
                                    sub_z = 0

                                    ' A trial always covers exactly three columns, FirstAxisSpace
                                    ' to FirstAxisSpace + 2, whatever the assessment span was.
                                    For l = 0 To 2
                                        'Loop for Finding a X-Axis Total Merge Width
                                        sub_z = sub_z + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace + l, -1, True).Width
                                    Next

                                    trialRect.X += 1
                                    trialRect.Y += 1
                                    trialRect.Height = rect.Height
                                    trialRect.Width = sub_z - 2

                                    Using p As New Pen(SystemColors.ActiveBorder)
                                        e.Graphics.DrawLine(p, trialRect.X, trialRect.Bottom, trialRect.Right, trialRect.Bottom)
                                    End Using

                                    e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), trialRect)
                                    e.Graphics.DrawString(row1("TrialName"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), trialRect, stringFormat)

                                    ' Steps past this trial's three columns. This matches the 3 ×
                                    ' count that NextAxisSpc moved by for the assessment.
                                    FirstAxisSpace += 3

                                Next

                            Next

                            ' The subject cursor moves by hashTable's count and not by the columns
                            ' its assessments used. When the two differ, the next subject name
                            ' starts at a different column from its first assessment, because that
                            ' assessment continues from NextAxisSpc.
                            AxisSpaceBtwn += (trialcontent)
                        Next



                        'Total Header Assessment Text & Trailied Code
                        NextAxisSpc = AxisSpaceBtwn
                        ' The totals area starts at the first column after the last subject. The
                        ' assessment, trial and max-mark cursors are all reset to that column.
                        FirstAxisSpace = AxisSpaceBtwn
                        trial_x = AxisSpaceBtwn
                        'For the Header Subject Text
                        rect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn, -1, True)

                        ' The "Total" band covers three columns for each row of dtTotalTrial. For
                        ' example, 4 rows give a span of 12 columns in this mode.
                        maxQAxis = dtTotalTrial.Select().Count
                        maxQAxis = maxQAxis * 3

                        sub_x = 0
                        For l = 0 To (maxQAxis - 1)
                            'Loop for Finding a X-Axis Total Merge Width
                            sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn + l, -1, True).Width
                        Next

                        rect.X += 1
                        rect.Y += 1
                        rect.Width = sub_x - 2
                        ' Uses the same quarter-height rule as the subject labels, so "Total"
                        ' lines up with the subject names in the top band.
                        rect.Height = (rect.Height / 4) - 4
                        Using p As New Pen(SystemColors.ActiveBorder)
                            e.Graphics.DrawLine(p, rect.X, rect.Bottom, rect.Right, rect.Bottom)
                        End Using

                        e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), rect)
                        e.Graphics.DrawString("Total", dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), rect, stringFormat)

                        ' Each total assessment covers three columns for each of its rows in
                        ' dtTotalTrial. Its bands are laid out left to right from NextAxisSpc.
                        For Each dr In dtTotalAssessment.Rows
                            sXAxis = dr("AssessmentShort")
                            maxQAxis = dtTotalTrial.Select("AssessmentId=" & dr("AssessmentId")).Count
                            maxQAxis = maxQAxis * 3

                            'For the header Assessment Text
                            assessmentRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc, -1, True)
                            assessmentRect.Y = 20
                            sub_x = 0

                            For k = 0 To (maxQAxis - 1)
                                'Loop for Finding a X-Axis Total Merge Width
                                sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc + k, -1, True).Width
                            Next

                            'Assessment Name Draw the String in the Rectngle
                            assessmentRect.X += 1
                            assessmentRect.Y += 1
                            ' rect here is the reduced "Total" rectangle, so the total assessment
                            ' band has the same height as the other bands.
                            assessmentRect.Height = rect.Height
                            assessmentRect.Width = sub_x - 2
                            Using p As New Pen(SystemColors.ActiveBorder)
                                e.Graphics.DrawLine(p, assessmentRect.X, assessmentRect.Bottom, assessmentRect.Right, assessmentRect.Bottom)
                            End Using

                            e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), assessmentRect)
                            e.Graphics.DrawString(sXAxis, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), assessmentRect, stringFormat)

                            ' Moves the assessment cursor past this assessment's span so the next
                            ' total assessment starts right after it.
                            NextAxisSpc += maxQAxis

                            'Horzontal Assessment

                            'vertical merging adding
                            For Each dr1 As DataRow In dtTotalTrial.Select("AssessmentId=" & dr("AssessmentId"))
                                ' Total trial labels repeat the three-column rule from the subject
                                ' area, starting at FirstAxisSpace.
                                trialRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace, -1, True)
                                trialRect.Y = 40
                                sub_x = 0

                                For l = 0 To 2
                                    'Loop for Finding a X-Axis Total Merge Width
                                    sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace + l, -1, True).Width
                                Next

                                'Trial Name Draw the String in the Rectngle
                                trialRect.X += 1
                                trialRect.Y += 1
                                trialRect.Height = rect.Height
                                trialRect.Width = sub_x - 2
                                Using p As New Pen(SystemColors.ActiveBorder)
                                    e.Graphics.DrawLine(p, trialRect.X, trialRect.Bottom, trialRect.Right, trialRect.Bottom)
                                End Using

                                e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), trialRect)
                                e.Graphics.DrawString(dr1("TrialName"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), trialRect, stringFormat)

                                'maxmark 
                                FirstAxisSpace += 3
                                ' A fourth band at Y 60 shows maxMark in a single column, the
                                ' first of each trial's three. trial_x tracks that column
                                ' separately, because FirstAxisSpace has already been moved on by
                                ' 3 at this point.
                                assessRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(trial_x, -1, True)
                                assessRect.Y = 60
                                sub_x = 0
                                sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(trial_x, -1, True).Width
                                assessRect.X += 1
                                assessRect.Y += 1
                                assessRect.Height = rect.Height
                                assessRect.Width = sub_x - 2
                                e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), assessRect)
                                ' The same maxMark value is drawn under every total trial.
                                ' DrawString's string parameter turns it into text.
                                e.Graphics.DrawString(maxMark, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), assessRect, stringFormat)
                                ' Keeps trial_x in step with FirstAxisSpace, three columns per
                                ' trial, so the next max-mark cell sits under the next trial.
                                trial_x += 3


                            Next


                        Next
                    End If
                ElseIf chkMarkOnly.Checked Then
                    ' In mark-only mode the header count sets a limit: a subject is drawn only if
                    ' all of its columns end at or before this count.
                    Dim _headerListCount As Integer = HeaderList.Count
                    'Mark only column
                    AxisSpaceBtwn = 7
                    ' Like the default mode, mark-only mode begins its first subject band at
                    ' column 7.
                    NextAxisSpc = 7
                    FirstAxisSpace = 7

                    ' Drawing goes ahead only when htSubject is set, while the column counts are
                    ' still read from hashTable.
                    If htSubject IsNot Nothing Then
                        Dim trialcontent As Integer = 0
                        Dim i As Integer = 0
                        For Each dr In dtSubject.Rows
                            'Mark only Row Column Check
                            If AxisSpaceBtwn + hashTable.Item(dr("CourseSubjectId")) <= _headerListCount Then
                                sXAxis = dr("SubjectName")
                                trialcontent = hashTable.Item(dr("CourseSubjectId"))

                                'For the Header Subject Text
                                rect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn, -1, True)

                                sub_x = 0
                                For j = 0 To (trialcontent - 1)
                                    'Loop for Finding a X-Axis Total Merge Width
                                    sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn + j, -1, True).Width
                                Next

                                'Subject Name Draw the String in the Rectngle
                                rect.X += 1
                                rect.Y += 1
                                rect.Width = sub_x - 2
                                rect.Height = (rect.Height / 4) - 4

                                Using p As New Pen(SystemColors.ActiveBorder)
                                    e.Graphics.DrawLine(p, rect.X, rect.Bottom, rect.Right, rect.Bottom)
                                End Using

                                e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), rect)
                                e.Graphics.DrawString(sXAxis, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), rect, stringFormat)


                                For Each row As DataRow In dtAssessment.Select("CourseSubjectId=" & dr("CourseSubjectId"))

                                    sub_y = dtCoursesubjectId.Select("AssessmentId=" & row("AssessmentId") & "And CourseSubjectId=" & dr("CourseSubjectId")).Count
                                    ' Same rule as the default mode: the assessment span is three
                                    ' columns for each of its trial rows.
                                    sub_y = sub_y * 3
                                    'For the header Assessment Text
                                    assessmentRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc, -1, True)
                                    assessmentRect.Y = 20
                                    sub_x = 0

                                    For k = 0 To (sub_y - 1)
                                        'Loop for Finding a X-Axis Total Merge Width
                                        sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc + k, -1, True).Width
                                    Next

                                    'Assessment Name Draw the String in the Rectngle
                                    assessmentRect.X += 1
                                    assessmentRect.Y += 1
                                    assessmentRect.Height = rect.Height
                                    assessmentRect.Width = sub_x - 2

                                    Using p As New Pen(SystemColors.ActiveBorder)
                                        e.Graphics.DrawLine(p, assessmentRect.X, assessmentRect.Bottom, assessmentRect.Right, assessmentRect.Bottom)
                                    End Using

                                    e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), assessmentRect)
                                    e.Graphics.DrawString(row("AssessmentShort"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), assessmentRect, stringFormat)


                                    'Increment the Rectangle Width to the Next Sheet
                                    NextAxisSpc += sub_y
                                    'Horizontal Assessment
                                    'vertical merging adding

                                    For Each row1 As DataRow In dtCoursesubjectId.Select("AssessmentId=" & row("AssessmentId") & "And CourseSubjectId=" & dr("CourseSubjectId"))

                                        'For the Header Trial Text
                                        trialRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace, -1, True)
                                        trialRect.Y = 40
                                        sub_z = 0

                                        For l = 0 To 2
                                            'Loop for Finding a X-Axis Total Merge Width
                                            sub_z = sub_z + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace + l, -1, True).Width
                                        Next

                                        'Trial Name Draw the String in the Rectngle
                                        trialRect.X += 1
                                        trialRect.Y += 1
                                        trialRect.Height = rect.Height
                                        trialRect.Width = sub_z - 2

                                        Using p As New Pen(SystemColors.ActiveBorder)
                                            e.Graphics.DrawLine(p, trialRect.X, trialRect.Bottom, trialRect.Right, trialRect.Bottom)
                                        End Using

                                        e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), trialRect)
                                        e.Graphics.DrawString(row1("TrialName"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), trialRect, stringFormat)

                                        FirstAxisSpace += 3
                                    Next
                                Next

                                ' Only subjects that were drawn move the subject cursor, so the
                                ' totals start right after the last subject that fitted.
                                AxisSpaceBtwn += trialcontent
                            End If
                        Next

                        'Total Header Assessment Text & Trials Code
                        NextAxisSpc = AxisSpaceBtwn
                        FirstAxisSpace = AxisSpaceBtwn
                        trial_x = AxisSpaceBtwn

                        'For the Header Subject Text
                        rect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn, -1, True)

                        maxQAxis = dtTotalTrial.Select().Count
                        ' In mark-only mode the "Total" band is two columns narrower than three
                        ' per trial. For example, 4 rows give 12 - 2 = 10 columns. With a single
                        ' row the span is 1.
                        maxQAxis = (maxQAxis * 3) - 2

                        'QuesitonCount Loop for Finding a X-Axis Total Merge Width

                        sub_x = 0
                        For l = 0 To (maxQAxis - 1)
                            sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn + l, -1, True).Width
                        Next

                        'Subject Name Draw the String in the Rectngle
                        rect.X += 1
                        rect.Y += 1
                        rect.Width = sub_x - 2
                        rect.Height = (rect.Height / 4) - 4

                        Using p As New Pen(SystemColors.ActiveBorder)
                            e.Graphics.DrawLine(p, rect.X, rect.Bottom, rect.Right, rect.Bottom)
                        End Using

                        e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), rect)
                        e.Graphics.DrawString("Total", dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), rect, stringFormat)

                        For Each dr In dtTotalAssessment.Rows
                            sXAxis = dr("AssessmentShort")
                            maxQAxis = dtTotalTrial.Select("AssessmentId=" & dr("AssessmentId")).Count
                            ' Total assessment spans here are not shortened by 2, so each still
                            ' covers three columns per trial.
                            maxQAxis = maxQAxis * 3

                            'For the header Assessment Text
                            assessmentRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc, -1, True)
                            assessmentRect.Y = 20
                            sub_x = 0

                            ' Unlike the grade mode below, this loop has no check against the
                            ' header count. It sums whatever the grid returns for these columns.
                            For k = 0 To maxQAxis - 1
                                'Loop for Finding a X-Axis Total Merge Width
                                sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc + k, -1, True).Width
                            Next

                            'Assessment Name Draw the String in the Rectngle
                            assessmentRect.X += 1
                            assessmentRect.Y += 1
                            assessmentRect.Height = rect.Height
                            assessmentRect.Width = sub_x - 2
                            Using p As New Pen(SystemColors.ActiveBorder)
                                e.Graphics.DrawLine(p, assessmentRect.X, assessmentRect.Bottom, assessmentRect.Right, assessmentRect.Bottom)
                            End Using

                            e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), assessmentRect)
                            e.Graphics.DrawString(sXAxis, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), assessmentRect, stringFormat)

                            NextAxisSpc += maxQAxis

                            'Horzontal Assessment

                            'vertical merging adding
                            For Each dr1 As DataRow In dtTotalTrial.Select("AssessmentId=" & dr("AssessmentId"))
                                trialRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace, -1, True)
                                trialRect.Y = 40
                                sub_x = 0

                                For l = 0 To 2
                                    'Loop for Finding a X-Axis Total Merge Width
                                    sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace + l, -1, True).Width
                                Next

                                'Trial Name Draw the String in the Rectngle
                                trialRect.X += 1
                                trialRect.Y += 1
                                trialRect.Height = rect.Height
                                trialRect.Width = sub_x - 2

                                Using p As New Pen(SystemColors.ActiveBorder)
                                    e.Graphics.DrawLine(p, trialRect.X, trialRect.Bottom, trialRect.Right, trialRect.Bottom)
                                End Using

                                e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), trialRect)
                                e.Graphics.DrawString(dr1("TrialName"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), trialRect, stringFormat)

                                'maxmark 
                                FirstAxisSpace += 3
                                ' Mark-only mode also draws the max-mark band at Y 60, one column
                                ' wide, at trial_x.
                                assessRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(trial_x, -1, True)
                                assessRect.Y = 60
                                sub_x = 0
                                sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(trial_x, -1, True).Width
                                assessRect.X += 1
                                assessRect.Y += 1
                                assessRect.Height = rect.Height
                                assessRect.Width = sub_x - 2
                                e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), assessRect)
                                e.Graphics.DrawString(maxMark, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), assessRect, stringFormat)

                                ' Moves on to the first column of the next trial's three-column
                                ' group.
                                trial_x += 3
                            Next
                        Next
                    End If
                Else
                    ' Grade mode, reached when the grade box is checked and mark-only is not. It
                    ' uses the same fit limit, but its own local copy.
                    Dim _headerListCount1 As Integer = HeaderList.Count

                    'For the Subject
                    AxisSpaceBtwn = 9
                    ' Subjects start at column 9 here instead of 7, so columns 0 to 8 get no
                    ' merged band.
                    NextAxisSpc = 9
                    FirstAxisSpace = 9


                    'For the Header string format 
                    If htSubject IsNot Nothing Then
                        Dim trialcontent As Integer = 0
                        Dim i As Integer = 0
                        For Each dr In dtSubject.Rows

                            'Mark only Row Column Check
                            If AxisSpaceBtwn + hashTable.Item(dr("CourseSubjectId")) <= _headerListCount1 Then

                                sXAxis = dr("SubjectName")
                                trialcontent = hashTable.Item(dr("CourseSubjectId"))

                                'For the Header Subject Text
                                rect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn, -1, True)

                                sub_x = 0
                                For j = 0 To (trialcontent - 1)
                                    'Loop for Finding a X-Axis Total Merge Width
                                    sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn + j, -1, True).Width
                                Next

                                'Subject Name Draw the String in the Rectngle
                                rect.X += 1
                                rect.Y += 1
                                rect.Width = sub_x - 2
                                rect.Height = (rect.Height / 4) - 4

                                Using p As New Pen(SystemColors.ActiveBorder)
                                    e.Graphics.DrawLine(p, rect.X, rect.Bottom, rect.Right, rect.Bottom)
                                End Using

                                e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), rect)
                                e.Graphics.DrawString(sXAxis, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), rect, stringFormat)


                                For Each row As DataRow In dtAssessment.Select("CourseSubjectId=" & dr("CourseSubjectId"))

                                    sub_y = dtCoursesubjectId.Select("AssessmentId=" & row("AssessmentId") & "And CourseSubjectId=" & dr("CourseSubjectId")).Count
                                    ' Grade mode keeps the three-column-per-trial span for
                                    ' assessments inside subjects.
                                    sub_y = sub_y * 3

                                    'For the header Assessment Text
                                    assessmentRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc, -1, True)
                                    assessmentRect.Y = 20
                                    sub_x = 0

                                    For k = 0 To (sub_y - 1)
                                        'Loop for Finding a X-Axis Total Merge Width
                                        sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc + k, -1, True).Width
                                    Next

                                    'Assessment Name Draw the String in the Rectngle
                                    assessmentRect.X += 1
                                    assessmentRect.Y += 1
                                    assessmentRect.Height = rect.Height
                                    assessmentRect.Width = sub_x - 2

                                    Using p As New Pen(SystemColors.ActiveBorder)
                                        e.Graphics.DrawLine(p, assessmentRect.X, assessmentRect.Bottom, assessmentRect.Right, assessmentRect.Bottom)
                                    End Using

                                    e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), assessmentRect)
                                    e.Graphics.DrawString(row("AssessmentShort"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), assessmentRect, stringFormat)

                                    'Increment the Rectangle Width to the Next Sheet
                                    NextAxisSpc += sub_y


                                    For Each row1 As DataRow In dtCoursesubjectId.Select("AssessmentId=" & row("AssessmentId") & "And CourseSubjectId=" & dr("CourseSubjectId"))

                                        'For the Header Trial Text
                                        trialRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace, -1, True)
                                        trialRect.Y = 40
                                        sub_z = 0

                                        ' Inside subjects, grade mode trial labels still cover
                                        ' three columns each.
                                        For l = 0 To 2
                                            'Loop for Finding a X-Axis Total Merge Width
                                            sub_z = sub_z + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace + l, -1, True).Width
                                        Next

                                        'Trial Name Draw the String in the Rectngle
                                        trialRect.X += 1
                                        trialRect.Y += 1
                                        trialRect.Height = rect.Height
                                        trialRect.Width = sub_z - 2
                                        Using p As New Pen(SystemColors.ActiveBorder)
                                            e.Graphics.DrawLine(p, trialRect.X, trialRect.Bottom, trialRect.Right, trialRect.Bottom)
                                        End Using

                                        e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), trialRect)
                                        e.Graphics.DrawString(row1("TrialName"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), trialRect, stringFormat)

                                        FirstAxisSpace += 3

                                    Next

                                Next

                                ' Moves the subject cursor only after a subject has been drawn, so
                                ' skipped subjects leave no gap.
                                AxisSpaceBtwn += (trialcontent)

                            End If
                        Next


                        'Total Header Assessment Text & Trailied Code
                        NextAxisSpc = AxisSpaceBtwn
                        ' The totals area starts at the next column after the last subject that
                        ' fitted.
                        FirstAxisSpace = AxisSpaceBtwn
                        trial_x = AxisSpaceBtwn
                        'For the Header Subject Text
                        rect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn, -1, True)

                        maxQAxis = dtTotalTrial.Select().Count

                        ' The same two-column reduction as mark-only mode. With 3 rows in
                        ' dtTotalTrial, "Total" covers 7 columns.
                        maxQAxis = (maxQAxis * 3) - 2

                        'QuesitonCount Loop for Finding a X-Axis Total Merge Width

                        sub_x = 0
                        For l = 0 To (maxQAxis - 1)
                            sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(AxisSpaceBtwn + l, -1, True).Width
                        Next

                        'Subject Name Draw the String in the Rectngle
                        rect.X += 1
                        rect.Y += 1
                        rect.Width = sub_x - 2
                        rect.Height = (rect.Height / 4) - 4

                        Using p As New Pen(SystemColors.ActiveBorder)
                            e.Graphics.DrawLine(p, rect.X, rect.Bottom, rect.Right, rect.Bottom)
                        End Using


                        e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), rect)
                        e.Graphics.DrawString("Total", dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), rect, stringFormat)

                        For Each dr In dtTotalAssessment.Rows
                            sXAxis = dr("AssessmentShort")
                            maxQAxis = dtTotalTrial.Select("AssessmentId=" & dr("AssessmentId")).Count
                            maxQAxis = maxQAxis * 3
                            ' If the assessment's full span would run past the header count, it
                            ' shrinks to one column. For example, with NextAxisSpc at 20, 2 trials
                            ' (6 columns) and a count of 24: 26 > 24, so the span becomes 1 and
                            ' the cursor then moves by only 1.
                            If (NextAxisSpc + maxQAxis) > _headerListCount1 Then
                                maxQAxis = 1
                            End If
                            'For the header Assessment Text
                            assessmentRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc, -1, True)
                            assessmentRect.Y = 20
                            sub_x = 0

                            For k = 0 To (maxQAxis - 1)
                                'Loop for Finding a X-Axis Total Merge Width
                                sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(NextAxisSpc + k, -1, True).Width
                            Next

                            'Assessment Name Draw the String in the Rectngle
                            assessmentRect.X += 1
                            assessmentRect.Y += 1
                            assessmentRect.Height = rect.Height
                            assessmentRect.Width = sub_x - 2
                            Using p As New Pen(SystemColors.ActiveBorder)
                                e.Graphics.DrawLine(p, assessmentRect.X, assessmentRect.Bottom, assessmentRect.Right, assessmentRect.Bottom)
                            End Using

                            e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), assessmentRect)
                            e.Graphics.DrawString(sXAxis, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), assessmentRect, stringFormat)

                            NextAxisSpc += maxQAxis
                            'Horzontal Assessment

                            'vertical merging adding
                            For Each dr1 As DataRow In dtTotalTrial.Select("AssessmentId=" & dr("AssessmentId"))
                                ' In grade mode the total trial labels are one column wide, with
                                ' no three-column sum, and no max-mark band is drawn after them.
                                trialRect = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace, -1, True)
                                trialRect.Y = 40

                                sub_x = 0
                                sub_x = sub_x + dgvTrialMarkEntryRpt.GetCellDisplayRectangle(FirstAxisSpace, -1, True).Width
                                'Trial Name Draw the String in the Rectngle
                                trialRect.X += 1
                                trialRect.Y += 1
                                trialRect.Height = rect.Height
                                trialRect.Width = sub_x - 2
                                Using p As New Pen(SystemColors.ActiveBorder)
                                    e.Graphics.DrawLine(p, trialRect.X, trialRect.Bottom, trialRect.Right, trialRect.Bottom)
                                End Using
                                e.Graphics.FillRectangle(New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), trialRect)
                                e.Graphics.DrawString(dr1("TrialName"), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), trialRect, stringFormat)

                                ' The trial cursor still moves by 3 even though only one column
                                ' was labelled, so the two columns after each trial keep their
                                ' ordinary header.
                                FirstAxisSpace += 3
                            Next


                        Next
                    End If
                End If
            End If


        Catch ex As Exception
            ' An exception raised while painting, such as a column index past the grid's last
            ' column, is passed to errorTrap with its message and "Item". Bands already drawn in
            ' this paint stay on screen, and the rest are skipped until the next repaint.
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
End Class
