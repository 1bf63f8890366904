' Drives the filter combo boxes of a student performance graph and a checklist panel for picking a
' custom set of trials. Each selection handler reacts only to user changes (the focused combo),
' hides the report viewer, refills the combos that depend on it through the fill methods, and
' drops any saved custom trial choice. Picking the custom entry (-9998) in cboTrial loads
' lstCustom from the trial combo and re-ticks saved ids, then shows pnlCustom. OK reads the ticked
' ids into strarray and index, stores them as a row in dsCustom, and copies them into
' cboTrial.Tag. The shared fields ctrl, cmbString, index, strarray, customCourseId, arrayId and
' chkLod carry state between these steps, and dsCustom.Tables(0) must already exist (customok
' builds it) before contentDelete, customAdd, listCheck or the cancel handler run.
Partial Public Class frmStudentPerformanceGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the trial list. The query is chosen from the term, division and student selections,
    ''' and ids are concatenated straight into the SQL text, so the combo values must be numeric.
    ''' </summary>
    Private Sub fillTrial()
        '' display all the trial based on whether a assessment is selected or not

        cboTrial.DataSource = Nothing
        ' DataSource is cleared first because Items cannot be changed while the combo is
        ' data-bound.
        cboTrial.items.clear()

        ' Refreshes cboAssessment.Tag, although the queries below read cboAssessment.SelectedValue
        ' directly.
        getAssementId()


        ' With the term at -99999, the same joins run with WHERE 1=2, so the list gets no trial
        ' rows from the database.
        If cboTerm.SelectedValue = -99999 Then

            '' no term selected: no trial is listed
            mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", _
                                        "USATrialMaster.TrialName", _
                                             "USATrialMaster INNER JOIN " _
                                                & "((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN " _
                                                & "(USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " _
                                                & "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", _
                                                    cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)


        '' fill the trial in combo box

        ElseIf CboDivision.SelectedValue = -9999 And cboTerm.SelectedValue <> -9999 Then

            ' Division at -9999 with a term chosen: trials are limited to the selected student's
            ' own course through the Students join, filtered on AdmissionNo, part 1, assessment
            ' and term.
            mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((((((Courses INNER JOIN " _
                                            & "Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON (Divisions.DivisionId = Students.DivisionId) AND " _
                                            & "(Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject " _
                                            & "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
                                            & "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " _
                                            & "USACourseSubjectTrial.TrialId WHERE (((USACoursePart.PartId)=1) AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ")" _
                                             & " AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ")" _
                                               & " AND ((Students.AdmissionNo)=" & cboStudent.SelectedValue & "))", _
                                            cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        Else

            ' Any other case lists trials for the whole course, using gcnstPart1Id for the part
            ' together with the assessment and term.
            mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", _
                                      "USATrialMaster.TrialName", " (USACoursePart " _
                                         & "INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " _
                                             & "INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN " _
                                                & "USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON " _
                                                    & "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " _
                                                        & "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId " _
                                                         & "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " " _
                                                           & "AND USACoursePart.PartId=" & gcnstPart1Id & " " _
                                                               & "AND USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " " _
                                                                & "AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, _
                                                                     cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Writes the selected trial ids into cboTrial.Tag as text. -9999 gives every listed id, -9998
    ''' gives the saved custom list, and anything else gives the single selected value.
    ''' </summary>
    Private Sub getTrialId()

        '' get trial id from combo box

        cboTrial.Tag = ""
        If cboTrial.SelectedValue = -9999 Then '' ALL
            ' Starts at item 1, so item 0 is never included. Items are cast to DataRowView, so the
            ' combo must be bound to rows that have an "Id" column. Example: Ids 5 and 7 at items
            ' 1 and 2 give Tag "5, 7".
            For i = 1 To cboTrial.Items.Count - 1
                If i = 1 Then
                    Dim rowview As DataRowView = cboTrial.Items(i)
                    cboTrial.Tag = rowview.Item("Id").ToString()
                Else
                    Dim rCon As DataRowView = cboTrial.Items(i)
                    cboTrial.Tag += ", " + rCon.Item("Id").ToString()
                End If
            Next
        ElseIf cboTrial.SelectedValue = -9998 Then '' CUSTOM
            ' customCourseId is the comma list built by customAdd, with no spaces, for example
            ' "12,40".
            cboTrial.Tag = customCourseId
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If

    End Sub
    ''' <summary>
    ''' Same Tag rule as getTrialId, without the ALL case.
    ''' </summary>
    Private Sub getAssementId()

        '' get assessment id from combo box

        cboAssessment.Tag = ""
        If cboAssessment.SelectedValue = -9998 Then '' CUSTOM
            cboAssessment.Tag = customCourseId
        Else
            cboAssessment.Tag = cboAssessment.SelectedValue
        End If

    End Sub
    ''' <summary>
    ''' Collects the ids of ticked checklist rows into the front of strarray and leaves their count
    ''' in index, which customAdd and btnCustomOK rely on.
    ''' </summary>
    Private Sub customOKk()
        ' strarray must already be allocated, because Array.Clear throws on Nothing. The array
        ' only ever grows, so entries past index are zeroed leftovers that are never read.
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then

                ' SubItems(1) is the hidden zero-width "Id" column set up by listLoad. Example:
                ' rows 0 and 3 ticked with ids 12 and 40 give strarray(0)=12, strarray(1)=40 and
                ' index=2.
                strarray(index) = lstCustom.Items(i).SubItems(1).Text ' get a array of customized courses ids
                index = index + 1
            End If

        Next

    End Sub
    ''' <summary>
    ''' Clears the saved custom selections and defines the Name/Condition/Id table that the other
    ''' custom methods index as Tables(0).
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")

    End Sub
    ''' <summary>
    ''' Removes every saved custom row whose Name matches. It does nothing when the table or its
    ''' rows are absent.
    ''' </summary>
    Private Sub contentDelete(Name As String)

        If dsCustom.Tables.Count > 0 Then

            If dsCustom.Tables(0).Rows.Count > 0 Then
                For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                    If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                        dsCustom.Tables(0).Rows(i).Delete() ' delete the row

                    End If
                Next
                ' Commits the deletions so the removed rows stop counting in Rows.Count, which
                ' customAdd uses as the index of its new row.
                dsCustom.AcceptChanges() '' accept the changes

            End If

        End If
    End Sub


    ''' <summary>
    ''' Saves one custom selection row. It uses only the first index entries of value, so customOKk
    ''' must run first, and index must be above 0 or customCourseId keeps its previous text.
    ''' </summary>
    Private Sub customAdd(Name As String, value() As Integer)

        '' adding value to custom dataset 
        dsCustom.AcceptChanges()

        Dim wherecon As String

        Dim i As Integer
        Dim row As Integer ' to get the last no of row count



        ' Builds the comma list without spaces. Values 12 and 40 give "12,40".
        For i = 0 To index - 1

            If i = 0 Then
                customCourseId = value(i)
            Else
                customCourseId = customCourseId & "," & value(i)
            End If
        Next

        ' For example, Name N and ids 12,40 give Condition "N IN(12,40) ".
        wherecon = Name & " IN(" & customCourseId & ") "

        ' Committing pending changes at the top keeps this count equal to the index that Rows.Add
        ' gives the new row.
        row = dsCustom.Tables(0).Rows.Count ' to get rows count so that we can add the value to that particular row (so that no rows are deleted)

        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(row).Item("Name") = Name
        dsCustom.Tables(0).Rows(row).Item("Condition") = wherecon
        dsCustom.Tables(0).Rows(row).Item("Id") = customCourseId


    End Sub
    ''' <summary>
    ''' Refills the checklist from the combo and re-ticks the ids saved under Name. Each Checked =
    ''' True raises lstCustom_ItemCheck, which recomputes the select-all box.
    ''' </summary>
    Private Sub listCheck(Name As String, cbo As ComboBox)

        '' checks the previous selected list (If CHECK USED HERE)


        '' clear the array 
        If IsNothing(arrayId) = False Then
            ' Only blanks the entries and keeps the old length, so when no saved row matches
            ' below, no stale id can re-tick a row.
            Array.Clear(arrayId, 0, arrayId.length)
        End If

        lstCustom.Items.Clear()

        If cbo.Name = cboTrial.Name Then




            ' Items 0 and 1 are skipped. Each row gets its text in the "Select" column, Item(0) in
            ' the hidden "Id" column and Item(1) in "Name", matching the columns from listLoad.
            For i = 2 To cbo.Items.Count - 1
                Dim lv As New ListViewItem

                lv.SubItems.Add(cbo.Items(i).Item(0))
                lv.SubItems.Add(cbo.Items(i).Item(1))

                lstCustom.Items.Add(lv)

            Next
        End If
        ' If several rows share Name, the last one wins. btnCustomOK deletes the old row before
        ' adding, so normally there is one.
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i).Item("Id"), ",")
            End If

        Next


        If IsNothing(arrayId) = False Then
            For i = 0 To arrayId.Length - 1
                For j = 0 To lstCustom.Items.Count - 1
                    ' Compared as text, because Split yields strings and SubItems hold text.
                    If arrayId(i) = (lstCustom.Items(j).SubItems(1).Text) Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' Reads ctrl rather than the cbo argument, so ctrl must be set to the calling combo first, as
    ''' cboTrial_SelectedIndexChanged does.
    ''' </summary>
    Private Sub showSelectCustom(cbo As ComboBox)
        pnlCustom.Visible = True

        If ctrl.Name = "cboTrial" Then
            ' Passes 0 here. The OK and Cancel handlers pass 1 over the same controls when the
            ' panel closes.
            uEnableControls(0, cboCourse, cboSubject, CboDivision, cboTerm, cboStudent, btnSelStudents, cboStudent, cboAssessment, cboTrial, rbnAssessment, rbnBar, rbnLine, rbnSubject, btnView)
        End If
        pnlCustom.Focus()


        If ctrl.Name = "cboTrial" Then
            pnlCustom.Location = New Point(429, 90)
        End If
        pnlCustom.BringToFront() '' To bring the pnl to Front 

    End Sub
    ''' <summary>
    ''' Column 1 ("Id", width 0) is hidden and holds the id that customOKk and listCheck read
    ''' through SubItems(1). Column 0 only carries the check box.
    ''' </summary>
    Private Sub listLoad()
        '' Sets the List and adds checkbox and colunm
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub

    Private Sub frmStudentPerfomanceGraph_Load(sender As System.Object, e As System.EventArgs) _
                Handles MyBase.Load
        ' All form setup is in init(), and any exception is reported through errorTrap instead of
        ' stopping the load.
        Try

            ''------------------------------------------------------------------------------------
            '' CODE TO LOAD THE FORM AND NECESSARY CONTROLS ON THE FORM
            init()

            ''------------------------------------------------------------------------------------


        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cboCourse.SelectedIndexChanged

        Try

            ' Runs only when the user changed the combo while it had focus. Programmatic refills
            ' made while another control is focused are ignored.
            If IsNothing(Me.ActiveControl) = False AndAlso Me.ActiveControl.Name = "cboCourse" Then
            Else
                Exit Sub
            End If

            ' Skips the refresh when SelectedValue is Nothing, which can happen while the combo is
            ' rebinding.
            If cboCourse.SelectedValue <> Nothing Then


                ' Dependent lists are refilled from the course down. fillTrial runs last because
                ' its query reads the term, division, student and assessment values set here.
                fillDivision()
                fillTerm()
                fillStudents()
                fillSubject()
                chkCustomSelectAll.Checked = False
                ' Saved custom trial ids belong to the old course, so they are discarded.
                contentDelete(clscustomarray.Trial)

                cboCourse.Focus()
                ' Assessments are refilled only when a specific student is chosen, not the -9999
                ' entry.
                If cboStudent.SelectedValue <> -9999 Then
                    fillAssessment()
                End If

                fillTrial()


                rvStudPerGraph.Visible = False
                cboCourse.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub CboDivision_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) _
                Handles CboDivision.SelectedIndexChanged
        ' The focus and viewer-hide lines after the guard run on every change, including
        ' programmatic ones.
        If IsNothing(Me.ActiveControl) = False AndAlso Me.ActiveControl.Name = "CboDivision" Then
            If CboDivision.SelectedValue <> Nothing Then

                rvStudPerGraph.Visible = False
                CboDivision.Focus()

                fillStudents()
                fillTerm()

            End If
        End If
        CboDivision.Focus()
        rvStudPerGraph.Visible = False
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) _
                Handles cboTerm.SelectedIndexChanged

        ' Trials are refilled even when the term is -99999, which leaves the list empty through
        ' the WHERE 1=2 branch of fillTrial.
        If IsNothing(Me.ActiveControl) = False AndAlso Me.ActiveControl.Name = "cboTerm" Then
            If cboTerm.SelectedValue <> -99999 Then
                rvStudPerGraph.Visible = False
                cboTerm.Focus()

                fillSubject()
                fillAssessment()
            End If

            fillTrial()
            chkCustomSelectAll.Checked = False
            ' The old custom trial ids may not exist under the new term, so they are dropped.
            contentDelete(clscustomarray.Trial)


            cboCourse.Focus()

        End If
        cboTerm.Focus()
        rvStudPerGraph.Visible = False
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) _
                Handles cboSubject.SelectedIndexChanged

        If IsNothing(Me.ActiveControl) = False AndAlso Me.ActiveControl.Name = "cboSubject" Then
        Else
            Exit Sub
        End If
        If cboSubject.SelectedValue <> -99999 Then
            rvStudPerGraph.Visible = False
            cboSubject.Focus()

        End If
    End Sub


    Private Sub btnView_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnView.Click
        Try

            ' The graph is drawn only when isValidView1 accepts the current selections.
            If isValidView1() Then   ' Single Student Subject Performance

                viewGraph()

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) _
                Handles cboAssessment.SelectedIndexChanged

        If IsNothing(Me.ActiveControl) = False AndAlso Me.ActiveControl.Name = "cboAssessment" Then

            If cboAssessment.SelectedValue <> Nothing Then

                rvStudPerGraph.Visible = False
                ' The trial list depends on the assessment, so it is rebuilt and any custom trial
                ' set is discarded.
                fillTrial()
                chkCustomSelectAll.Checked = False
                contentDelete(clscustomarray.Trial)

                cboAssessment.Focus()
            End If
        End If
        rvStudPerGraph.Visible = False
    End Sub

    Private Sub cboCourse_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) _
                Handles cboCourse.KeyDown
        ' Enter moves focus along a fixed chain: course, division, term, student, btnSelStudents,
        ' subject, assessment, trial, the radio buttons, btnView, then btnRefresh.
        If e.KeyValue = Keys.Enter Then
            CboDivision.Focus()
        End If
    End Sub

    Private Sub CboDivision_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) _
            Handles CboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) _
            Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboStudent.Focus()
        End If
    End Sub

    Private Sub cboStudent_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) _
            Handles cboStudent.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSelStudents.Focus()
        End If
    End Sub

    Private Sub btnSelStudents_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) _
            Handles btnSelStudents.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) _
            Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub

    Private Sub cboAssessment_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) _
            Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Keeps chkCustomSelectAll equal to "every row ticked". ItemCheck fires before the row's
    ''' Checked changes, so the row being changed is judged by e.NewValue and the others by Checked.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try

            For i = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue = CheckState.Unchecked Then
                        ' chkLod = 1 makes chkCustomSelectAll_CheckedChanged skip its loop, so
                        ' unticking one row does not untick all the others.
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    Else

                    End If
                Else
                    If lstCustom.Items(i).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next

            ' chkLod is 0 here, so the CheckedChanged handler runs and sets every row to ticked,
            ' and they are already ticked.
            chkCustomSelectAll.Checked = True

            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors a user change of the select-all box onto every row, unless chkLod marks the change
    ''' as coming from lstCustom_ItemCheck.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) _
                Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i = 0 To lstCustom.Items.Count - 1

                        lstCustom.Items(i).Checked = True

                    Next
                Else
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False

                    Next

                End If

            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Closes the panel without saving. If this combo has no saved custom row, its selection falls
    ''' back to -9999.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCustomCancel.Click

        pnlCustom.Visible = False
        uEnableControls(1, cboCourse, CboDivision, cboSubject, cboTerm, cboStudent, btnSelStudents, _
                        cboStudent, cboAssessment, cboTrial, _
                        rbnAssessment, rbnBar, rbnLine, rbnSubject, btnView, btnRefresh, btnClose)


        Dim Flag As Integer


        ' Flag stays 0 unless a saved row's first column (Name) equals cmbString, meaning a
        ' previous custom choice still exists and the combo may stay on the custom entry.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    Flag = 1

                End If
            Next
        Else
            ' With no saved rows at all, cboTrial is reset to -9999 directly, whichever combo
            ' opened the panel.
            cboTrial.SelectedValue = -9999
        End If
        If Flag = 0 Then
            ctrl.Focus()

            If cmbString = clscustomarray.Assessment Then

                ' A combo with no selection also has its saved rows removed before being set to
                ' -9999.
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Assessment)
                End If

            ElseIf cmbString = clscustomarray.Trial Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Trial)
                End If
            End If

            ctrl.SelectedValue = -9999

        End If

        chkCustomSelectAll.Checked = False
    End Sub

    Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub Label2_Click(sender As System.Object, e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub cboStudents_Enter(sender As System.Object, e As System.EventArgs) Handles cboStudents.Enter

    End Sub

    Private Sub lblAssess_Click(sender As System.Object, e As System.EventArgs) Handles lblAssess.Click

    End Sub

    Private Sub Label12_Click(sender As System.Object, e As System.EventArgs) Handles Label12.Click

    End Sub

    Private Sub cboTrial_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnSubject.Focus()
        End If
    End Sub

    Private Sub rbnSubject_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnAssessment.Focus()
        End If
    End Sub

    Private Sub rbnAssessment_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnBar.Focus()
        End If
    End Sub

    Private Sub rbnBar_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnBar.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnLine.Focus()
        End If
    End Sub

    Private Sub rbnLine_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnLine.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

    Private Sub btnView_KeyDown_1(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles btnView.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnRefresh.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Applies the panel's choice. With rows ticked, the trial selection is replaced and copied
    ''' into cboTrial.Tag. With none ticked, the combo returns to -9999.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click

        customOKk()                                             '' gets all the selected items
        ' index comes from customOKk and is the number of ticked rows.
        If index > 0 Then                                      ''-- If greater than 0 then

            If cmbString = clscustomarray.Trial Then
                contentDelete(clscustomarray.Trial)                 '' deletes content in case if there is anything else
                customAdd(clscustomarray.Trial, strarray)
                ' cboTrial still shows -9998 here, so getTrialId copies the fresh customCourseId
                ' into Tag.
                getTrialId()                                    '' sets the custom id to trial
            End If
        Else


            ' Until ctrl.Focus below, cboTrial is not the active control, so its
            ' SelectedIndexChanged guard stops these assignments from reopening the panel.
            ctrl.SelectedValue = -9999                          '' If nothing is selected then select All

            If cmbString = clscustomarray.Assessment Then

                contentDelete(clscustomarray.Assessment)
                getAssementId()

                fillTrial()

            ElseIf cmbString = clscustomarray.Trial Then
                contentDelete(clscustomarray.Trial)


                getTrialId()
            End If
        End If

        ' When every row is ticked, the combo is forced back onto the custom entry (-9998), and
        ' the Tag or dependent lists are refreshed from it.
        If chkCustomSelectAll.Checked = True Then


            ctrl.SelectedValue = -9998      ''' To select the custom Item
            If cmbString = clscustomarray.Assessment Then


                fillTerm()
                fillTrial()
                getAssementId()

            ElseIf cmbString = clscustomarray.Trial Then


                getTrialId()
            End If
        End If
        ' Focus returns to the combo only after all value changes, so none of them count as user
        ' changes.
        ctrl.Focus()
        pnlCustom.Visible = False

        If ctrl.Name = "cboTrial" Then
            uEnableControls(1, cboCourse, CboDivision, cboSubject, cboTerm, cboStudent, btnSelStudents, _
                                cboStudent, cboAssessment, cboTrial, _
                                rbnAssessment, rbnBar, rbnLine, rbnSubject, btnView, btnRefresh, btnClose)
        End If

    End Sub

    Private Sub btnView_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            btnRefresh.Focus()
        End If
    End Sub

    Private Sub btnRefresh_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            btnClose.Focus()
        End If
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            ' Same user-change guard as the other combos. The -99999 entry and Nothing are
            ' ignored.
            If IsNothing(Me.ActiveControl) = False AndAlso Me.ActiveControl.Name = "cboTrial" Then
            Else
                Exit Sub
            End If

            If cboTrial.SelectedValue <> -99999 And cboTrial.SelectedValue <> Nothing Then

                ' ctrl and cmbString tell showSelectCustom, btnCustomOK and btnCustomCancel which
                ' combo the panel belongs to.
                ctrl = cboTrial         ' Sets the Parent Control
                rvStudPerGraph.Visible = False

                If cboTrial.SelectedValue = -9998 Then

                    ' listCheck runs before the panel is shown so saved ids are ticked. cmbString
                    ' is set afterwards and is read only by the OK and Cancel handlers.
                    listCheck(clscustomarray.Trial, cboTrial)       'First time add code and after that check

                    showSelectCustom(cboTrial)                      ' Shows SelectCustom

                    cmbString = clscustomarray.Trial
                    cboTrial.Focus()

                Else

                    '' Clear the Array - IsNothing
                    If IsNothing(arrayId) = False Then
                        ' Choosing a normal entry discards any custom set: arrayId is blanked, the
                        ' panel hidden, the controls passed 1, the select-all box reset and the
                        ' saved trial row deleted.
                        Array.Clear(arrayId, 0, arrayId.Length)
                    End If
                    pnlCustom.Visible = False

                    '' Enable Controls
                    uEnableControls(1, cboCourse, CboDivision, cboTerm, cboStudent, btnSelStudents, _
                                        cboStudent, cboAssessment, cboTrial, _
                                        rbnAssessment, rbnBar, rbnLine, rbnSubject, btnView, btnRefresh, btnClose)

                    ' Refresh Custom Check All Value
                    chkCustomSelectAll.Checked = False

                    ' Refresh Custom Values
                    contentDelete(clscustomarray.Trial)
                End If
                cboTrial.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) _
        Handles rbnSubject.CheckedChanged
        Try
            ' The checked subject radio button is drawn in bold and the unchecked one in regular
            ' weight, both at size 10.
            If rbnSubject.Checked = True Then
                rbnSubject.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Else
                rbnSubject.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
