' Handles the conversion-mark cleanup, staff lookup, upload-status reset and cascading combo
' refreshes for the mark-entry form. delConversionChecking runs first: it sets PexistConvert,
' TexistConvert and PValues, and asks the user before any deletion. deleteConversion then reads
' those fields and deletes the dependent conversion rows inside the caller's transaction, always
' children before parents. UpdtUploadMark marks matching upload rows as not uploaded in that same
' transaction. The selection-changed handlers refill the downstream combos in dependency order,
' and only when the user changed the combo.
Imports Microsoft.Reporting.WinForms


Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Deletes the stored conversion results that depend on the marks being removed. It relies on
    ''' the flags and PValues left by delConversionChecking, so calling it without that check
    ''' deletes nothing or uses a stale id list.
    ''' </summary>
    Private Sub deleteConversion(ByVal tranObj As OleDb.OleDbTransaction) 'Conversion of Mark
        Dim cmd As New OleDb.OleDbCommand, dr As OleDb.OleDbDataReader, sql As String
        Dim dr2 As DataRow(), dtTmp2, dtFAId, dtTFAId, dtFAAId, dtTemp As DataTable
        ' Conversion rows exist only for the part whose Tag equals gcnstPart1Id; for any other
        ' part this method does nothing.
        If Me.cboPart.Tag = gcnstPart1Id Then
            dtTmp2 = New DataTable : dtFAId = New DataTable : dtTFAId = New DataTable : dtTemp = New DataTable
            If PexistConvert Then
                dtTmp2 = New DataTable : dtTemp = New DataTable : dtFAId = New DataTable
                ' Gathers every periodic-final row for the course and term whose periodic
                ' assessment is in PValues, with its mark and detail ids. All reads and deletes
                ' share tranObj, so they roll back together with the caller's work.
                sql = "Select USAPeriodicAssessmentFinal.PAFinalId, USAPeriodicAssessmentFinalMark.PAFinalMarkId, USAPeriodicAssessmentFinalMarkDet.PAFinalMarkDetId FROM ((((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal On USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinalMark On USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet On USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On (USACourseSubjectTrial.TermId = USAPeriodicAssessmentFinal.TermId) And (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                    "WHERE (((USACoursePart.CourseId)=" & Me.cboCourse.SelectedValue & ") And ((USAPeriodicAssessmentFinal.TermId)=" & Me.cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")))"
                dt = getDataTable(sql, conSchool, tranObj)
                ' The joins repeat each id once per child row, so distinct copies are taken. For
                ' example, one final with two marks of three details each yields 6 rows but only 1
                ' PAFinalId, 2 PAFinalMarkId and 6 PAFinalMarkDetId.
                dtTmp2 = dt.DefaultView.ToTable(True, "PAFinalMarkDetId")
                dtTemp = dt.DefaultView.ToTable(True, "PAFinalMarkId")
                dtFAId = dt.DefaultView.ToTable(True, "PAFinalId")

                ' Deletion goes detail, then mark, then final, so no row is removed while child
                ' rows still point at it.
                For i As Integer = 0 To dtTmp2.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkDetId=" & dtTmp2.Rows(i).Item("PAFinalMarkDetId"), conSchool, tranObj)
                Next
                For i As Integer = 0 To dtTemp.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinalMark", "PAFinalMarkId=" & dtTemp.Rows(i).Item("PAFinalMarkId"), conSchool, tranObj)
                Next
                For i As Integer = 0 To dtFAId.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinal", "PAFinalId=" & dtFAId.Rows(i).Item("PAFinalId"), conSchool, tranObj)
                Next
            End If

            ' The term branch removes term-level finals for the selected term and keeps any
            ' overall final that other terms still use.
            If TexistConvert Then
                dtTmp2 = New DataTable : dtFAId = New DataTable : dtTFAId = New DataTable
                ' The query is filtered only by course, so dt also holds rows of other terms; the
                ' later overall-final check needs them.
                sql = "Select USACourseFinalOverAll.FinalId, USACourseFinalTerm.FinalTermId, USACourseFinalAssessment.FinalAssessmentId,USACourseFinalTerm.TermId From USACoursePart INNER Join (USACourseSubject INNER Join ((USACourseFinalOverAll INNER Join USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER Join USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) On USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId " &
                    "Where (((USACoursePart.CourseId) =" & Me.cboCourse.SelectedValue & ")) "
                dt = getDataTable(sql, conSchool, tranObj)
                ' Narrows the course rows to the selected term; dt itself stays unfiltered.
                dr2 = dt.Select("TermId=" & cboTerm.SelectedValue)

                ' CopyToDataTable throws on an empty row array, hence the guard. With no match the
                ' three id tables stay empty, and the loops below do nothing.
                If dr2.Count > 0 Then
                    dtTemp = dr2.CopyToDataTable()
                    dtTmp2 = dtTemp.DefaultView.ToTable(True, "FinalAssessmentId")
                    dtTFAId = dtTemp.DefaultView.ToTable(True, "FinalTermId")
                    dtFAId = dtTemp.DefaultView.ToTable(True, "FinalId")
                End If

                ' Assessments are deleted before the term rows that own them, and term rows before
                ' the overall finals.
                For i As Integer = 0 To dtTmp2.Rows.Count - 1
                    deleteRecords("USACourseFinalAssessment", "FinalAssessmentId=" & dtTmp2.Rows(i).Item("FinalAssessmentId"), conSchool, tranObj)
                Next

                For i As Integer = 0 To dtTFAId.Rows.Count - 1
                    deleteRecords("USACourseFinalTerm", "FinalTermId=" & dtTFAId.Rows(i).Item("FinalTermId"), conSchool, tranObj)
                Next

                For i As Integer = 0 To dtFAId.Rows.Count - 1
                    ' An overall final is deleted only when no row in the unfiltered dt links it
                    ' to another term. For example, FinalId 12 with terms 1 and 2, while term 1 is
                    ' being cleared, has a term-2 row and is kept.
                    dr2 = dt.Select("FinalId=" & dtFAId.Rows(i).Item("FinalId") & " And TermId <>" & Me.cboTerm.SelectedValue)
                    If dr2.Count = 0 Then
                        deleteRecords("USACourseFinalOverAll", "FinalId=" & dtFAId.Rows(i).Item("FinalId"), conSchool, tranObj)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Decides whether the caller may go on. It returns False only when conversion rows exist and
    ''' the user answers No, and as a side effect it sets the flags and PValues that
    ''' deleteConversion needs.
    ''' </summary>
    Private Function delConversionChecking() As Boolean
        Dim cmd As New OleDb.OleDbCommand, dr As OleDb.OleDbDataReader, sql, sql2 As String
        ' Reset first so a False result from an earlier selection never leaks into a later
        ' deleteConversion.
        PexistConvert = False : TexistConvert = False
        If Me.cboPart.Tag = gcnstPart1Id Then
            Dim dt As New DataTable
            PValues = String.Empty : Dim i As Integer = 0
            sql2 = String.Empty
            ' The assessment combo holds a CourseSubjectAssessmentId, so the subquery maps it to
            ' the AssessmentId that the periodic-assessment setup is keyed on.
            sql = "SELECT USACoursePeriodicAssessment.PeriodicAssessmentId From USACoursePeriodicAssessment INNER Join USACoursePeriodicAssessmentDet On USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                            Where (((USACoursePeriodicAssessment.CourseId) =" & Me.cboCourse.SelectedValue & ") And ((USACoursePeriodicAssessment.AssessmentId) =  
                            (SELECT USACourseSubjectAssessment.AssessmentId FROM USACourseSubjectAssessment WHERE (((USACourseSubjectAssessment.CourseSubjectAssessmentId)=" & Me.cboAssessment.SelectedValue & "))) )
                            And ((USACoursePeriodicAssessment.TermId) =" & Me.cboTerm.SelectedValue & ") And ((USACoursePeriodicAssessmentDet.TrialId) =" & Me.cboTrial.SelectedValue & ")) "
            dt = getDataTable(sql, conSchool)
            If dt.Rows.Count > 0 Then
                ' Builds a comma list for the SQL IN clause. Ids 4 and 7 give "4,7," and the trim
                ' below leaves "4,7".
                For i = 0 To dt.Rows.Count - 1
                    PValues = PValues & dt.Rows(i).Item("PeriodicAssessmentId") & ","
                Next
                PValues = PValues.TrimEnd(","c)
                ' SELECT DISTINCT 1 yields a row only when a periodic final exists. ExecuteScalar
                ' returns Nothing when there is no row, which leaves the flag False.
                sql = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                 WHERE (((USAPeriodicAssessmentFinal.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")) And ((USACoursePart.CourseId)=" & Me.cboCourse.SelectedValue & ")) "
                cmd = New OleDb.OleDbCommand(sql, conSchool)
                If Not cmd.ExecuteScalar Is Nothing Then PexistConvert = True
            End If
            'Term Exist
            sql = "Select USACourseFinalSetting.FinalSettingId From USACourseFinalSetting INNER Join USACourseFinalSettingDet On USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId 
                            Where (((USACourseFinalSetting.CourseSubjectAssessmentId) =" & Me.cboAssessment.SelectedValue & ") And ((USACourseFinalSettingDet.TrialId) =" & Me.cboTrial.SelectedValue & ") And ((USACourseFinalSetting.TermId) =" & Me.cboTerm.SelectedValue & ")) "
            ' The term-level check applies only when a final setting covers this assessment, trial
            ' and term. The existence query then looks for any course final of that term in the
            ' course.
            dt = getDataTable(sql, conSchool)
            If dt.Rows.Count > 0 Then
                sql2 = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USACourseFinalTerm.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & Me.cboCourse.SelectedValue & ")) "
                cmd = New OleDb.OleDbCommand(sql2, conSchool)
                If Not cmd.ExecuteScalar Is Nothing Then TexistConvert = True
            End If

            ' The prompt is shown once, whichever of the two kinds of conversion rows was found.
            If PexistConvert Or TexistConvert Then
                If MessageBox.Show("Corresponding conversion mark details will be deleted. Do you want continue ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then Return True Else Return False
            Else
                Return True
            End If

        Else
            ' Other parts have no conversion rows, so nothing needs confirming.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Loads the entry author, checker and entry date for the current entry record into the form.
    ''' The optional transaction lets it read rows written by a transaction that has not been
    ''' committed yet.
    ''' </summary>
    Private Sub getStaffDetails(Optional ByVal transObj As OleDb.OleDbTransaction = Nothing)
        ' A value of -1 means there is no entry record. -99999 is the "none" value used for the
        ' staff combos.
        If Me.trialEntryById <> -1 Then
            Dim sql As String
            sql = "SELECT USATrialEntryBy.StaffId, USATrialEntryBy.EntryDate,CheckStaffId From USATrialEntryBy " & _
                    "Where (((USATrialEntryBy.TrialEntryById) =" & trialEntryById & "))"
            ' Assigns the shared dt table, not a local one, so any earlier contents of dt are
            ' replaced.
            dt = getDataTable(sql, conSchool, transObj)
            ' A null StaffId or CheckStaffId maps to the -99999 "none" item, so each combo always
            ' ends on a selectable value.
            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0)("StaffId")) Then
                    Me.cboTeacher.SelectedValue = dt.Rows(0)("StaffId")
                Else
                    Me.cboTeacher.SelectedValue = -99999
                End If
                If Not IsDBNull(dt.Rows(0)("CheckStaffId")) Then
                    Me.cboCheckedBy.SelectedValue = dt.Rows(0)("CheckStaffId")
                Else
                    Me.cboCheckedBy.SelectedValue = -99999
                End If

            Else
                Me.cboTeacher.SelectedValue = -99999
                Me.cboCheckedBy.SelectedValue = -99999
            End If
            Me.dtpDate.Value = dt.Rows(0)("EntryDate")
        Else
            Me.cboTeacher.SelectedValue = -99999
            Me.cboCheckedBy.SelectedValue = -99999
        End If
    End Sub
    ''' <summary>
    ''' Sets UploadStatus to "N" on the matching upload rows so they count as not uploaded. Tool,
    ''' when given, is a comma list of tool ids placed in an IN clause.
    ''' </summary>
    Private Sub UpdtUploadMark(ByVal tranObj As OleDb.OleDbTransaction, Optional ByVal Tool As String = "")
        Dim sql, sql2 As String, cmd As New OleDb.OleDbCommand, dt As DataTable
        ' Only subject-level rows, with no sub-subject, are affected. The optional-subject filter
        ' is added only when an option other than -99999 is chosen.
        sql2 = " AND USAUploadMark.SubSubjectId Is Null "
        If Me.cboOption.SelectedValue <> -99999L Then
            sql2 = sql2 & " AND ((USAUploadMark.SubjectId)= " & cboOption.SelectedValue & ")"
        End If

        ' Checks whether any tool-based upload rows exist for this division, subject, term and
        ' trial.
        sql = "select * from USAUploadMark " &
                "WHERE (((USAUploadMark.DivisionId)=" & Me.cboDivision.SelectedValue & ") AND ((USAUploadMark.CourseSubjectId)=" & Me.cboSubject.SelectedValue & ") AND ((USAUploadMark.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & Me.cboTrial.SelectedValue & ") " & sql2 & " And (ToolId Is Not Null))"
        dt = getDataTable(sql, conSchool, tranObj)
        ' Rebuilt because the earlier filter text was already used for the SELECT.
        sql2 = " AND USAUploadMark.SubSubjectId Is Null "
        ' With tool rows present and Tool not empty, only those tools are reset; for example, Tool
        ' "3,5" touches rows with ToolId 3 or 5. With an empty Tool, every matching row is reset.
        If dt.Rows.Count > 0 Then
            If Me.cboOption.SelectedValue <> -99999L Then
                sql2 = sql2 & " AND ((USAUploadMark.SubjectId)= " & cboOption.SelectedValue & ")"
            End If
            If Tool <> "" Then
                sql2 = sql2 & " AND ToolId IN (" & Tool & ")"
            End If
            sql = "UPDATE USAUploadMark SET USAUploadMark.UploadStatus = ""N"" " &
                "WHERE (((USAUploadMark.DivisionId)=" & Me.cboDivision.SelectedValue & ") AND ((USAUploadMark.CourseSubjectId)=" & Me.cboSubject.SelectedValue & ") AND ((USAUploadMark.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & Me.cboTrial.SelectedValue & ") " & sql2 & ")"
        Else
            ' With no tool rows, the update covers all matching rows under the same filters.
            If Me.cboOption.SelectedValue <> -99999L Then
                sql2 = sql2 & " AND ((USAUploadMark.SubjectId)= " & cboOption.SelectedValue & ")"
            End If
            sql = "UPDATE USAUploadMark SET USAUploadMark.UploadStatus = ""N"" " &
                "WHERE (((USAUploadMark.DivisionId)=" & Me.cboDivision.SelectedValue & ") AND ((USAUploadMark.CourseSubjectId)=" & Me.cboSubject.SelectedValue & ") AND ((USAUploadMark.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & Me.cboTrial.SelectedValue & ") " & sql2 & ")"
        End If
        ' Runs inside tranObj so the status change commits or rolls back with the mark changes.
        cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Returns True when at least one sub-subject mark entry, with its entry-by and detail rows,
    ''' exists for the selected division, subject, term, assessment, trial and part.
    ''' </summary>
    Private Function isSubSubjectSettingsDone() As Boolean
        Dim ans As Boolean
        Dim status As Integer = 0, sql As String
        sql = "SELECT 1
                    FROM USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN ((USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                    WHERE (((USASubSubjectTrialEntryBy.DivisionId)=" & Me.cboDivision.SelectedValue & ") AND ((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & Me.cboSubject.SelectedValue & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & Me.cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & Me.cboTrial.SelectedValue & ") AND ((USACourseSubject.CoursePartId)=" & Me.cboPart.SelectedValue & "))"
        Dim cmd As New OleDb.OleDbCommand(sql, conSchool)
        ' With no matching row ExecuteScalar returns Nothing, which does not equal 1, so the
        ' result is False.
        If cmd.ExecuteScalar = 1 Then
            status = 1
            ans = True
        Else
            If status = 0 Then
                ans = False
            End If
        End If
        Return ans
    End Function

    ''' <summary>
    ''' Initializes the form, then enables Save and Delete according to the user's rights for this
    ''' form caption. Any error is reported through errorTrap rather than stopping the load.
    ''' </summary>
    Private Sub frmTrialMarkEntry_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            init()

            ' Resets the tool status to 0 each time the form loads.
            statusTool = 0

            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try


    End Sub
    ''' <summary>
    ''' Refreshes every dependent selection when the course changes.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Reacts only when this combo has focus, so value changes made in code while the
            ' combos are being filled do not start a second cascade.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' Comparing with Nothing stops the refill when no course is selected.
                    If Me.cboCourse.SelectedValue <> Nothing Then
                        ' The fill order follows the dependencies: division and part come from the
                        ' course, subject from the part, then option, assessment, term and trial.
                        fillDivision()
                        fillPart()
                        fillSubject()
                        fillOptionSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initSet()
                        uTxtClear(txtMaxMark)
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                        ' Returning focus keeps this combo the active control, so the next user
                        ' change still passes the ActiveControl check.
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same cascade as the course handler, starting one level lower: division and part are kept,
    ''' and everything from subject down is refilled.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPart" Then
                    ' A part without a selected value leaves the dependent combos unchanged.
                    If Me.cboPart.SelectedValue <> Nothing Then
                        fillSubject()
                        fillOptionSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initSet()
                        uTxtClear(txtMaxMark)
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                        cboPart.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
End Class
