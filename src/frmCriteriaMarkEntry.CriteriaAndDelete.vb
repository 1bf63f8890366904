' Saves a student's per-criterion marks or grades from the criteria mark entry grid, checks
' whether a saved entry may be deleted, deletes it, and removes periodic assessment and course
' final results converted from the marks. Every database call goes through the caller's
' OleDbTransaction on conSchool, so a read inside a method sees rows written or deleted earlier in
' the same transaction. Deletes always run child tables first and parent tables last.
' isValidDelete returns False with a message or focus change when deletion is blocked, and
' refreshOnDelete reloads the grid and resets the date and change flag afterwards.
Imports System.Data.OleDb
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one USACriteriaMarkEntryDet row per criterion column of grid row rowIndex under
    ''' toolEntrysDetId, choosing ColIndex values from the criteria rows of courseSubjectToolIds.
    ''' Part 1 stores only the mark, entry method "M" stores the mark and a grade, and any other
    ''' method stores only a grade. Each row is updated if it exists in dtCriteriaEntry or in the
    ''' database, and otherwise inserted with a new id.
    ''' </summary>
    Private Sub saveCriteriaDetails(rowIndex As Integer, toolEntrysDetId As Long, courseSubjectToolIds As Long, tranObj As OleDbTransaction)
        Dim sql As String, dr() As DataRow, drg() As DataRow, dv As New DataGridViewComboBoxCell()
        Dim colIndex As Integer

        With dgvCriteriaMarkEntry
            ht = New Hashtable
            ' In the order the rows were added, as .NET Framework's Select returns them (Mono's follows an index
            ' an earlier Select built, which puts the total row -1 first).
            drg = dtCriterias.Select("CourseSubjectTrialToolId=" & courseSubjectToolIds).OrderBy(Function(r) dtCriterias.Rows.IndexOf(r)).ToArray()
            If cboPart.Tag = gcnstPart1Id Then
                ' The bound Count - 2 leaves out the last criteria row in added order; with 4 rows
                ' k runs 0 to 2 and three columns are saved, and with no rows the loop does not
                ' run.
                For k As Integer = 0 To drg.Count - 2
                    colIndex = drg(k).Item("ColIndex")
                    ht = New Hashtable
                    ht.Add("ToolEntryDetId", toolEntrysDetId)
                    ' The criterion id comes from grid row 1 at the same column as the mark, so
                    ' each criterion column must carry its id in row 1.
                    ht.Add("CourseSubjectToolCriteriaId", .Rows(1).Cells(colIndex).Value)
                    ht.Add("Mark", .Rows(rowIndex).Cells(colIndex).Value)
                    ht.Add("MarkInPer", DBNull.Value)
                    ht.Add("GradeId", DBNull.Value)
                    ht.Add("Description", DBNull.Value)

                    ' The ids are joined into the filter unquoted, so the row 1 cell must hold a
                    ' numeric id.
                    dr = dtCriteriaEntry.Select("ToolEntryDetId=" & toolEntrysDetId & " And CourseSubjectToolCriteriaId=" & .Rows(1).Cells(colIndex).Value)
                    If dr.Count > 0 Then
                        'old record update
                        saveRecords("USACriteriaMarkEntryDet", ht, "CriteriaEntryDetId=" & dr(0).Item("CriteriaEntryDetId"), conSchool, tranObj)
                    Else
                        ' Looks the row up in the database inside the transaction when the cached
                        ' table lacks it, so a row that exists only in the database is updated
                        ' instead of being inserted a second time.
                        sql = "Select USACriteriaMarkEntryDet.CriteriaEntryDetId" & _
                            " From USACriteriaMarkEntryDet" & _
                            " Where (((USACriteriaMarkEntryDet.ToolEntryDetId) =" & toolEntrysDetId & ")" & _
                            " And ((USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId) =" & .Rows(1).Cells(colIndex).Value & ")) "
                        dt = getDataTable(sql, conSchool, tranObj)

                        If dt.Rows.Count > 0 Then
                            'old record update
                            saveRecords("USACriteriaMarkEntryDet", ht, "CriteriaEntryDetId=" & dt.Rows(0).Item("CriteriaEntryDetId"), conSchool, tranObj)
                        Else
                            'new record
                            ht.Add("CriteriaEntryDetId", getNewId("CriteriaEntryDetId", "USACriteriaMarkEntryDet", conSchool, tranObj))
                            ' The new key comes from getNewId inside the same transaction and is
                            ' added only on this path, so updates never change an existing
                            ' CriteriaEntryDetId.
                            saveRecords("USACriteriaMarkEntryDet", ht, "", conSchool, tranObj)
                        End If
                    End If
                Next

            ElseIf entryMethod = "M" Then
                For k As Integer = 0 To drg.Count - 2
                    colIndex = drg(k).Item("ColIndex")
                    ht = New Hashtable
                    ht.Add("ToolEntryDetId", toolEntrysDetId)
                    ht.Add("CourseSubjectToolCriteriaId", .Rows(1).Cells(colIndex).Value)
                    ht.Add("Mark", .Rows(rowIndex).Cells(colIndex).Value)
                    ht.Add("MarkInPer", DBNull.Value)
                    ' In this mode every criterion takes two columns: the mark at colIndex and its
                    ' grade in the next column.
                    ht.Add("GradeId", .Rows(rowIndex).Cells(colIndex + 1).Value)
                    ht.Add("Description", DBNull.Value)

                    dr = dtCriteriaEntry.Select("ToolEntryDetId=" & toolEntrysDetId & " And CourseSubjectToolCriteriaId=" & .Rows(1).Cells(colIndex).Value)
                    If dr.Count > 0 Then
                        'old record update
                        saveRecords("USACriteriaMarkEntryDet", ht, "CriteriaEntryDetId=" & dr(0).Item("CriteriaEntryDetId"), conSchool, tranObj)
                    Else
                        sql = "Select USACriteriaMarkEntryDet.CriteriaEntryDetId" & _
                            " From USACriteriaMarkEntryDet" & _
                            " Where (((USACriteriaMarkEntryDet.ToolEntryDetId) =" & toolEntrysDetId & ")" & _
                            " And ((USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId) =" & .Rows(1).Cells(colIndex).Value & ")) "
                        dt = getDataTable(sql, conSchool, tranObj)

                        If dt.Rows.Count > 0 Then
                            'old record update
                            saveRecords("USACriteriaMarkEntryDet", ht, "CriteriaEntryDetId=" & dt.Rows(0).Item("CriteriaEntryDetId"), conSchool, tranObj)
                        Else
                            'new record
                            ht.Add("CriteriaEntryDetId", getNewId("CriteriaEntryDetId", "USACriteriaMarkEntryDet", conSchool, tranObj))
                            saveRecords("USACriteriaMarkEntryDet", ht, "", conSchool, tranObj)
                        End If
                    End If
                Next
            Else
                For k As Integer = 0 To drg.Count - 2
                    colIndex = drg(k).Item("ColIndex")
                    ht = New Hashtable
                    ht.Add("ToolEntryDetId", toolEntrysDetId)
                    ht.Add("CourseSubjectToolCriteriaId", .Rows(1).Cells(colIndex).Value)
                    ht.Add("Mark", DBNull.Value)
                    ht.Add("MarkInPer", DBNull.Value)

                    ' The cell is read as a combo cell because in grade-only mode the criterion
                    ' column holds a grade selection, and Mark stays DBNull.
                    dv = CType(.Rows(rowIndex).Cells(colIndex), DataGridViewComboBoxCell)
                    ' A selected value of -99999 is saved as a DBNull GradeId; any other value is
                    ' saved as the grade id.
                    If dv.Value <> -99999 Then
                        ht.Add("GradeId", dv.Value)
                    Else
                        ht.Add("GradeId", DBNull.Value)
                    End If

                    ht.Add("Description", DBNull.Value)

                    dr = dtCriteriaEntry.Select("ToolEntryDetId=" & toolEntrysDetId & " And CourseSubjectToolCriteriaId=" & .Rows(1).Cells(colIndex).Value)
                    If dr.Count > 0 Then
                        'old record update
                        saveRecords("USACriteriaMarkEntryDet", ht, "CriteriaEntryDetId=" & dr(0).Item("CriteriaEntryDetId"), conSchool, tranObj)
                    Else
                        sql = "Select USACriteriaMarkEntryDet.CriteriaEntryDetId" & _
                            " From USACriteriaMarkEntryDet" & _
                            " Where (((USACriteriaMarkEntryDet.ToolEntryDetId) =" & toolEntrysDetId & ")" & _
                            " And ((USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId) =" & .Rows(1).Cells(colIndex).Value & ")) "
                        dt = getDataTable(sql, conSchool, tranObj)

                        If dt.Rows.Count > 0 Then
                            'old record update
                            saveRecords("USACriteriaMarkEntryDet", ht, "CriteriaEntryDetId=" & dt.Rows(0).Item("CriteriaEntryDetId"), conSchool, tranObj)
                        Else
                            'new record
                            ht.Add("CriteriaEntryDetId", getNewId("CriteriaEntryDetId", "USACriteriaMarkEntryDet", conSchool, tranObj))
                            saveRecords("USACriteriaMarkEntryDet", ht, "", conSchool, tranObj)
                        End If
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first one that fails, which sets focus and returns
    ''' False; True is returned only when every check passes. flagDelete 0 or trialEntryById -1
    ''' means no saved entry is loaded.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        isValidDelete = True

        If flagDelete = 0 Or trialEntryById = -1 Then
            uMsgE(" No data is saved to delete") : btnView.Focus() : Return False
        ElseIf chkAvoidStudents.Checked = True Then
            uMsgE("Can't delete by avoiding terminated students") : chkAvoidStudents.Focus() : Return False
        ElseIf isLocked() Then
            ' isLocked and IsRankGeneratedDelete give no message here; this method only moves
            ' focus.
            btnDelete.Focus() : Return False
        ElseIf IsRankGeneratedDelete() Then
            btnSave.Focus() : Return False
        ElseIf getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, Nothing) = "T" Then
            uMsgE("Can't Delete;Mark Entry Temporary Locked") : chkAvoidStudents.Focus() : Return False
        ElseIf chkDateLocked() Then
            uMsgE("Can't Delete;Datewise Temporary Locked") : chkAvoidStudents.Focus() : Return False
        ElseIf isSubSubjectSettingsDone() Then
            uMsgE("Can't Delete;Sub Subject Mark Entry already done") : btnDelete.Focus() : Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes the saved marks of every grid row that has a trial entry, then the USATrialEntryBy
    ''' header, then the USATrialMarkEntry master once no USATrialEntryBy row refers to it.
    ''' </summary>
    Private Sub delete(tranObj As OleDbTransaction)
        Dim sql As String = String.Empty, dr() As DataRow, entriesExist As Integer = 0

        ' Reloads tool entry rows inside the transaction so the ToolEntryDetId values used below
        ' match the database.
        dtToolEntry = getToolMarkDetails(tranObj)

        With dgvCriteriaMarkEntry
            For i = 0 To .Rows.Count - 1
                ' Rows with no admission number are not student rows and are skipped.
                If .Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                    ' A TrialEntryDetId of -1 marks a row that was never saved, so there is
                    ' nothing to delete for it.
                    If .Rows(i).Cells(cxTrialEntryDetId).Value <> CLng(-1) Then
                        entriesExist = 1
                        dr = dtToolEntry.Select("TrialEntryDetId=" & .Rows(i).Cells(cxTrialEntryDetId).Value)

                        ' Criteria rows are removed first because they refer to tool rows by
                        ' ToolEntryDetId, and tool rows are removed before the trial rows they
                        ' refer to.
                        For k As Integer = 0 To dr.Count - 1
                            deleteRecords("USACriteriaMarkEntryDet", "ToolEntryDetId=" & dr(k).Item("ToolEntryDetId"), conSchool, tranObj)
                        Next

                        deleteRecords("USAToolMarkEntryDet", "TrialEntryDetId=" & .Rows(i).Cells(cxTrialEntryDetId).Value, conSchool, tranObj)
                        deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" & .Rows(i).Cells(cxTrialEntryDetId).Value, conSchool, tranObj)
                    End If
                End If
            Next
        End With

        ' Headers are deleted only when at least one student row had saved data.
        If entriesExist = 1 Then
            deleteRecords("USATrialEntryBy", "TrialEntryById=" & trialEntryById, conSchool, tranObj)

            ' The master stays while other USATrialEntryBy rows share its TrialEntryId; with two
            ' such rows, deleting one keeps the master and deleting the second removes it.
            If isExistingRecord("USATrialEntryBy", "TrialEntryId=" & trialEntryId, tranObj) = False Then
                deleteRecords("USATrialMarkEntry", "TrialEntryId=" & trialEntryId, conSchool, tranObj)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reloads the grid through the same transaction so it shows the state after the delete, resets
    ''' the date to gTranDate, and clears valueChanged so the empty grid is not treated as unsaved
    ''' edits.
    ''' </summary>
    Private Sub refreshOnDelete(ByVal tranObj As OleDbTransaction)
        viewDetails(tranObj)
        dtpDate.Value = gTranDate
        valueChanged = False
    End Sub

    Private Sub deleteConversion(tranObj As OleDbTransaction)
        Dim cmd As New OleDbCommand

        ' Only Part 1 has converted results to remove; for other parts nothing is deleted.
        If cboPart.Tag = gcnstPart1Id Then
            Dim sql As String
            Dim dr() As DataRow
            Dim dtFinalMarkDet, dtFinalMark, dtFinal, dtFinalAssessment As New DataTable

            'Conversion from Overall PA marks to trials (Subject->trials)

            If PexistConvert = True Then
                dtFinalMarkDet = New DataTable
                dtFinalMark = New DataTable
                dtFinal = New DataTable

                ' Joins each periodic assessment final with its marks and mark details for the
                ' selected course and term. PValues is placed inside the In list, so it must be a
                ' comma-separated list of ids.
                sql = "Select USAPeriodicAssessmentFinal.PAFinalId, USAPeriodicAssessmentFinalMark.PAFinalMarkId, USAPeriodicAssessmentFinalMarkDet.PAFinalMarkDetId " & _
                    "FROM ((((USACoursePart INNER JOIN " & _
                    "(USACourseSubject INNER JOIN USAPeriodicAssessmentFinal On USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) " & _
                    "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinalMark On " & _
                    "USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet On " & _
                    "USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN " & _
                    "USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On " & _
                    "(USACourseSubjectTrial.TermId = USAPeriodicAssessmentFinal.TermId) And (USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                    "USACourseSubjectTrial.CourseSubjectAssessmentId) WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & _
                    "((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")))"
                dt = getDataTable(sql, conSchool, tranObj)

                ' The join repeats parent ids once per child, so distinct tables are taken per
                ' level; one final with 2 marks of 3 details each gives 6 rows and 6, 2 and 1
                ' distinct ids.
                dtFinalMarkDet = dt.DefaultView.ToTable(True, "PAFinalMarkDetId")
                dtFinalMark = dt.DefaultView.ToTable(True, "PAFinalMarkId")
                dtFinal = dt.DefaultView.ToTable(True, "PAFinalId")

                ' Details are deleted before marks and marks before finals, following the
                ' parent-child order of the joined tables.
                For i = 0 To dtFinalMarkDet.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkDetId=" & dtFinalMarkDet.Rows(i).Item("PAFinalMarkDetId"), conSchool, tranObj)
                Next

                For i = 0 To dtFinalMark.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinalMark", "PAFinalMarkId=" & dtFinalMark.Rows(i).Item("PAFinalMarkId"), conSchool, tranObj)
                Next

                For i = 0 To dtFinal.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinal", "PAFinalId=" & dtFinal.Rows(i).Item("PAFinalId"), conSchool, tranObj)
                Next
            End If

            If TexistConvert = True Then
                dtFinalMarkDet = New DataTable
                dtFinalMark = New DataTable
                dtFinal = New DataTable

                ' The query is not filtered by term, so dt keeps every term's rows for the
                ' overall-final check below.
                sql = "Select USACourseFinalOverAll.FinalId, USACourseFinalTerm.FinalTermId, USACourseFinalAssessment.FinalAssessmentId" & _
                    ",USACourseFinalTerm.TermId " & _
                    "From USACoursePart INNER Join (USACourseSubject INNER Join ((USACourseFinalOverAll INNER Join USACourseFinalTerm On " & _
                    "USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER Join USACourseFinalAssessment On " & _
                    "USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) On USACourseSubject.CourseSubjectId = " & _
                    "USACourseFinalOverAll.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & _
                    " Where (((USACoursePart.CourseId) =" & cboCourse.SelectedValue & ")) "
                dt = getDataTable(sql, conSchool, tranObj)

                ' Only the selected term's rows are taken for the assessment and term deletes.
                dr = dt.Select("TermId=" & cboTerm.SelectedValue)

                ' CopyToDataTable throws on an empty array, so it is called only when rows exist;
                ' otherwise the three tables stay empty and the loops below do nothing.
                If dr.Count > 0 Then
                    dtFinalAssessment = dr.CopyToDataTable
                    dtFinalMarkDet = dtFinalAssessment.DefaultView.ToTable(True, "FinalAssessmentId")
                    dtFinalMark = dtFinalAssessment.DefaultView.ToTable(True, "FinalTermId")
                    dtFinal = dtFinalAssessment.DefaultView.ToTable(True, "FinalId")
                End If

                ' Assessment rows are deleted before the term rows they belong to.
                For i = 0 To dtFinalMarkDet.Rows.Count - 1
                    deleteRecords("USACourseFinalAssessment", "FinalAssessmentId=" & dtFinalMarkDet.Rows(i).Item("FinalAssessmentId"), conSchool, tranObj)
                Next

                For i = 0 To dtFinalMark.Rows.Count - 1
                    deleteRecords("USACourseFinalTerm", "FinalTermId=" & dtFinalMark.Rows(i).Item("FinalTermId"), conSchool, tranObj)
                Next

                For i = 0 To dtFinal.Rows.Count - 1
                    ' An overall final is deleted only when it has no rows for other terms; a
                    ' FinalId with terms 1 and 2 keeps its overall row when term 1 is cleared.
                    dr = dt.Select("FinalId=" & dtFinal.Rows(i).Item("FinalId") & " And TermId <>" & cboTerm.SelectedValue)
                    If dr.Count = 0 Then
                        deleteRecords("USACourseFinalOverAll", "FinalId=" & dtFinal.Rows(i).Item("FinalId"), conSchool, tranObj)
                    End If
                Next
            End If
        End If

    End Sub

End Class
