' Lets a user pick a course, a part and a subject (or, when the subject value is -9999, every
' listed subject) and delete the mark entry and rank list rows tied to them in the conSchool
' database. Loading the form fills the three combos, with part and subject left empty until a
' course is chosen, and changing course or part refills the combos below it. On Delete,
' isValidDelete checks the course and part and probes the mark tables through
' isExistInMarkEntries, the user confirms, and delete runs all its statements in one transaction
' that btnDelete_Click commits or rolls back. getSubjectId stores the subject id list in
' cboSubject.Tag, and both the probe and the delete splice that list into their IN clauses.
Imports System.Data.OleDb

Public Class frmDeleteMarkEntry
    ''' <summary>
    ''' Passed as the caption of the delete confirmation prompt in btnDelete_Click.
    ''' </summary>
    Dim cnstFormCaption As String = "Mark Entry"

#Region "Initialise"
    ''' <summary>
    ''' Runs once from the Load handler: the form setup first, then the same combo reset that
    ''' Refresh and a successful delete use.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)

    End Sub
    ''' <summary>
    ''' Puts every combo back to its starting state. Only courses get real rows. Part and subject
    ''' are filled with a WHERE 1=2 query, so they bind with no data rows until fillPart and
    ''' fillSubject run after a course is picked.
    ''' </summary>
    Private Sub initCombo()
        ' The DataSource is cleared before each refill so the old binding is dropped before
        ' ucboFillBySort binds the new rows.
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster  WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "USAPartMaster.PartOrder", Nothing)

        cboSubject.DataSource = Nothing
        ' The subject fill passes True where the other two pass False in that position. The table
        ' and join match fillSubject, so a later refill binds the same columns.
        ucboFillBySort("USACourseSubject.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Moves focus back to cboCourse after the reset, so the user starts again from the top of the
    ''' course, part, subject chain.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        cboCourse.Select()
    End Sub
    ''' <summary>
    ''' Rebinds the part list to the parts linked to the selected course through USACoursePart,
    ''' ordered by PartOrder. When the course value is -99999, the WHERE 1=2 query leaves the list
    ''' with no rows.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        ' -99999 is the value the rest of the form treats as no course chosen. isValidDelete
        ' rejects it with the same test.
        If cboCourse.SelectedValue <> -99999 Then
            ' The course id is joined straight into the SQL text. For course 5 the filter reads
            ' WHERE CourseId=5.
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId WHERE CourseId=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        Else
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster  WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "USAPartMaster.PartOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Rebinds the subject list to the subjects that USACourseSubject links to the chosen course
    ''' and part, in SlOrder. In the other case the WHERE 1=2 form gives an empty list.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        ' The real query runs only when neither cboSubject's nor cboPart's value is -99999.
        ' Otherwise the list is bound to no rows.
        If cboSubject.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999 Then
            ' For course 5 and part 2 the filter becomes WHERE PartId=2 AND CourseId=5, joined
            ' through USACoursePart.
            ucboFillBySort("USACourseSubject.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & cboPart.SelectedValue & " AND CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        Else
            ucboFillBySort("USACourseSubject.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Builds the subject id text that every IN (...) clause in isExistInMarkEntries and delete
    ''' uses, and keeps it in cboSubject.Tag. Both callers run it first, so the list always matches
    ''' the current selection.
    ''' </summary>
    Private Sub getSubjectId()
        ' The Tag is reset first so a list left from an earlier call cannot leak into this one.
        cboSubject.Tag = ""
        ' The value -9999 selects every subject. The loop starts at index 1, so the item at index
        ' 0 is left out and the rest are joined.
        If cboSubject.SelectedValue = -9999 Then
            ' Example: items 1 to 3 with Id values 4, 7 and 9 give the Tag "4,7,9". With only one
            ' item, the loop does not run.
            For cnt As Integer = 1 To cboSubject.Items.Count - 1
                ' The first id is written without a leading comma. Each later id is appended after
                ' one, which keeps the list valid inside IN (...).
                If cnt = 1 Then
                    Dim drv As DataRowView = cboSubject.Items(cnt)
                    cboSubject.Tag = drv.Item("Id").ToString
                Else
                    Dim drv As DataRowView = cboSubject.Items(cnt)
                    cboSubject.Tag += "," & drv.Item("Id").ToString
                End If
            Next
        Else
            ' A single selected subject becomes a one-value list, so IN (7) matches only that
            ' subject.
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Returns True as soon as any of the eight probes finds a row for the chosen course, part and
    ''' subject ids. It returns False when all of them come back empty. isValidDelete uses the
    ''' result to refuse a delete when nothing exists.
    ''' </summary>
    Private Function isExistInMarkEntries() As Boolean
        Dim cmdT As New OleDbCommand
        Dim result As Boolean
        Dim str As String

        getSubjectId()
        ' The probes run only when getSubjectId left a value in the Tag. Otherwise result keeps
        ' its default False and the function returns it at the end.
        If cboSubject.Tag <> Nothing Then
            ' Each probe selects the constant 1 from a join that runs from course part through
            ' course subject to one mark or rank table. ExecuteScalar then returns 1 from the
            ' first matching row, or no value when no row matches.
            str = "SELECT 1 " & vbNewLine _
                & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATermRankListDet ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmdT = New OleDbCommand(str, conSchool)
            ' A probe that finds no row gives no scalar, which is not equal to 1, so control falls
            ' through to the next table. The first hit returns at once and skips the rest of the
            ' queries.
            If cmdT.ExecuteScalar = 1 Then result = True : Return result

            str = "SELECT 1 " & vbNewLine _
             & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicRankListDet ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmdT = New OleDbCommand(str, conSchool)
            If cmdT.ExecuteScalar = 1 Then result = True : Return result

            str = "SELECT 1 " & vbNewLine _
             & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATrialRankListDet ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmdT = New OleDbCommand(str, conSchool)
            If cmdT.ExecuteScalar = 1 Then result = True : Return result

            ' The final result tables are reached through overall, term and assessment rows. Only
            ' rows that have all three levels make this probe match.
            str = "SELECT 1 " & vbNewLine _
                & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmdT = New OleDbCommand(str, conSchool)
            If cmdT.ExecuteScalar = 1 Then result = True : Return result

            ' The periodic final marks are probed through their detail rows. A header with no
            ' detail rows does not count as existing here.
            str = "SELECT 1 " & vbNewLine _
                & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmdT = New OleDbCommand(str, conSchool)
            If cmdT.ExecuteScalar = 1 Then result = True : Return result

            str = "SELECT 1 " & vbNewLine _
                & "FROM (USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmdT = New OleDbCommand(str, conSchool)
            If cmdT.ExecuteScalar = 1 Then result = True : Return result

            str = "SELECT 1" & vbNewLine _
                & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USATrialMarkEntry ON USACourseSubjectAssessment.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmdT = New OleDbCommand(str, conSchool)
            If cmdT.ExecuteScalar = 1 Then result = True : Return result

            ' Uploaded marks are matched through Divisions.CourseID and USAUploadMark.SubjectId
            ' rather than through USACourseSubject, and any upload status counts. The delete at
            ' the end removes only status 'N' rows.
            str = "SELECT 1" & vbNewLine _
               & "FROM (Divisions INNER JOIN USAUploadMark ON Divisions.DivisionId = USAUploadMark.DivisionId) INNER JOIN USACoursePart ON Divisions.CourseID = USACoursePart.CourseId" & vbNewLine _
                & "WHERE (((Divisions.CourseID)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USAUploadMark.SubjectId) In (" & cboSubject.Tag & ")))"
            cmdT = New OleDbCommand(str, conSchool)
            If cmdT.ExecuteScalar = 1 Then result = True : Return result

            ' Every probe came back empty.
            result = False
            Return result
        End If
        Return result
    End Function
    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, showing a message and moving focus
    ''' to the field to fix. The subject combo is not checked here; the existence probe covers it
    ''' through the Tag list.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course") : cboCourse.Focus() : Return False
        End If

        If cboPart.SelectedValue = -99999 Then
            uMsgE("Select Part") : cboPart.Focus() : Return False
        End If

        ' Stops the delete when none of the mark tables hold rows for the selection. The message
        ' names no table, because isExistInMarkEntries only reports whether any table has rows.
        If Not isExistInMarkEntries() Then
            uMsgE("No data to delete.") : cboCourse.Focus() : Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Deletes every mark and rank row for the chosen course, part and subject ids. Every command
    ''' and lookup is bound to tranObj, so btnDelete_Click can commit or roll back the whole set as
    ''' one. Within each group, child rows go before their parents, because each child delete finds
    ''' its rows by joining through the parent tables. Removing a parent first would leave those
    ''' joins with nothing to match.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        Dim cmdT As New OleDbCommand
        Dim str As String

        ' The subject list is rebuilt here rather than taken from the probe run, so the delete
        ' always uses the current combo selection.
        getSubjectId()

        ' Rank list detail rows are removed for the chosen subjects only.
        str = "DELETE USATermRankListDet.*" & vbNewLine _
             & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATermRankListDet ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId" & vbNewLine _
             & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()
        ' After the detail delete, this checks whether any detail rows are left for the whole
        ' course, across all parts and subjects. Passing tranObj makes the lookup see the rows
        ' just deleted.
        If getDataTable("SELECT USATermRankListDet.*" & vbNewLine _
                       & "FROM (USACoursePart INNER JOIN USATermRankList ON USACoursePart.CourseId = USATermRankList.CourseId) INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId" & vbNewLine _
                       & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, tranObj).Rows.Count = 0 Then
            ' The rank list header for the course goes only when no detail row is left. Example:
            ' course 5 has detail rows for subjects 1 and 2, and subject 1 is deleted. Subject 2's
            ' rows remain, so the header stays.
            str = "DELETE USATermRankList.*" & vbNewLine _
                & "FROM USATermRankList" & vbNewLine _
                & "WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & "))"
            cmdT = New OleDbCommand(str, conSchool, tranObj)
            cmdT.ExecuteNonQuery()
        End If


        ' Same two-step pattern as the term rank list: delete the details, then drop the course
        ' header only if no details are left.
        str = "DELETE USAPeriodicRankListDet.*" & vbNewLine _
             & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicRankListDet ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()
        If getDataTable("SELECT USAPeriodicRankListDet.*" & vbNewLine _
                       & "FROM (USACoursePart INNER JOIN USAPeriodicRankList ON USACoursePart.CourseId = USAPeriodicRankList.CourseId) INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId" & vbNewLine _
                       & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, tranObj).Rows.Count = 0 Then
            str = "DELETE USAPeriodicRankList.*" & vbNewLine _
                & "FROM USAPeriodicRankList" & vbNewLine _
                & "WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & "))"
            cmdT = New OleDbCommand(str, conSchool, tranObj)
            cmdT.ExecuteNonQuery()
        End If

        ' Same pattern for the trial rank list.
        str = "DELETE USATrialRankListDet.*" & vbNewLine _
             & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATrialRankListDet ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId" & vbNewLine _
                & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()
        If getDataTable("SELECT USATrialRankListDet.*" & vbNewLine _
                       & "FROM (USACoursePart INNER JOIN USATrialRankList ON USACoursePart.CourseId = USATrialRankList.CourseId) INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId" & vbNewLine _
                       & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, tranObj).Rows.Count = 0 Then
            str = "DELETE USATrialRankList.*" & vbNewLine _
                & "FROM USATrialRankList" & vbNewLine _
                & "WHERE (((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & "))"
            cmdT = New OleDbCommand(str, conSchool, tranObj)
            cmdT.ExecuteNonQuery()
        End If


        ' Final results are removed bottom-up: assessment, then term, then overall. Each delete
        ' joins through the levels above it, which must still exist when it runs.
        str = "DELETE USACourseFinalAssessment.*" & vbNewLine _
    & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" & vbNewLine _
    & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        str = "DELETE USACourseFinalTerm.*" & vbNewLine _
            & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" & vbNewLine _
            & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()


        ' Overall rows go last, once no term row depends on them.
        str = "DELETE USACourseFinalOverAll.*" & vbNewLine _
   & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseFinalOverAll ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" & vbNewLine _
   & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()


        ' Periodic final marks follow the same order: detail, then mark, then the final header.
        str = "DELETE USAPeriodicAssessmentFinalMarkDet.*" & vbNewLine _
  & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbNewLine _
  & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        str = "DELETE USAPeriodicAssessmentFinalMark.*" & vbNewLine _
  & "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId" & vbNewLine _
  & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()


        str = "DELETE USAPeriodicAssessmentFinal.*" & vbNewLine _
& "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId" & vbNewLine _
& "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()


        ' The sub-subject chain runs from the deepest table up: tool mark detail, then trial mark
        ' detail, then entry-by rows, then the trial mark entry. Each step joins through
        ' USASubSubjectTrialMarkEntry, so that table is deleted last.
        str = "DELETE  USASubSubjectToolMarkEntryDet.*" & vbNewLine _
& "FROM (((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId " & vbNewLine _
& "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()


        str = "DELETE  USASubSubjectTrialMarkEntryDet.*" & vbNewLine _
& "FROM ((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId" & vbNewLine _
& "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        ' Entry-by rows hang off the sub-subject trial entry, not its details, so they can go in
        ' any order relative to the detail deletes as long as they go before the entry itself.
        str = "DELETE USASubSubjectTrialEntryBy.*" & vbNewLine _
& "FROM ((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId" & vbNewLine _
& "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        str = "DELETE  USASubSubjectTrialMarkEntry.*" & vbNewLine _
& "FROM (USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId" & vbNewLine _
& "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        ' The trial chain goes from criteria detail to tool detail, then trial detail, entry-by
        ' and trial entry. The criteria and tool deletes reach their rows through
        ' USATrialMarkEntryDet, so those detail rows must still exist when the two deletes run.
        str = "DELETE USACriteriaMarkEntryDet.*" & vbNewLine _
            & "FROM USATrialMarkEntryDet INNER JOIN (((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId" & vbNewLine _
            & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        str = "DELETE USAToolMarkEntryDet.*" & vbNewLine _
            & "FROM USATrialMarkEntryDet INNER JOIN ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId" & vbNewLine _
             & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        ' Trial detail rows are reached through USACourseSubjectTrial and USATrialMarkEntry, so
        ' USATrialMarkEntry is kept until after this delete.
        str = "DELETE USATrialMarkEntryDet.*" & vbNewLine _
            & "FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" & vbNewLine _
            & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"

        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        str = "DELETE USATrialEntryBy.*" & vbNewLine _
            & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId" & vbNewLine _
            & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

        ' The trial entry headers go last in this chain, after their detail and entry-by rows.
        str = "DELETE USATrialMarkEntry.*" & vbNewLine _
           & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USATrialMarkEntry ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbNewLine _
           & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()


        ' Only uploads with UploadStatus 'N' are deleted. Rows with any other status stay, even
        ' when they match the course, part and subjects.
        str = "DELETE USAUploadMark.*" & vbNewLine _
            & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (Divisions INNER JOIN USAUploadMark ON Divisions.DivisionId = USAUploadMark.DivisionId) ON USACourseSubject.CourseSubjectId = USAUploadMark.CourseSubjectId" & vbNewLine _
            & "WHERE (((Divisions.CourseID)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")) AND ((USAUploadMark.UploadStatus)= 'N'))"
        cmdT = New OleDbCommand(str, conSchool, tranObj)
        cmdT.ExecuteNonQuery()

    End Sub
#End Region

#Region "Item Load"
    ''' <summary>
    ''' The wait cursor is shown while the combos load. It is reset on both paths, so a load error
    ''' never leaves it stuck.
    ''' </summary>
    Private Sub frmDeleteMarkEntry_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Cursor = Cursors.WaitCursor
            init()
            Cursor = Cursors.Default

        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Combo Selective Index Change"
    ''' <summary>
    ''' Changing the course refills parts and then subjects. The order matters because fillSubject
    ''' reads cboPart's new value.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' The focus test limits refills to changes made while cboCourse is the active control.
            ' The value tests skip an empty value or the -99999 no-course value.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing And cboCourse.SelectedValue <> -99999 Then
                    fillPart()
                    fillSubject()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Changing the part refills the subject list for the new course and part. Focus is then put
    ''' back on cboPart.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPart" And cboCourse.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999 Then
                    fillSubject()
                    cboPart.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Button Click"
    ''' <summary>
    ''' The delete flow is: validate, confirm, run delete in a transaction, commit, then reset the
    ''' form. tranBegin records whether a transaction is open, so the Catch block rolls back only an
    ''' uncommitted transaction.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction
        Dim tranBegin As Boolean = False

        Try
            If isValidDelete() Then
                ' If the user declines, the handler leaves before any transaction starts, so there
                ' is nothing to roll back.
                If Not uMsgBoxDelete(cnstFormCaption, "Mark Entry from RALLEREL") Then
                    Exit Sub
                End If
                Cursor = Cursors.WaitCursor
                ' The flag is set on the same line as BeginTransaction, so any failure in delete
                ' or Commit after this point triggers Rollback.
                tranObj = conSchool.BeginTransaction : tranBegin = True
                    delete(tranObj)
                tranObj.Commit()
                ' The flag is cleared after Commit, so an error raised by refreshForm later does
                ' not try to roll back a committed transaction.
                uMsgI("Deleted Successfully") : tranBegin = False
                refreshForm()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ' Undoes every statement delete ran, so a failure part way through leaves none of its
            ' deletes in place.
            If tranBegin Then tranObj.Rollback()
            Cursor = Cursors.Default
            errorTrap(ex.Message, "")
        End Try
    End Sub

#End Region

#Region "Combo Keydown"

    ''' <summary>
    ''' KeyValue 13 is Enter, which moves focus down the chain from course to part, subject and the
    ''' Delete button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = 13 Then cboPart.Focus()
    End Sub
    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = 13 Then cboSubject.Focus()
    End Sub
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = 13 Then btnDelete.Focus()
    End Sub
    ''' <summary>
    ''' Resets all three combos the same way as the form load and a successful delete.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try

            refreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

End Class
