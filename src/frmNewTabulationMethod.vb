Imports System.Windows.Forms.VisualStyles

''' <summary>
''' Lets the user pick a section and shows its courses in two checkable lists: courses without a
''' USATabulationMethod row and courses with one. It moves the checked courses of one list to the
''' other layout. btnSave_Click and btnDelete_Click follow the same path: a selection check, three
''' mark checks and a Yes/No prompt. Then a delete method and a rebuild method run under one OleDb
''' transaction on conSchool, followed by a commit and a reload of both lists. The rebuild methods
''' write assessments first and tests second, because each test finds its parent assessment by
''' lookup. CheckBoxRenderer and CheckBoxState for the header checkboxes come from the imported
''' VisualStyles namespace.
''' </summary>
Public Class frmNewTabulationMethod
    ''' <summary>
    ''' One command object is shared by the whole form. The delete methods replace it with new
    ''' commands bound to tranObj, and the add methods only change its text and connection.
    ''' </summary>
    Dim cmd As New OleDb.OleDbCommand
    ''' <summary>
    ''' Filled from getCourseId at the start of SaveOldToNew and SaveNewToOld, before any set or
    ''' unSet method runs, and holds 0 until then. The set and unSet methods compare a course id
    ''' against this field and tenthCourseId to choose between the single-term and the two-term
    ''' layouts.
    ''' </summary>
    Dim ninethCourseId As Long
    ''' <summary>
    ''' Paired with ninethCourseId. A course id equal to either field takes the single-term branch
    ''' in all four set and unSet methods, and any other id takes the two-term branch.
    ''' </summary>
    Dim tenthCourseId As Long
    ''' <summary>
    ''' Rebuilt for each course in SaveOldToNew, so columns from one course's marker row never carry
    ''' into the next.
    ''' </summary>
    Dim ht As New Hashtable
    ''' <summary>
    ''' Used as the title of the confirmation prompts.
    ''' </summary>
    Dim cnstFormCaption As String = " Set Tabulation to 2019-20 Model"
#Region "User Define Function"
    ''' <summary>
    ''' Startup sequence, run once from the Load handler. The title icon is set on the form, then
    ''' refreshForm builds the empty lists and the section combo.
    ''' </summary>
    Private Sub init()
        showTitleIcon(Me)
        refreshForm()
    End Sub

    ''' <summary>
    ''' Returns the form to its start state: both lists emptied, both move buttons off, list columns
    ''' rebuilt and the section combo refilled. The lists are filled again only when
    ''' cboSection_SelectedIndexChanged runs while the combo has focus. btnRefresh_Click calls it
    ''' for the same reset.
    ''' </summary>
    Private Sub refreshForm()
        lvOldTabulation.Items.Clear()
        lvNewTabulation.Items.Clear()
        ' Both move buttons stay disabled until a section is chosen and its lists are filled.
        uEnableControls(False, btnSave, btnDelete)
        fillListHeader()
        ' DataSource is cleared first because Items.Clear is not allowed while a ComboBox is
        ' data-bound.
        cboSection.DataSource = Nothing
        cboSection.Items.Clear()
        ' The combo's values come from Sections.SectionID, with Description as the text. The
        ' content and order of the list are decided inside ucboFillBySort from the remaining
        ' arguments.
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        ' Focus lands on the combo, so the user's first pick passes the ActiveControl test in
        ' cboSection_SelectedIndexChanged. If another control had focus, picking a section would
        ' leave both lists empty.
        cboSection.Select()
    End Sub

    ''' <summary>
    ''' Gives both lists the same three-column Details layout. Columns.Clear discards the old
    ''' ColumnHeader objects, and with them the column 0 Tag that the header checkbox handlers read.
    ''' Each call therefore resets the select-all state of both lists.
    ''' </summary>
    Private Sub fillListHeader()
        lvOldTabulation.Items.Clear()
        lvOldTabulation.Columns.Clear()
        ' Details view is the view that shows columns and headers. In the other views the hidden
        ' id column and the header checkbox would not appear.
        lvOldTabulation.View = View.Details

        ' Column 0 is left blank for the checkbox. Column 1 shows the description. Column 2 has
        ' width 0 and carries the CourseId, which every later step reads through SubItems(2).
        lvOldTabulation.Columns.Add("", 25, HorizontalAlignment.Center)
        lvOldTabulation.Columns.Add("", 150, HorizontalAlignment.Left)
        ' Width 0 keeps the column out of sight while its text stays in SubItems(2), so each row
        ' carries its CourseId without showing it.
        lvOldTabulation.Columns.Add("CoursesId", 0, HorizontalAlignment.Center)

        lvNewTabulation.Items.Clear()
        lvNewTabulation.Columns.Clear()
        lvNewTabulation.View = View.Details

        ' The new-model list gets the identical layout, so every method that reads SubItems(2)
        ' works the same way on either list.
        lvNewTabulation.Columns.Add("", 25, HorizontalAlignment.Center)
        lvNewTabulation.Columns.Add("", 150, HorizontalAlignment.Left)
        lvNewTabulation.Columns.Add("CoursesId", 0, HorizontalAlignment.Center)

    End Sub

    ''' <summary>
    ''' Lists the chosen section's courses that have no USATabulationMethod row, in CourseOrder,
    ''' then sets btnSave from the result. It runs after fillListHeader when the section changes and
    ''' again after each committed move.
    ''' </summary>
    Private Sub setOldTabulation()
        lvOldTabulation.Items.Clear()

        ' When SelectedValue is -99999, the list stays empty and Save is disabled below.
        If cboSection.SelectedValue <> -99999 Then

            ' The empty table is replaced at once by the result of getDataTable below.
            Dim dt As New DataTable
            ' The column order of this SELECT matters. Description must come first and CourseID
            ' second, because the loop below maps ItemArray(i - 1) into columns 1 and 2.
            dt = getDataTable("SELECT  Courses.Description,Courses.CourseID
                    FROM Courses
                    WHERE (((Courses.CourseID) Not In (select courseId from USATabulationMethod )) AND 
                    ((Courses.SectionID)=" & CLng(cboSection.SelectedValue) & "))
                    ORDER BY Courses.CourseOrder ", conSchool, Nothing)

            ' A section with no old-model course skips the loop. The list stays empty and btnSave
            ' is turned off below.
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    ' Values(0) stays empty so the text lines up after the checkbox column.
                    Dim Values(2) As String
                    Dim items As Object() = dr.ItemArray

                    ' Builds a three-element array for each row. Example: a row with Description
                    ' "Class 5" and CourseID 41 gives Values = {"", "Class 5", "41"}. The
                    ' ListViewItem takes element 0 as its own text and the rest as SubItems(1) and
                    ' SubItems(2).
                    For i As Integer = 0 To 2

                        If i = 0 Then
                            Values(i) = ""
                        Else
                            Values(i) = items(i - 1).ToString
                        End If
                    Next
                    Dim itm As New ListViewItem(Values)
                    ' Items are added in query order, so the list follows CourseOrder.
                    lvOldTabulation.Items.Add(itm)
                Next
            End If
        End If
        ' Save is enabled only when a section is chosen and at least one course is still on the
        ' old model.
        If cboSection.SelectedValue <> -99999 And lvOldTabulation.Items.Count > 0 Then
            uEnableControls(True, btnSave)
        Else
            uEnableControls(False, btnSave)
        End If
    End Sub
    ''' <summary>
    ''' Mirror of setOldTabulation for the courses that do have a USATabulationMethod row. It drives
    ''' btnDelete instead of btnSave.
    ''' </summary>
    Private Sub setNewTabulation()

        lvNewTabulation.Items.Clear()

        ' The same -99999 value leaves this list empty and btnDelete off.
        If cboSection.SelectedValue <> -99999 Then
            Dim dt As New DataTable
            ' The inner join lists only courses that have a USATabulationMethod row, in
            ' CourseOrder.
            dt = getDataTable("SELECT Courses.Description, Courses.CourseID
                    FROM Courses INNER JOIN USATabulationMethod ON Courses.CourseId = USATabulationMethod.CourseId
                    WHERE (((Courses.SectionID)=" & CLng(cboSection.SelectedValue) & ")) 
                    ORDER BY Courses.CourseOrder", conSchool, Nothing)

            ' With no joined rows the loop is skipped, and btnDelete ends up disabled below.
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    Dim Values(2) As String
                    Dim items As Object() = dr.ItemArray

                    ' Same mapping as in setOldTabulation: an empty text first, then Description
                    ' into SubItems(1) and CourseID into SubItems(2).
                    For i As Integer = 0 To 2

                        If i = 0 Then
                            Values(i) = ""
                        Else
                            Values(i) = items(i - 1).ToString
                        End If
                    Next
                    Dim itm As New ListViewItem(Values)
                    lvNewTabulation.Items.Add(itm)
                Next
            End If
        End If
        ' Delete is enabled only when at least one course of the section is on the new model.
        If cboSection.SelectedValue <> -99999 And lvNewTabulation.Items.Count > 0 Then
            uEnableControls(True, btnDelete)
        Else
            uEnableControls(False, btnDelete)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the user answers Yes to the warning about moving to the new model.
    ''' Any other answer returns False, and btnSave_Click then leaves before a transaction starts.
    ''' </summary>
    Private Function validChangeOldToNew()
        If MessageBox.Show("All Settings including Tool, Criteria, Sub Subject & Conversions will be deleted and RALLEREL 2019-20 Model Settings will be applied." & vbNewLine & " Are you sure you want to continue?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same Yes/No pattern for the move back to the old model. btnDelete_Click calls it last among
    ''' its checks.
    ''' </summary>
    Private Function validChangeNewToOld()
        If MessageBox.Show("RALLEREL 2019-20 Model Settings will be removed." & vbNewLine & " Are you sure you want to continue?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
#Region "Old Data"
    ''' <summary>
    ''' First gate of btnSave_Click. At least one course must be checked in the old-model list.
    ''' Otherwise the user is told to select one and nothing else runs.
    ''' </summary>
    Private Function isValidSaveOLD() As Boolean
        If lvOldTabulation.CheckedItems.Count = 0 Then
            uMsgE("Select Course")
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns True when the move may go ahead, meaning no checked course has trial mark entries.
    ''' False means a course was blocked and the message has already been shown.
    ''' </summary>
    Private Function isExistTrialMarkEntryDoneOld() As Boolean
        ' Checked courses are visited in list order. isPatchExistTrialMarkEntry receives the
        ' hidden CourseId text and a Nothing transaction, because no transaction exists yet at
        ' this point.
        For j As Integer = 0 To lvOldTabulation.CheckedItems.Count - 1

            ' The checks stop at the first checked course with trial marks. If any one course is
            ' blocked, no course in the selection is switched.
            If isPatchExistTrialMarkEntry(lvOldTabulation.CheckedItems(j).SubItems(2).Text, conSchool, Nothing) = True Then
                uMsgE("Cannot change to RALLEREL 2019-20 Model, Mark Entry already done." & vbNewLine & " If you want to continue please Delete Mark Entry.")
                Return False

            End If
        Next
        ' With no checked course the loop would not run and True would come back, but
        ' isValidSaveOLD has already refused that case.
        Return True
    End Function
    ''' <summary>
    ''' Returns True when no checked course has a USASubSubjectTrialMarkEntry row. The query reaches
    ''' these rows through USACoursePart and USACourseSubject with no part filter, so a sub-subject
    ''' entry in any part blocks the course.
    ''' </summary>
    Private Function isExistSubSubjectMarkEntryDoneOld()
        For j As Integer = 0 To lvOldTabulation.CheckedItems.Count - 1

            ' Sub-subject marks are checked separately from trial marks. The sub-subject settings
            ' are among the rows deleted below.
            If getDataTable("SELECT DISTINCT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId
                                            FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId
                                            WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))", conSchool, Nothing).Rows.Count > 0 Then
                uMsgE("Cannot change to RALLEREL 2019-20 Model, Sub Subject Mark Entry already done." & vbNewLine & " If you want to continue please Delete Mark Entry.")
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns True when no division of any checked course has a USAUploadMark row. It is the last
    ''' of the three mark checks and runs just before the confirmation prompt.
    ''' </summary>
    Private Function isExistMarkUploadedOld()
        For j As Integer = 0 To lvOldTabulation.CheckedItems.Count - 1

            ' Uploaded marks are found through the course's divisions. One uploaded row in any
            ' division blocks the switch for the whole selection.
            If getDataTable("SELECT USAUploadMark.*
                                   FROM Divisions INNER JOIN USAUploadMark ON Divisions.DivisionId = USAUploadMark.DivisionId
                                   WHERE (((Divisions.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))", conSchool, Nothing).Rows.Count > 0 Then
                uMsgE("Cannot change to RALLEREL 2019-20 Model, Mark Entry already Uploaded." & vbNewLine & " If you want to continue please Cancel Uploaded Mark Entry.")
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' For each checked old-model course, removes every settings row that SaveOldToNew is about to
    ''' rebuild. It also removes periodic assessments, user power rows, sub-subject tests and the
    ''' Part 2 Work Education subject. Every statement filters by the course's CourseId and runs
    ''' inside tranObj, so a failure part way through undoes the deletes of every course in the
    ''' selection.
    ''' </summary>
    Private Sub DeleteOldToNew(tranObj As OleDb.OleDbTransaction)
        For j As Integer = 0 To lvOldTabulation.CheckedItems.Count - 1
            ' sql is reused for each statement of the course. CLng turns the hidden column's text
            ' into the number built into each WHERE clause. Text that is not numeric throws, and
            ' the Catch in btnSave_Click then rolls back.
            Dim sql As String = ""
            ' Deletes run from the deepest child table up to USACourseSubject. Each later delete
            ' removes rows that the earlier joins pass through. For example, the ToolCriteria
            ' delete joins through Trial and Assessment. If Assessment were deleted first, that
            ' join would match nothing and the child rows would stay behind.
            sql = "DELETE USACourseFinalSettingDet.*
                            FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                            INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId)
                            INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                            WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            ' Each statement gets a new OleDbCommand bound to conSchool and tranObj, which
            ' replaces the form-level cmd. When this method returns, cmd still holds the last of
            ' these commands, and the add methods later change only its text and connection.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            ' The affected row count is not used. A course with no final settings simply deletes
            ' nothing, and the sequence carries on.
            cmd.ExecuteNonQuery()

            ' FinalSetting rows go after their Det rows, because the Det delete joins through
            ' USACourseFinalSetting to find them.
            sql = "DELETE USACourseFinalSetting.*
                            FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)
                            INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                            WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            ' Periodic assessment settings are deleted for the course and not rebuilt by either
            ' direction.
            sql = "DELETE USACoursePeriodicAssessmentDet.*
                                FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                                WHERE (((USACoursePeriodicAssessment.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & ")) "
            ' Periodic rows are found by CourseId directly on USACoursePeriodicAssessment, without
            ' the USACoursePart join used by the other statements.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            ' The parent periodic rows go after the Det rows, whose delete joins through them.
            sql = "DELETE USACoursePeriodicAssessment.*
                                FROM USACoursePeriodicAssessment
                                WHERE (((USACoursePeriodicAssessment.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()


            ' User power rows hang off USACourseSubject. They are cleared before the subject rows
            ' they join through can change.
            sql = "DELETE USAUserPowerFinalTool.*
                        FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            ' FinalTool rows, and next FinalOption rows, are reached through USAUserPowerFinal, so
            ' both are deleted before USAUserPowerFinal itself.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE  USAUserPowerFinalOption.*
                        FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE  USAUserPowerFinal.*
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            ' USAUserPowerFinal goes only after both of its child tables have been cleared.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USAUserPowerSubSubject.*
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            ' USAUserPowerSubSubject and USAUserPower hang directly on USACourseSubject and need
            ' no order between them.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USAUserPower.*
                            FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                            WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = " DELETE USACourseSubjectToolCriteria.*
                              FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId
                              WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USACourseSubjectTrialTool.*
                             FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                             WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            ' TrialTool rows go after ToolCriteria, whose delete reaches the criteria through
            ' USACourseSubjectTrialTool.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            ' Sub-subject tests are removed, child before parent, as warned in the confirmation
            ' message.
            sql = "DELETE USACourseSubSubjectTrialTool.*
                        FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            ' Sub-subject tools are reached through USACourseSubSubjectTrial, so they are deleted
            ' before their tests.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USACourseSubSubjectTrial.*
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USACourseSubjectTrial.*
                                FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment
                                INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId 
                                = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            ' USACourseSubjectTrial goes after both tool tables, which join through it. It goes
            ' before USACourseSubjectAssessment, which its own delete joins through.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            ' Assessments are deleted only after every table that joins through them has been
            ' cleared. The filter is CourseId alone, so co-scholastic assessments in Parts 2 and 3
            ' go too. The save step rebuilds them.
            sql = "DELETE USACourseSubjectAssessment.*  FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                                " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " &
                                " USACourseSubjectAssessment.CourseSubjectId WHERE (((USACoursePart.CourseId)=" & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            ' Only this direction removes the Work Education subject from Part 2. The new model
            ' builds no assessment for it. SaveNewToOld inserts it again when a course is switched
            ' back.
            sql = "DELETE USACourseSubject.*  FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                                " USACourseSubject.CoursePartId WHERE (((USACoursePart.CourseId)= " & CLng(lvOldTabulation.CheckedItems(j).SubItems(2).Text) & ") AND ((USACoursePart.PartId)= " & gcnstPart2Id & " ) AND ((USACourseSubject.SubjectId)=" & gcnstWorkEducationId & "));"
            ' The three conditions narrow this delete to one subject row of the course: PartId
            ' gcnstPart2Id and SubjectId gcnstWorkEducationId. All other USACourseSubject rows
            ' stay, so setCourseSubjectAssessmentType still finds the Part 1 and co-scholastic
            ' subjects.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the new-model settings for each checked course of the old-model list and records
    ''' the move with a USATabulationMethod row. It expects DeleteOldToNew to have run first in the
    ''' same tranObj, so the inserted assessments and tests are the only ones the course has.
    ''' </summary>
    Private Sub SaveOldToNew(tranObj As OleDb.OleDbTransaction)

        ' Both course ids are stored in form fields before the loop.
        ' setCourseSubjectAssessmentType and setCourseSubjectAssessment compare against them to
        ' choose the single-term layout. Any other course gets the two-term layout.
        ninethCourseId = getCourseId(conSchool, gcnstCourseNine, tranObj)
        tenthCourseId = getCourseId(conSchool, gcnstCourseTen, tranObj)
        ' Each checked course is handled completely (assessments, tests and marker) before the
        ' next one starts.
        For j As Integer = 0 To lvOldTabulation.CheckedItems.Count - 1
            ' Assessment types must be written before the tests. setCourseSubjectAssessment finds
            ' each parent row through getCourseSubjectAssessmentId. Reversing these two calls
            ' would attach every test to an assessment id that does not exist yet.
            setCourseSubjectAssessmentType(conSchool, lvOldTabulation.CheckedItems(j).SubItems(2).Text, tranObj)
            setCourseSubjectAssessment(conSchool, lvOldTabulation.CheckedItems(j).SubItems(2).Text, tranObj)
            ht = New Hashtable
            ' One marker row per switched course is added to USATabulationMethod. setOldTabulation
            ' lists only courses without such a row, and setNewTabulation joins on it. This row
            ' alone decides which list a course appears in.
            Dim MethodId As Long = getNewId("MethodId", "USATabulationMethod", conSchool, tranObj)
            ht.Add("MethodId", strCSV(MethodId))
            ht.Add("CourseId", strCSV(lvOldTabulation.CheckedItems(j).SubItems(2).Text))
            ht.Add("TabulationYear", strSQL(gls2019AcademicYr))
            ' saveRecords writes the three ht entries as the columns of one USATabulationMethod
            ' row. TabulationYear is filled from a global value passed through strSQL.
            saveRecords("USATabulationMethod", ht, "", conSchool, tranObj)
        Next
    End Sub
    ''' <summary>
    ''' Writes the new-model USACourseSubjectAssessment rows for one course. First come weighted
    ''' scholastic rows for the listed Part 1 subjects. Then come zero-weight co-scholastic rows for
    ''' gcnstArtEducationId and gcnstHealthAndPhysicalEducationId in Part 2 and gcnstDisciplineId in
    ''' Part 3, where the course has them. setCourseSubjectAssessment reads these rows back, so it
    ''' must run after this method.
    ''' </summary>
    Private Sub setCourseSubjectAssessmentType(con As OleDb.OleDbConnection, CourseId As Long, sqlTran As OleDb.OleDbTransaction)
        ' supercntr is the running CourseSubjectAssessmentId for the whole course. cntr holds a
        ' looked-up CourseSubjectId in the co-scholastic part.
        Dim supercntr As Long
        Dim cntr As Long

        Dim dt As New DataTable

        ' In this branch every test goes into Term1 (see setCourseSubjectAssessment). Weightages
        ' add up to 5+5+5+5+80 = 100.
        If CourseId = ninethCourseId Or CourseId = tenthCourseId Then
            ' Lists each Part 1 subject of the course once, with its CourseSubjectId and
            ' SubjectId. The SubjectId is matched against the fixed list below.
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"

            dt = New DataTable
            ' sqlTran is passed, so the read sees the course as the preceding deletes left it
            ' inside the same transaction.
            dt = getDataTable(sql, conSchool, sqlTran)
            ' A course with no Part 1 subjects writes no scholastic rows here but still reaches
            ' the co-scholastic part below.
            If dt.Rows.Count > 0 Then
                For dtCntr = 0 To dt.Rows.Count - 1

                    ' Only the listed core and language subjects get scholastic assessments. Any
                    ' other Part 1 subject of the course is left with none after the delete.
                    If dt.Rows(dtCntr)("SubjectId") = gcnstEnglishId Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage2Id Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage3Id Or dt.Rows(dtCntr)("SubjectId") = gcnstMathematicsId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstSocialScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstHindiId Or dt.Rows(dtCntr)("SubjectId") = gcnstMalayalamId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstSanskritId Or dt.Rows(dtCntr)("SubjectId") = gcnstArabicId Or dt.Rows(dtCntr)("SubjectId") = gcnstUrduId Then

                        ' A fresh base id is requested for each subject, and its five rows use
                        ' consecutive ids from there. Example: base 120 gives 120 to 124, with
                        ' AssessmentOrder 1 to 5.
                        supercntr = getNewUnreservedId("CourseSubjectAssessmentId", "USACourseSubjectAssessment", con, sqlTran)
                        ' Order 1 is gcnstPenPaperTestId with weightage 5. Every scholastic row is
                        ' written with ConsiderPromotion "Y".
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstPenPaperTestId, 5, 1, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstMultipleAssessmentId, 5, 2, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstPortfolioId, 5, 3, "Y", sqlTran)

                        supercntr = supercntr + 1
                        ' Order 4 is gcnstSubjectEnrichmentActivityId with weightage 5. The annual
                        ' exam next takes the remaining 80.
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstSubjectEnrichmentActivityId, 5, 4, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstAnnualExamId, 80, 5, "Y", sqlTran)


                    End If
                Next
            End If
        Else
            ' Two-term layout for every other course: the same four weight-5 rows, then
            ' gcnstHalfYearlyExamId and gcnstAnnualExamId at 80 each, with orders 1 to 6. Example:
            ' base 200 gives ids 200 to 205 for one subject.
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"

            dt = New DataTable
            dt = getDataTable(sql, conSchool, sqlTran)
            If dt.Rows.Count > 0 Then
                For dtCntr = 0 To dt.Rows.Count - 1

                    If dt.Rows(dtCntr)("SubjectId") = gcnstEnglishId Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage2Id Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage3Id Or dt.Rows(dtCntr)("SubjectId") = gcnstMathematicsId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstSocialScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstHindiId Or dt.Rows(dtCntr)("SubjectId") = gcnstMalayalamId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstSanskritId Or dt.Rows(dtCntr)("SubjectId") = gcnstArabicId Or dt.Rows(dtCntr)("SubjectId") = gcnstUrduId Then

                        ' As in the single-term branch, each qualifying subject asks for a new
                        ' base, so the ids of two subjects need not be adjacent.
                        supercntr = getNewUnreservedId("CourseSubjectAssessmentId", "USACourseSubjectAssessment", con, sqlTran)
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstPenPaperTestId, 5, 1, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstMultipleAssessmentId, 5, 2, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstPortfolioId, 5, 3, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstSubjectEnrichmentActivityId, 5, 4, "Y", sqlTran)

                        supercntr = supercntr + 1
                        ' Order 5 is the half yearly exam, the row that the Term1 exam test
                        ' attaches to in setCourseSubjectAssessment.
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstHalfYearlyExamId, 80, 5, "Y", sqlTran)

                        supercntr = supercntr + 1
                        ' Order 6 is the annual exam, parent of the Term2 exam test.
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstAnnualExamId, 80, 6, "Y", sqlTran)

                    End If
                Next
            End If
        End If


        ' The co-scholastic rows continue the running counter from the last id used above rather
        ' than asking for a new base. A result of 0 means the subject is not in that part, and no
        ' row is written. Co-scholastic rows carry weightage 0, order 1 and ConsiderPromotion "N".
        cntr = getCourseSubjectId(con, CourseId, gcnstPart2Id, gcnstArtEducationId, sqlTran)
        ' Example: if the last scholastic subject used ids 200 to 205, gcnstArtEducationId gets
        ' 206, gcnstHealthAndPhysicalEducationId 207 and gcnstDisciplineId 208. A subject that is
        ' not found leaves no gap, because the counter moves only when a row is written.
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectAssessment(con, supercntr, cntr, gcnstCoScholasticId, 0, 1, "N", sqlTran)
        End If
        ' Same lookup and single row, for gcnstHealthAndPhysicalEducationId in Part 2.
        cntr = getCourseSubjectId(con, CourseId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectAssessment(con, supercntr, cntr, gcnstCoScholasticId, 0, 1, "N", sqlTran)
        End If

        ' gcnstDisciplineId is looked up in Part 3, not Part 2. setCourseSubjectAssessment
        ' searches the same part for its tests.
        cntr = getCourseSubjectId(con, CourseId, gcnstPart3Id, gcnstDisciplineId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectAssessment(con, supercntr, cntr, gcnstCoScholasticId, 0, 1, "N", sqlTran)
        End If
    End Sub
    ''' <summary>
    ''' Writes the new-model USACourseSubjectTrial rows (tests) for one course. Each group of tests
    ''' first looks up its parent assessment with getCourseSubjectAssessmentId by course, part,
    ''' subject and assessment type. Every lookup therefore depends on a row written by
    ''' setCourseSubjectAssessmentType earlier in the transaction.
    ''' </summary>
    Private Sub setCourseSubjectAssessment(con As OleDb.OleDbConnection, CourseId As Long, Optional sqlTran As Object = Nothing)
        ' SubjectId holds a parent assessment id, not a subject id. supercntr is the running test
        ' id, and cntr holds a co-scholastic assessment id further down.
        Dim SubjectId As Long
        Dim supercntr As Long
        Dim cntr As Long

        Dim dt As New DataTable
        ' In this single-term layout, all nine tests are in Term1 with TrialOrder 1 to 9. Each has
        ' MaxMark 25, except the annual exam test at 50.
        If CourseId = ninethCourseId Or CourseId = tenthCourseId Then
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"

            dt = New DataTable
            ' The same Part 1 subject list as in setCourseSubjectAssessmentType, read inside the
            ' transaction.
            dt = getDataTable(sql, conSchool, sqlTran)

            If dt.Rows.Count > 0 Then
                For dtCntr = 0 To dt.Rows.Count - 1
                    ' This subject filter matches the one in setCourseSubjectAssessmentType. A
                    ' subject accepted here but not there would have no parent assessment to find.
                    If dt.Rows(dtCntr)("SubjectId") = gcnstEnglishId Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage2Id Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage3Id Or dt.Rows(dtCntr)("SubjectId") = gcnstMathematicsId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstSocialScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstHindiId Or dt.Rows(dtCntr)("SubjectId") = gcnstMalayalamId Or
                     dt.Rows(dtCntr)("SubjectId") = gcnstSanskritId Or dt.Rows(dtCntr)("SubjectId") = gcnstArabicId Or dt.Rows(dtCntr)("SubjectId") = gcnstUrduId Then

                        ' SubjectId receives the id returned by getCourseSubjectAssessmentId. It
                        ' is passed as the CourseSubjectAssessmentId of each test below. A 0 here
                        ' is not checked, so the tests are inserted with it.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstPenPaperTestId, sqlTran)
                        ' Test ids start from a fresh base for each subject and then run
                        ' consecutively across all of that subject's tests.
                        supercntr = getNewUnreservedId("CourseSubjectTrialId", "USACourseSubjectTrial", con, sqlTran)
                        ' Order 1 in Term1, MaxMark 25, attached to the pen-paper assessment found
                        ' above.
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPPT1TrialId, 1, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPPT2TrialId, 2, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPPT3TrialId, 3, 25, con, sqlTran)

                        ' Example: with base 300, the pen-paper tests take 300 to 302, the
                        ' multiple-assessment tests 303 to 305, portfolio 306, enrichment 307 and
                        ' the annual exam 308.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstMultipleAssessmentId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstMA1TrialId, 4, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstMA2TrialId, 5, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstMA3TrialId, 6, 25, con, sqlTran)

                        ' Portfolio has a single test, order 7.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstPortfolioId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPF1TrialId, 7, 25, con, sqlTran)

                        ' Enrichment has a single test, order 8.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstSubjectEnrichmentActivityId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstSEA1TrialId, 8, 25, con, sqlTran)

                        ' The annual exam test, order 9 with MaxMark 50, closes the single-term
                        ' set of nine tests.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstAnnualExamId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstAnnualExamTrialId, 9, 50, con, sqlTran)
                    End If
                Next
            End If
        Else
            ' Two-term layout: each qualifying subject gets fourteen tests. That is four
            ' pen-paper, four multiple-assessment, two portfolio, two enrichment, one half yearly
            ' and one annual.
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"

            dt = New DataTable
            dt = getDataTable(sql, conSchool, sqlTran)

            If dt.Rows.Count > 0 Then
                For dtCntr = 0 To dt.Rows.Count - 1
                    If dt.Rows(dtCntr)("SubjectId") = gcnstEnglishId Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage2Id Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage3Id Or dt.Rows(dtCntr)("SubjectId") = gcnstMathematicsId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstSocialScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstHindiId Or dt.Rows(dtCntr)("SubjectId") = gcnstMalayalamId Or
                     dt.Rows(dtCntr)("SubjectId") = gcnstSanskritId Or dt.Rows(dtCntr)("SubjectId") = gcnstArabicId Or dt.Rows(dtCntr)("SubjectId") = gcnstUrduId Then

                        ' The pen-paper parent is looked up before the base id for the tests is
                        ' taken.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstPenPaperTestId, sqlTran)
                        supercntr = getNewUnreservedId("CourseSubjectTrialId", "USACourseSubjectTrial", con, sqlTran)

                        ' In the two-term layout, TrialOrder restarts in each term. Term1 and
                        ' Term2 both use 1 and 2 for PPT, 3 and 4 for MA, 5 for Portfolio and 6
                        ' for SEA. The exam takes order 7: Half Yearly in Term1, Annual in Term2.
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPPT1TrialId, 1, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPPT2TrialId, 2, 25, con, sqlTran)

                        ' The Term2 pen-paper tests reuse the same parent assessment and the same
                        ' TrialIds as in Term1. Only TermId tells them apart.
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstPPT1TrialId, 1, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstPPT2TrialId, 2, 25, con, sqlTran)

                        ' Example: base 400 gives the four pen-paper tests 400 to 403 and the four
                        ' multiple-assessment tests 404 to 407. Portfolio then takes 408 and 409,
                        ' enrichment 410 and 411, half yearly 412 and annual 413.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstMultipleAssessmentId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstMA1TrialId, 3, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstMA2TrialId, 4, 25, con, sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstMA1TrialId, 3, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstMA2TrialId, 4, 25, con, sqlTran)

                        ' Portfolio has one test per term, both with order 5. Their ids follow on
                        ' from the multiple-assessment tests.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstPortfolioId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPF1TrialId, 5, 25, con, sqlTran)


                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstPF1TrialId, 5, 25, con, sqlTran)

                        ' Enrichment has one test per term, both with order 6.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstSubjectEnrichmentActivityId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstSEA1TrialId, 6, 25, con, sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstSEA1TrialId, 6, 25, con, sqlTran)

                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstHalfYearlyExamId, sqlTran)
                        supercntr = supercntr + 1
                        ' Exam tests carry MaxMark 50, and all other scholastic tests 25.
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 7, 50, con, sqlTran)

                        ' The annual exam test has its own parent, the order 6 assessment, and
                        ' sits only in Term2.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstAnnualExamId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstAnnualExamTrialId, 7, 50, con, sqlTran)
                    End If
                Next
            End If
        End If

        ' This depends on the co-scholastic assessment rows that setCourseSubjectAssessmentType
        ' wrote earlier in the same transaction. With no such row, the lookup gives 0 and no tests
        ' are added. Each co-scholastic subject gets one test per term with MaxMark 0.
        cntr = getCourseSubjectAssessmentId(con, CourseId, gcnstPart2Id, gcnstArtEducationId, gcnstCoScholasticId, sqlTran)
        If cntr <> 0 Then

            ' The co-scholastic tests continue the counter from the last scholastic test id
            ' instead of taking a new base. Example: after 413, the two gcnstAETrialId tests take
            ' 414 and 415. Unlike the scholastic tests, they run in both terms even for the
            ' single-term courses, with TrialOrder 1 in Term1 and 2 in Term2.
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm1Id, gcnstAETrialId, 1, 0, con, sqlTran)
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm2Id, gcnstAETrialId, 2, 0, con, sqlTran)
        End If
        ' The same pair of tests, with gcnstHPETrialId, for the Part 2
        ' gcnstHealthAndPhysicalEducationId subject.
        cntr = getCourseSubjectAssessmentId(con, CourseId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, gcnstCoScholasticId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm1Id, gcnstHPETrialId, 1, 0, con, sqlTran)
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm2Id, gcnstHPETrialId, 2, 0, con, sqlTran)
        End If

        ' The gcnstDisciplineId lookup uses Part 3, matching where setCourseSubjectAssessmentType
        ' wrote that assessment.
        cntr = getCourseSubjectAssessmentId(con, CourseId, gcnstPart3Id, gcnstDisciplineId, gcnstCoScholasticId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm1Id, gcnstDisciplineTrialId, 1, 0, con, sqlTran)
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm2Id, gcnstDisciplineTrialId, 2, 0, con, sqlTran)
        End If
    End Sub
#End Region
#Region "New Data"
    ''' <summary>
    ''' Inserts one USACourseSubjectAssessment row. strCSV formats the values into the VALUES list,
    ''' and strSQL quotes ConsiderPromotion. It runs on the form-level cmd and replaces only its
    ''' text and connection.
    ''' </summary>
    Private Sub addUSACourseSubjectAssessment(con As OleDb.OleDbConnection, CourseSubjectAssessmentId As Long, CourseSubjectId As Long, AssessmentId As Long,
                                         Weightage As Long, AssessmentOrder As Long, ConsiderPromotion As String, Optional tranOb As Object = Nothing)

        Dim SQL As String = ""
        SQL = "INSERT INTO USACourseSubjectAssessment(CourseSubjectAssessmentId,CourseSubjectId,AssessmentId,Weightage,AssessmentOrder,ConsiderPromotion) " &
            "VALUES (" & strCSV(CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, strSQL(ConsiderPromotion)) & ")"

        ' Overwriting CommandText and Connection reuses whatever command object the last delete
        ' method left in cmd.
        cmd.CommandText = SQL
        cmd.Connection = con
        ' The transaction is set only when one is given. Otherwise cmd keeps whatever Transaction
        ' it carried from its previous use.
        If Not IsNothing(tranOb) Then
            cmd.Transaction = tranOb
        End If
        ' The insert runs at once. If it throws, the exception travels up through the set methods
        ' to the Catch of the button handler.
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Inserts one USACourseSubjectTrial row through the shared cmd. Unlike
    ''' addUSACourseSubjectAssessment, it assigns tranObj to cmd on every call, Nothing included.
    ''' </summary>
    Private Sub addUSACourseSubjectTrial(CourseSubjectTrialId As Long, CourseSubjectAssessmentId As Long, TermId As Long,
                                         TrialId As Long, TrialOrder As Long, MaxMark As Long, con As OleDb.OleDbConnection, tranObj As OleDb.OleDbTransaction)
        Dim SQL As String = ""

        SQL = "INSERT INTO USACourseSubjectTrial(CourseSubjectTrialId,CourseSubjectAssessmentId,TermId,TrialId,TrialOrder,MaxMark) " &
"VALUES(" & strCSV(CourseSubjectTrialId, CourseSubjectAssessmentId, TermId,
                       TrialId, TrialOrder, MaxMark) & ")"
        cmd.CommandText = SQL
        cmd.Connection = con
        cmd.Transaction = tranObj
        cmd.ExecuteNonQuery()

    End Sub
#End Region
#Region "New Data"
    ''' <summary>
    ''' Gate of btnDelete_Click. At least one course must be checked in the new-model list.
    ''' </summary>
    Private Function isValidSaveNEW() As Boolean
        If lvNewTabulation.CheckedItems.Count = 0 Then
            uMsgE("Select Course")
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns True when no checked new-model course has trial mark entries. The first blocked
    ''' course shows the message and makes it return False.
    ''' </summary>
    Private Function isExistTrialMarkEntryDoneNew() As Boolean
        For j As Integer = 0 To lvNewTabulation.CheckedItems.Count - 1

            ' The same per-course rules apply before returning a course to the old model.
            If isPatchExistTrialMarkEntry(lvNewTabulation.CheckedItems(j).SubItems(2).Text, conSchool, Nothing) = True Then
                uMsgE("Cannot change to RALLEREL 2017-18 Model, Mark Entry already done." & vbNewLine & " If you want to continue please Delete Mark Entry.")
                Return False

            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns True when no checked course has sub-subject mark entries. Any row found blocks the
    ''' whole selection.
    ''' </summary>
    Private Function isExistSubSubjectMarkEntryDoneNew()
        For j As Integer = 0 To lvNewTabulation.CheckedItems.Count - 1

            If getDataTable("SELECT DISTINCT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId
                                            FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId
                                            WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))", conSchool, Nothing).Rows.Count > 0 Then
                uMsgE("Cannot change to RALLEREL 2017-18  Model, Sub Subject Mark Entry already done." & vbNewLine & " If you want to continue please Delete Mark Entry.")
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns True when no division of a checked course has uploaded marks. It is the last check
    ''' before the prompt.
    ''' </summary>
    Private Function isExistMarkUploadedNew()
        For j As Integer = 0 To lvNewTabulation.CheckedItems.Count - 1

            If getDataTable("SELECT USAUploadMark.*
                                   FROM Divisions INNER JOIN USAUploadMark ON Divisions.DivisionId = USAUploadMark.DivisionId
                                   WHERE (((Divisions.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))", conSchool, Nothing).Rows.Count > 0 Then
                uMsgE("Cannot change to RALLEREL 2017-18  Model,  Mark Entry already Uploaded." & vbNewLine & " If you want to continue please Cancel Uploaded Mark Entry.")
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' For each checked new-model course, clears the same tables as DeleteOldToNew in the same
    ''' child-before-parent order, all inside tranObj. It ends with the assessment delete and
    ''' removes no USACourseSubject row. The Work Education subject is added back by SaveNewToOld
    ''' instead.
    ''' </summary>
    Private Sub DeleteNewToOld(tranObj As OleDb.OleDbTransaction)
        For j As Integer = 0 To lvNewTabulation.CheckedItems.Count - 1
            Dim sql As String = ""
            sql = "DELETE USACourseFinalSettingDet.*
                            FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                            INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId)
                            INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                            WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            ' CLng converts the hidden CourseId text for the WHERE clause. Text that is not
            ' numeric throws, and the inner Catch of btnDelete_Click rolls back.
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USACourseFinalSetting.*
                            FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)
                            INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                            WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USACoursePeriodicAssessmentDet.*
                                FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                                WHERE (((USACoursePeriodicAssessment.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & ")) "
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            ' Periodic assessment rows are removed in this direction too, and SaveNewToOld does
            ' not rebuild them.
            cmd.ExecuteNonQuery()

            sql = "DELETE USACoursePeriodicAssessment.*
                                FROM USACoursePeriodicAssessment
                                WHERE (((USACoursePeriodicAssessment.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()


            sql = "DELETE USAUserPowerFinalTool.*
                        FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            ' User power rows are deleted in the same order as in DeleteOldToNew: FinalTool and
            ' FinalOption, then USAUserPowerFinal, then the rows on USACourseSubject.
            cmd.ExecuteNonQuery()

            sql = "DELETE  USAUserPowerFinalOption.*
                        FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE  USAUserPowerFinal.*
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USAUserPowerSubSubject.*
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USAUserPower.*
                            FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                            WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = " DELETE USACourseSubjectToolCriteria.*
                              FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId
                              WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            ' Tool criteria go before trial tools, because the criteria are found by joining
            ' through USACourseSubjectTrialTool.
            cmd.ExecuteNonQuery()

            sql = "DELETE USACourseSubjectTrialTool.*
                             FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                             WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql = "DELETE USACourseSubSubjectTrialTool.*
                        FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            ' Sub-subject tools go before their sub-subject tests, which the tools' delete joins
            ' through.
            cmd.ExecuteNonQuery()

            sql = "DELETE USACourseSubSubjectTrial.*
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()

            sql =
                "DELETE USACourseSubjectTrial.*
                         FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON 
                         USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON
                         USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                         WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "));"

            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            ' Tests go before assessments, because this delete joins through
            ' USACourseSubjectAssessment.
            cmd.ExecuteNonQuery()

            sql =
            "DELETE USACourseSubjectAssessment.*  FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
            " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " &
            " USACourseSubjectAssessment.CourseSubjectId WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "));"
            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
            ' Every assessment of the course goes, scholastic and co-scholastic, so
            ' unSetCourseSubjectAssessmentType starts from none.
            cmd.ExecuteNonQuery()

        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the old-model settings for each checked course of the new-model list. It re-adds
    ''' the Part 2 Work Education subject, writes the old assessments and tests, and deletes the
    ''' course's USATabulationMethod row. It expects DeleteNewToOld to have emptied the course's
    ''' assessments and tests in the same tranObj.
    ''' </summary>
    Private Sub SaveNewToOld(tranObj As OleDb.OleDbTransaction)
        ' dt is replaced inside the loop. cnst holds the new CourseSubjectId, cntr the Part 2
        ' CoursePartId and supercntr the SlOrder.
        Dim dt As New DataTable
        Dim cnst As Long
        Dim cntr As Long
        Dim supercntr = 0
        ' These are refreshed here as well. The unSet methods branch on the same two fields.
        ninethCourseId = getCourseId(conSchool, gcnstCourseNine, tranObj)
        tenthCourseId = getCourseId(conSchool, gcnstCourseTen, tranObj)
        ' Each checked course completes its subject insert, rebuild and marker delete before the
        ' next one starts.
        For j As Integer = 0 To lvNewTabulation.CheckedItems.Count - 1
            ' Lists the course's distinct Part 1 subject rows inside tranObj. Only the row count
            ' is used below.
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"
            dt = New DataTable
            ' This is the SlOrder for the re-added Work Education subject: the count of distinct
            ' Part 1 subjects plus one. Example: a course with 7 Part 1 subjects gives Work
            ' Education SlOrder 8.
            supercntr = getDataTable(sql, conSchool, tranObj).Rows.Count + 1
            ' getCoursePartId gives the course's Part 2 CoursePartId, the parent under which the
            ' Work Education subject is inserted.
            cntr = getCoursePartId(conSchool, lvNewTabulation.CheckedItems(j).SubItems(2).Text, gcnstPart2Id, tranObj)
            ' A CourseSubjectId is taken even when the course has no Part 2 and the insert below
            ' is skipped.
            cnst = getNewUnreservedId("CourseSubjectId", "USACourseSubject", conSchool, tranObj)
            ' Here an absent Part 2 is signalled by -1, not by 0 as in the other lookups. Without
            ' Part 2 no subject is added, and the id allocated above goes unused.
            If cntr <> -1 Then
                ' This insert must come before unSetCourseSubjectAssessmentType. That method looks
                ' up the Work Education subject with getCourseSubjectId and gives it a
                ' co-scholastic assessment only when it is found.
                addUSACourseSubject(conSchool, cnst, cntr, gcnstWorkEducationId, supercntr, "N")
            End If
            ' Same order as in SaveOldToNew: assessment types first, then tests that look those
            ' types up.
            unSetCourseSubjectAssessmentType(conSchool, lvNewTabulation.CheckedItems(j).SubItems(2).Text, tranObj)
            ' Tests are written after the assessments they look up, including the Work Education
            ' co-scholastic assessment created just before.
            unSetCourseSubjectAssessment(conSchool, lvNewTabulation.CheckedItems(j).SubItems(2).Text, tranObj)
            Dim dtUSATabulationMethod As New DataTable
            ' The marker is looked up after the rebuild, still inside tranObj. The course stays on
            ' the new model if anything above throws.
            dtUSATabulationMethod = getDataTable("SELECT USATabulationMethod.MethodId, USATabulationMethod.CourseId
                                                FROM USATabulationMethod
                                                WHERE (((USATabulationMethod.CourseId)=" & CLng(lvNewTabulation.CheckedItems(j).SubItems(2).Text) & "))", conSchool, tranObj)
            ' When no marker row is found, nothing is deleted. When one exists, only the MethodId
            ' of Rows(0) is removed.
            If dtUSATabulationMethod.Rows.Count > 0 Then
                ' Removing the marker row moves the course back to the old-model list on the next
                ' refresh.
                deleteRecords("USATabulationMethod", "MethodId=" & dtUSATabulationMethod.Rows(0)("MethodId"), conSchool, tranObj)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Inserts one USACourseSubject row from the given ids. SaveNewToOld calls it with
    ''' ReportCardSubject "N" for the Work Education subject it restores.
    ''' </summary>
    Private Sub addUSACourseSubject(con As OleDb.OleDbConnection, CourseSubjectId As Long, CoursePartId As Long,
                                    SubjectId As Long, SlOrder As Long, ReportCardSubject As String)
        ' On Error Resume Next skips any failing statement below. A failed insert is not raised to
        ' btnDelete_Click and does not trigger the rollback there.
        On Error Resume Next
        Dim SQL As String =
            "INSERT INTO USACourseSubject(CourseSubjectId,CoursePartId,SubjectId,SlOrder,ReportCardSubject) " &
            "VALUES (" & strCSV(CourseSubjectId, CoursePartId, SubjectId, SlOrder, strSQL(ReportCardSubject)) & ")"
        ' This reuses the form-level cmd and sets no transaction of its own. The statement runs
        ' under whatever Transaction cmd already holds. The last one assigned is the tranObj from
        ' DeleteNewToOld.
        cmd.CommandText = SQL
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Writes the old-model USACourseSubjectAssessment rows for one course. Zero-weight
    ''' co-scholastic rows follow for gcnstWorkEducationId, gcnstArtEducationId and
    ''' gcnstHealthAndPhysicalEducationId in Part 2 and gcnstDisciplineId in Part 3, where the
    ''' course has them. unSetCourseSubjectAssessment reads these rows back.
    ''' </summary>
    Private Sub unSetCourseSubjectAssessmentType(con As OleDb.OleDbConnection, CourseId As Long, sqlTran As OleDb.OleDbTransaction)
        Dim supercntr As Long
        Dim cntr As Long
        Dim dt As New DataTable
        ' The old model for these courses has four assessments: 10+5+5+80 = 100. All tests go in
        ' Term1.
        If CourseId = ninethCourseId Or CourseId = tenthCourseId Then
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"

            dt = New DataTable
            ' The read runs inside sqlTran, after the Work Education insert. That subject sits in
            ' Part 2, so it is not in this Part 1 list.
            dt = getDataTable(sql, conSchool, sqlTran)

            If dt.Rows.Count > 0 Then

                For dtCntr = 0 To dt.Rows.Count - 1
                    If dt.Rows(dtCntr)("SubjectId") = gcnstEnglishId Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage2Id Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage3Id Or dt.Rows(dtCntr)("SubjectId") = gcnstMathematicsId Or
                  dt.Rows(dtCntr)("SubjectId") = gcnstScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstSocialScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstHindiId Or dt.Rows(dtCntr)("SubjectId") = gcnstMalayalamId Or
                  dt.Rows(dtCntr)("SubjectId") = gcnstSanskritId Or dt.Rows(dtCntr)("SubjectId") = gcnstArabicId Or dt.Rows(dtCntr)("SubjectId") = gcnstUrduId Then
                        ' Example: base 500 gives 500 for gcnstPeriodicalTestId (order 1), 501 for
                        ' gcnstNoteBookSubmissionId (order 2), 502 for enrichment (order 3) and
                        ' 503 for the annual exam (order 4).
                        supercntr = getNewUnreservedId("CourseSubjectAssessmentId", "USACourseSubjectAssessment", con, sqlTran)
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstPeriodicalTestId, 10, 1, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstNoteBookSubmissionId, 5, 2, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstSubjectEnrichmentActivityId, 5, 3, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstAnnualExamId, 80, 4, "Y", sqlTran)

                    End If
                Next
            End If
        Else
            ' Two-term layout: the same first three rows, then half yearly and annual at 80 each
            ' with orders 4 and 5, which makes five rows per subject.
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"

            dt = New DataTable
            dt = getDataTable(sql, conSchool, sqlTran)

            If dt.Rows.Count > 0 Then

                For dtCntr = 0 To dt.Rows.Count - 1
                    If dt.Rows(dtCntr)("SubjectId") = gcnstEnglishId Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage2Id Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage3Id Or dt.Rows(dtCntr)("SubjectId") = gcnstMathematicsId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstSocialScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstHindiId Or dt.Rows(dtCntr)("SubjectId") = gcnstMalayalamId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstSanskritId Or dt.Rows(dtCntr)("SubjectId") = gcnstArabicId Or dt.Rows(dtCntr)("SubjectId") = gcnstUrduId Then
                        ' Each qualifying subject starts from a fresh base id, as in the
                        ' single-term branch.
                        supercntr = getNewUnreservedId("CourseSubjectAssessmentId", "USACourseSubjectAssessment", con, sqlTran)
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstPeriodicalTestId, 10, 1, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstNoteBookSubmissionId, 5, 2, "Y", sqlTran)

                        supercntr = supercntr + 1
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstSubjectEnrichmentActivityId, 5, 3, "Y", sqlTran)

                        supercntr = supercntr + 1
                        ' Order 4, the half yearly exam, is the parent of the Term1 exam test.
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstHalfYearlyExamId, 80, 4, "Y", sqlTran)

                        supercntr = supercntr + 1
                        ' Order 5, the annual exam, is the parent of the Term2 exam test.
                        addUSACourseSubjectAssessment(con, supercntr, dt.Rows(dtCntr)("CourseSubjectId"), gcnstAnnualExamId, 80, 5, "Y", sqlTran)

                    End If
                Next
            End If
        End If

        ' Unlike the new model, Work Education gets a co-scholastic row here. It depends on the
        ' subject being inserted at the start of this course's loop in SaveNewToOld.
        cntr = getCourseSubjectId(con, CourseId, gcnstPart2Id, gcnstWorkEducationId, sqlTran)
        If cntr <> 0 Then
            ' Example: after scholastic ids ending at 504, Work Education gets 505 and the next
            ' co-scholastic subject found gets 506. A subject that is not found leaves no gap.
            supercntr = supercntr + 1
            addUSACourseSubjectAssessment(con, supercntr, cntr, gcnstCoScholasticId, 0, 1, "N", sqlTran)
        End If
        ' The remaining three lookups use the same subjects and parts as
        ' setCourseSubjectAssessmentType.
        cntr = getCourseSubjectId(con, CourseId, gcnstPart2Id, gcnstArtEducationId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectAssessment(con, supercntr, cntr, gcnstCoScholasticId, 0, 1, "N", sqlTran)
        End If
        cntr = getCourseSubjectId(con, CourseId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectAssessment(con, supercntr, cntr, gcnstCoScholasticId, 0, 1, "N", sqlTran)
        End If
        ' gcnstDisciplineId is searched in Part 3.
        cntr = getCourseSubjectId(con, CourseId, gcnstPart3Id, gcnstDisciplineId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectAssessment(con, supercntr, cntr, gcnstCoScholasticId, 0, 1, "N", sqlTran)
        End If


    End Sub
    ''' <summary>
    ''' Writes the old-model tests for one course. Each group looks up its parent assessment,
    ''' written by unSetCourseSubjectAssessmentType, with getCourseSubjectAssessmentId, and the
    ''' returned id is used as it comes.
    ''' </summary>
    Private Sub unSetCourseSubjectAssessment(con As OleDb.OleDbConnection, CourseId As Long, Optional sqlTran As Object = Nothing)
        ' SubjectId holds the parent assessment id, supercntr the running test id and cntr a
        ' co-scholastic assessment id.
        Dim SubjectId As Long
        Dim supercntr As Long
        Dim cntr As Long

        Dim dt As New DataTable
        ' Old-model single-term tests are PT1 to PT3 (MaxMark 50, orders 1 to 3), NBS (25, order
        ' 4), SEA (25, order 5) and Annual (50, order 6), all in Term1.
        If CourseId = ninethCourseId Or CourseId = tenthCourseId Then
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"

            dt = New DataTable
            dt = getDataTable(sql, conSchool, sqlTran)

            If dt.Rows.Count > 0 Then
                For dtCntr = 0 To dt.Rows.Count - 1
                    If dt.Rows(dtCntr)("SubjectId") = gcnstEnglishId Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage2Id Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage3Id Or dt.Rows(dtCntr)("SubjectId") = gcnstMathematicsId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstSocialScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstHindiId Or dt.Rows(dtCntr)("SubjectId") = gcnstMalayalamId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstSanskritId Or dt.Rows(dtCntr)("SubjectId") = gcnstArabicId Or dt.Rows(dtCntr)("SubjectId") = gcnstUrduId Then

                        ' The periodical test parent is looked up before the base id for the tests
                        ' is taken.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstPeriodicalTestId, sqlTran)
                        supercntr = getNewUnreservedId("CourseSubjectTrialId", "USACourseSubjectTrial", con, sqlTran)
                        ' Example: base 600 gives PT1 to PT3 the ids 600 to 602, NBS 603, SEA 604
                        ' and the annual exam 605.
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPT1TrialId, 1, 50, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPT2TrialId, 2, 50, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPT3TrialId, 3, 50, con, sqlTran)

                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstNoteBookSubmissionId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con, sqlTran)

                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstSubjectEnrichmentActivityId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con, sqlTran)

                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstAnnualExamId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con, sqlTran)
                    End If
                Next
            End If
        Else
            Dim sql As String = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"

            dt = New DataTable
            dt = getDataTable(sql, conSchool, sqlTran)

            If dt.Rows.Count > 0 Then
                For dtCntr = 0 To dt.Rows.Count - 1
                    If dt.Rows(dtCntr)("SubjectId") = gcnstEnglishId Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage2Id Or dt.Rows(dtCntr)("SubjectId") = gcnstLanguage3Id Or dt.Rows(dtCntr)("SubjectId") = gcnstMathematicsId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstSocialScienceId Or dt.Rows(dtCntr)("SubjectId") = gcnstHindiId Or dt.Rows(dtCntr)("SubjectId") = gcnstMalayalamId Or
                    dt.Rows(dtCntr)("SubjectId") = gcnstSanskritId Or dt.Rows(dtCntr)("SubjectId") = gcnstArabicId Or dt.Rows(dtCntr)("SubjectId") = gcnstUrduId Then

                        ' Same start as the single-term branch: the parent is found first, then a
                        ' fresh base id.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstPeriodicalTestId, sqlTran)
                        supercntr = getNewUnreservedId("CourseSubjectTrialId", "USACourseSubjectTrial", con, sqlTran)

                        ' In two terms, TrialOrder restarts per term: PT 1 and 2, NBS 3, SEA 4,
                        ' then the exam at 5. The exam is Half Yearly in Term1 and Annual in
                        ' Term2.
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPT1TrialId, 1, 50, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstPT2TrialId, 2, 50, con, sqlTran)
                        supercntr = supercntr + 1
                        ' Term2 repeats the periodic tests with the same TrialIds and the same
                        ' parent. Only TermId differs.
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstPT1TrialId, 1, 50, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstPT2TrialId, 2, 50, con, sqlTran)

                        ' Example: base 700 gives PT 700 to 703, NBS 704 and 705, SEA 706 and 707,
                        ' half yearly 708 and annual 709, ten tests per subject.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstNoteBookSubmissionId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con, sqlTran)


                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstSubjectEnrichmentActivityId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con, sqlTran)

                        ' The half yearly exam test attaches to the order 4 assessment and sits
                        ' only in Term1.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstHalfYearlyExamId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con, sqlTran)

                        ' The annual exam test attaches to the order 5 assessment and sits only in
                        ' Term2.
                        SubjectId = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, dt.Rows(dtCntr)("SubjectId"), gcnstAnnualExamId, sqlTran)
                        supercntr = supercntr + 1
                        addUSACourseSubjectTrial(supercntr, SubjectId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con, sqlTran)
                    End If
                Next
            End If
        End If

        ' Same rule as in the new model: a 0 lookup means no co-scholastic row exists, and the
        ' subject is skipped. Otherwise it gets one test per term with MaxMark 0.
        cntr = getCourseSubjectAssessmentId(con, CourseId, gcnstPart2Id, gcnstWorkEducationId, gcnstCoScholasticId, sqlTran)

        If cntr <> 0 Then

            ' Work Education's two tests continue the counter from the last scholastic test, with
            ' TrialOrder 1 in Term1 and 2 in Term2.
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm1Id, gcnstWETrialId, 1, 0, con, sqlTran)
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm2Id, gcnstWETrialId, 2, 0, con, sqlTran)
        End If
        ' Same pair of tests with gcnstAETrialId for the Part 2 gcnstArtEducationId subject.
        cntr = getCourseSubjectAssessmentId(con, CourseId, gcnstPart2Id, gcnstArtEducationId, gcnstCoScholasticId, sqlTran)
        If cntr <> 0 Then

            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm1Id, gcnstAETrialId, 1, 0, con, sqlTran)
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm2Id, gcnstAETrialId, 2, 0, con, sqlTran)
        End If
        ' Same pair with gcnstHPETrialId.
        cntr = getCourseSubjectAssessmentId(con, CourseId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, gcnstCoScholasticId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm1Id, gcnstHPETrialId, 1, 0, con, sqlTran)
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm2Id, gcnstHPETrialId, 2, 0, con, sqlTran)
        End If

        ' The gcnstDisciplineId assessment is searched in Part 3, as in
        ' unSetCourseSubjectAssessmentType.
        cntr = getCourseSubjectAssessmentId(con, CourseId, gcnstPart3Id, gcnstDisciplineId, gcnstCoScholasticId, sqlTran)
        If cntr <> 0 Then
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm1Id, gcnstDisciplineTrialId, 1, 0, con, sqlTran)
            supercntr = supercntr + 1
            addUSACourseSubjectTrial(supercntr, cntr, gcnstTerm2Id, gcnstDisciplineTrialId, 2, 0, con, sqlTran)
        End If
    End Sub
#End Region
#Region "OLD & NEW DATA"
#End Region
    ''' <summary>
    ''' Runs once when the form loads. An exception resets the cursor and is passed to errorTrap.
    ''' lblNote explains the effect of a move in either direction.
    ''' </summary>
    Private Sub frmNewTabulationMethod_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            init()
            ' Focus is put on cboSection once more after init, so the form opens with the section
            ' combo active.
            Me.cboSection.Select()
            ' The doubled ampersand shows as a single "&" in the label text.
            lblNote.Text = "Note:- All Settings including Tool, Criteria, Sub Subject && Conversions will be deleted " & Environment.NewLine & "and corresponding Model Settings will be applied."
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' errorTrap receives the message and the fixed text "Item", and how the error is shown
            ' is decided there.
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#Region "Old Data Tabulation Method"
    ''' <summary>
    ''' Refills both lists from the database for the chosen section.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            ' The handler acts only while the combo box has focus. A SelectedIndexChanged raised
            ' while another control is active, for example during the rebinding in refreshForm,
            ' leaves the lists untouched.
            If Not IsNothing(Me.ActiveControl) Then
                ' The test compares the control's Name, so renaming cboSection in the designer
                ' would make this handler skip every refill.
                If Me.ActiveControl.Name = "cboSection" Then
                    ' Both lists are rebuilt together. Each course appears in exactly one of them,
                    ' depending on its marker row.
                    If cboSection.SelectedValue <> Nothing Then
                        ' The columns are rebuilt before the items are added, so the select-all
                        ' Tag of both headers is cleared for the new section.
                        fillListHeader()
                        setOldTabulation()
                        setNewTabulation()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#Region "Save"
    ''' <summary>
    ''' Moves the checked old-model courses to the new model.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' True only between BeginTransaction and Commit. It tells the Catch whether a Rollback is
        ' possible.
        Dim isTransactionBegin As Boolean = False
        Dim tranObj As OleDb.OleDbTransaction
        Try
            ' Each check shows its own message and leaves the method. They run in this order:
            ' selection, trial marks, sub-subject marks, uploaded marks.
            If isValidSaveOLD() = False Then Exit Sub
            If isExistTrialMarkEntryDoneOld() = False Then Exit Sub
            If isExistSubSubjectMarkEntryDoneOld() = False Then Exit Sub
            If isExistMarkUploadedOld() = False Then Exit Sub
            ' The prompt comes after the mark checks, so the user is not asked to confirm a change
            ' that would be refused.
            If validChangeOldToNew() = False Then
                Exit Sub
            End If
            ' The wait cursor stays until the success path or the Catch sets it back.
            Me.Cursor = Cursors.WaitCursor
            ' The checks above run on conSchool with no transaction, before it begins. Nothing is
            ' changed when any check fails or the user answers No.
            tranObj = conSchool.BeginTransaction
            ' The flag is set only after BeginTransaction returns, so a failure inside
            ' BeginTransaction leaves it False.
            isTransactionBegin = True
            ' The deletes must run before SaveOldToNew. Both work on the same CourseId, and the
            ' rebuild inserts fresh assessment rows. The old rows therefore have to be gone first,
            ' or the course would carry both models' assessments side by side. Both steps share
            ' tranObj, so any failure rolls back the deletes as well.
            DeleteOldToNew(tranObj)
            SaveOldToNew(tranObj)
            ' Commit makes the deletes and inserts of all checked courses permanent together.
            tranObj.Commit()
            ' The flag is cleared right after Commit, so an exception in the reload below does not
            ' try to roll back a committed transaction.
            isTransactionBegin = False
            ' Reloading the columns also resets the header checkbox Tag, so the select-all box
            ' shows unchecked after a save.
            fillListHeader()
            ' The moved courses now have marker rows, so they leave the old-model list and appear
            ' in the new-model list.
            setOldTabulation()
            setNewTabulation()
            uMsgI("Updated Successfully")
            btnSave.Select()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Rollback is attempted only once the transaction exists. An exception thrown during
            ' validation or the prompt has nothing to undo.
            If isTransactionBegin = True Then
                tranObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
#End Region
#Region "New Data Tabulation Method"
    ''' <summary>
    ''' Moves the checked new-model courses back to the old model, with the same steps as
    ''' btnSave_Click in the other direction. The flag and the inner Try sit inside an outer Try. An
    ''' exception raised within the inner Catch, such as one from Rollback, reaches the outer
    ''' handler.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDb.OleDbTransaction
        Try
            Dim isTransactionBegin As Boolean = False
            Try
                If isValidSaveNEW() = False Then Exit Sub
                If isExistTrialMarkEntryDoneNew() = False Then Exit Sub
                If isExistSubSubjectMarkEntryDoneNew() = False Then Exit Sub
                If isExistMarkUploadedNew() = False Then Exit Sub
                ' Confirmation is asked last for the same reason as on the save side.
                If validChangeNewToOld() = False Then Exit Sub
                Me.Cursor = Cursors.WaitCursor
                ' The mark checks above ran on conSchool with no transaction. The transaction
                ' starts only after the user confirms.
                tranObj = conSchool.BeginTransaction
                isTransactionBegin = True
                ' The same order applies in this direction. Clear every setting of the course
                ' first, then let SaveNewToOld rebuild the old model inside the same transaction.
                DeleteNewToOld(tranObj)
                SaveNewToOld(tranObj)
                tranObj.Commit()
                ' Cleared after Commit for the same reason as on the save side.
                isTransactionBegin = False
                fillListHeader()
                setOldTabulation()
                setNewTabulation()
                uMsgI("Updated Successfully")
                ' Focus moves to btnSave after this move as well.
                btnSave.Select()
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                If isTransactionBegin = True Then
                    tranObj.Rollback()
                End If
                Me.Cursor = Cursors.Default
                errorTrap(ex.Message, "Item")
            End Try
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Paints the header of the old-model list. Column 0 gets a drawn checkbox that shows the
    ''' select-all state from its Tag, and the other headers use the default drawing.
    ''' DrawColumnHeader is raised only while the list's OwnerDraw is on.
    ''' </summary>
    Private Sub lvOldTabulation_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles lvOldTabulation.DrawColumnHeader
        Try
            If e.ColumnIndex = 0 Then
                ' The background is drawn first, so the checkbox is painted over it.
                e.DrawBackground()
                Dim isChecked As Boolean = False
                Try
                    ' The column Tag holds the select-all state. Convert.ToBoolean returns False
                    ' for an empty Tag, and the empty Catch treats any other value as unchecked.
                    isChecked = Convert.ToBoolean(e.Header.Tag)
                Catch ex As Exception
                End Try
                ' The checkbox is drawn 4 pixels in from the header's top-left corner, inside the
                ' 25-pixel column.
                CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(e.Bounds.Left + 4, e.Bounds.Top + 4), If(isChecked, CheckBoxState.CheckedNormal, CheckBoxState.UncheckedNormal))
            Else
                ' Only the checkbox column is custom-drawn. Other headers use the default
                ' rendering.
                e.DrawDefault = True
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub lvOldTabulation_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles lvOldTabulation.DrawItem
        Try
            ' With OwnerDraw set, rows are handed back to the default renderer. Only the header
            ' checkbox is painted by hand.
            e.DrawDefault = True
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Handles a header click on the old-model list. Only a click on column 0 has an effect, and
    ''' clicks on the other headers do nothing.
    ''' </summary>
    Private Sub lvOldTabulation_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvOldTabulation.ColumnClick
        Try
            If e.Column = 0 Then
                Dim isChecked As Boolean = False
                Try
                    ' The current state is read before it is flipped. The Tag is empty after
                    ' fillListHeader, so the first click checks every item.
                    isChecked = Convert.ToBoolean(lvOldTabulation.Columns(e.Column).Tag)
                Catch ex As Exception
                End Try

                ' Clicking the checkbox header flips the stored state and applies it to every
                ' item. Example: from unchecked, all items become checked.
                lvOldTabulation.Columns(e.Column).Tag = Not isChecked

                For Each itm As ListViewItem In lvOldTabulation.Items
                    ' Setting Checked on each item updates CheckedItems, which the validation,
                    ' delete and save methods read.
                    itm.Checked = Not isChecked
                Next

                ' Invalidate repaints the header so the checkbox shows the new state.
                lvOldTabulation.Invalidate()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same drawing as the old-model header, using this list's own column Tag.
    ''' </summary>
    Private Sub lvNewTabulation_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles lvNewTabulation.DrawColumnHeader
        Try
            If e.ColumnIndex = 0 Then
                e.DrawBackground()
                Dim isChecked As Boolean = False
                Try
                    isChecked = Convert.ToBoolean(e.Header.Tag)
                Catch ex As Exception
                End Try
                CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(e.Bounds.Left + 4, e.Bounds.Top + 4), If(isChecked, CheckBoxState.CheckedNormal, CheckBoxState.UncheckedNormal))
            Else
                e.DrawDefault = True
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Rows of the new-model list are also left to the default drawing.
    ''' </summary>
    Private Sub lvNewTabulation_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles lvNewTabulation.DrawItem
        Try

            e.DrawDefault = True
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The same select-all toggle for the new-model list. It drives which courses btnDelete_Click
    ''' moves.
    ''' </summary>
    Private Sub lvNewTabulation_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvNewTabulation.ColumnClick
        Try
            If e.Column = 0 Then
                Dim isChecked As Boolean = False
                Try
                    ' An empty Tag, or one that cannot be converted, counts as unchecked.
                    isChecked = Convert.ToBoolean(lvNewTabulation.Columns(e.Column).Tag)
                Catch ex As Exception
                End Try

                ' Same toggle as on the old-model list, stored in this list's own column Tag.
                lvNewTabulation.Columns(e.Column).Tag = Not isChecked

                For Each itm As ListViewItem In lvNewTabulation.Items
                    itm.Checked = Not isChecked
                Next

                lvNewTabulation.Invalidate()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#Region "Refresh, Close"
    ''' <summary>
    ''' Resets the whole form. The lists stay empty until the user picks a section again.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. Any error is reported through errorTrap after the cursor is reset.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
End Class
