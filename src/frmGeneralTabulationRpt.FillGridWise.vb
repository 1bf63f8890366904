' Builds the tabulation report grid from the report table dtRpt, grouping rows by course, by
' division or as one set, according to the checked radio button. It first gathers the distinct
' subjects into hashTableSubj and into dtTempSub ordered by SlOrder. It then reads the selected
' subject's status, and when that status is "O" it adds two columns to dtRpt and fills them per
' student from a database lookup. One branch, chosen by the two checkboxes, the selected subject
' value and that status, sends filter strings to Set_Rank and row arrays to FillGridRows, with k
' carried from each call's return into the next.
Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

    Private Sub FillGrid_By_Wisemethod()
        Dim k As Integer = 0
        ' The table is cleared first so that a repeat run does not hit duplicate keys from the
        ' previous run in Add below.
        hashTableSubj.Clear()

        Dim drr() As DataRow
        Dim dt1 As New DataTable
        ' ToTable with True keeps only distinct combinations of the four columns, so each subject
        ' appears once per distinct name and order pair.
        dt1 = dtRpt.DefaultView.ToTable(True, "CourseSubjectId", "ShortName", "SubjectName", "SlOrder")
        For i As Integer = 0 To dt1.Rows.Count - 1
            ' Hashtable.Add throws on a repeated key, so each CourseSubjectId must carry a single
            ' ShortName, SubjectName and SlOrder across dtRpt. Rows with a null id are skipped
            ' because a null key cannot be stored.
            If Not IsDBNull(dt1.Rows(i).Item("CourseSubjectId")) Then hashTableSubj.Add(dt1.Rows(i).Item("CourseSubjectId"), dt1.Rows(i).Item("ShortName"))

        Next


        dtTempSub = New DataTable
        dtTempSub = dt1.DefaultView.ToTable(True, "CourseSubjectId", "SubjectName", "ShortName", "SlOrder")
        If dtTempSub.Rows.Count > 0 Then
            ' Rows with a null CourseSubjectId are dropped here. The count check matters because
            ' CopyToDataTable throws on an empty array, and in that case dtTempSub keeps its
            ' unfiltered rows instead.
            Dim dr() As DataRow = dtTempSub.Select("CourseSubjectId is not null")
            If dr.Count > 0 Then
                dtTempSub = New DataTable
                dtTempSub = dr.CopyToDataTable
            End If
        End If


        dtTempSub.DefaultView.Sort = "SlOrder ASC"
        ' Sorting the view and copying it back to a table makes the row order itself follow
        ' SlOrder. The index loop in the subject-wise branch reads rows by position and depends on
        ' that order.
        dtTempSub = dtTempSub.DefaultView.ToTable

        Dim dtCourse As New DataTable
        Dim dtDivision As New DataTable
        Dim dtOpSubj As New DataTable
        ' These are distinct course and division lists taken from dtRpt, and they drive the
        ' per-group loops below.
        dtCourse = dtRpt.DefaultView.ToTable(True, "CourseId", "Course")
        dtDivision = dtRpt.DefaultView.ToTable(True, "DivisionId", "Division")

        Dim cmd As New OleDb.OleDbCommand
        Dim dtop As New DataTable

        Dim sql As String = "SELECT USASubjectMaster.SubjectStatus, USASubjectMaster.SubjectName, USACourseSubject.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                                    WHERE (((USACourseSubject.CourseSubjectId)=?))"
        cmd.CommandText = sql
        cmd.Connection = conSchool
        cmd.Parameters.AddWithValue("?", cboSubject.SelectedValue)
        ' ExecuteScalar returns the first column of the first row, SubjectStatus. If no row
        ' matches, str is Nothing, which VB compares as unequal to "O".
        Dim str As String = cmd.ExecuteScalar()
        dtRpt.Columns.Add("OptionalSubjectId", GetType(Long))
        dtRpt.Columns.Add("optionalSubject")
        ' This lookup runs only for status "O". For other statuses the two added columns stay
        ' empty and dtOpSubj stays an empty table with no columns.
        If str = "O" Then
            For i As Integer = 0 To dtRpt.Rows.Count - 1
                ' One query runs per report row, matching the student's admission number, the
                ' selected course-subject, course and division.
                sql = "SELECT USAStudentOptions.AdmissionNo, USAStudentOptions.CourseSubjectId, USAStudentOptions.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Students.CourseID, Students.DivisionID
                                            FROM (USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                                            WHERE (((USAStudentOptions.AdmissionNo)=" & dtRpt.Rows(i).Item("AdmissionNo") & ") AND ((USAStudentOptions.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((Students.CourseID)=" & dtRpt.Rows(i).Item("CourseID") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(i).Item("DivisionID") & "))"
                dtop = getDataTable(sql, conSchool, Nothing)
                If dtop.Rows.Count > 0 Then
                    ' Only the first matching option row is used. Students with no match keep
                    ' DBNull in both new columns.
                    dtRpt.Rows(i).Item("optionalSubjectId") = dtop.Rows(0).Item("SubjectId")
                    dtRpt.Rows(i).Item("optionalSubject") = dtop.Rows(0).Item("SubjectName")
                End If
            Next
            ' This is the distinct list of optional subjects. It includes a DBNull entry when some
            ' students had no match, which is why the loops below skip null ids.
            dtOpSubj = dtRpt.DefaultView.ToTable(True, "optionalSubjectId", "optionalSubject")
        End If

        ' The grid is emptied and k reset before any group is written, so the counter starts from
        ' zero for this fill.
        dgvTrialMarkEntryRpt.Rows.Clear()
        k = 0
        ' The checkboxes are tested before the subject value and status, so student-wise wins over
        ' subject-wise, and both win over the -9999 and "O" branches.
        If ChkStudentswise.Checked = True Then

            If rbnCourse.Checked = True Then
                If Not dtCourse Is Nothing Then
                    If dtCourse.Rows.Count > 0 Then
                        ' For each course, Set_Rank is called once per subject in the hashtable,
                        ' in the hashtable's unspecified order. The grid rows then come from the
                        ' separate dtRpt.Select on the next line, not from Set_Rank's result.
                        For j As Integer = 0 To dtCourse.Rows.Count - 1
                            Dim enumer As IDictionaryEnumerator
                            enumer = hashTableSubj.GetEnumerator
                            Do While enumer.MoveNext
                                Dim myEntry = enumer.Current
                                drr = Set_Rank("CourseSubjectId =" & myEntry.key & " And CourseId = " & dtCourse.Rows(j).Item("CourseId"))
                            Loop
                            ' Rows are sorted by division, class number and name, and the course
                            ' name is passed as the group heading.
                            drr = dtRpt.Select("CourseId = " & dtCourse.Rows(j).Item("CourseId"), "DivisionId,ClassNo,Name ASC")
                            k = FillGridRows(drr, dtCourse.Rows(j).Item("Course"), k)
                        Next
                    End If
                End If
            ElseIf rbnDivision.Checked = True Then
                If Not dtDivision Is Nothing Then
                    If dtDivision.Rows.Count > 0 Then
                        For j As Integer = 0 To dtDivision.Rows.Count - 1
                            Dim enumer As IDictionaryEnumerator
                            enumer = hashTableSubj.GetEnumerator
                            Do While enumer.MoveNext
                                Dim myEntry = enumer.Current
                                drr = Set_Rank("CourseSubjectId =" & myEntry.key & " And DivisionId = " & dtDivision.Rows(j).Item("DivisionId"))
                            Loop
                            ' Within one division there is no division sort key, only ClassNo and
                            ' Name.
                            drr = dtRpt.Select("DivisionId = " & dtDivision.Rows(j).Item("DivisionId"), "ClassNo,Name ASC")
                            k = FillGridRows(drr, dtDivision.Rows(j).Item("Division"), k)
                        Next
                    End If
                End If
            Else
                Dim enumer As IDictionaryEnumerator
                enumer = hashTableSubj.GetEnumerator
                Do While enumer.MoveNext
                    Dim myEntry = enumer.Current
                    drr = Set_Rank("CourseSubjectId =" & myEntry.key)
                Loop
                ' An empty filter selects every row of dtRpt, sorted by class number and name,
                ' under a blank heading.
                drr = dtRpt.Select("", "ClassNo,Name ASC")
                k = FillGridRows(drr, "", k)
            End If

        ElseIf chkSubjectwise.Checked = True Then
            ' One group is produced per subject and, where chosen, per course or division. For
            ' example, 3 subjects and 2 courses give 6 FillGridRows calls, with headings such as
            ' "ShortName - Course".
            For i As Integer = 0 To dtTempSub.Rows.Count - 1

                If rbnCourse.Checked = True Then
                    If Not dtCourse Is Nothing Then
                        If dtCourse.Rows.Count > 0 Then
                            For j As Integer = 0 To dtCourse.Rows.Count - 1
                                drr = Set_Rank("CourseSubjectId =" & dtTempSub.Rows(i).Item("CourseSubjectId") & " And CourseId = " & dtCourse.Rows(j).Item("CourseId"))
                                k = FillGridRows(drr, dtTempSub.Rows(i).Item("ShortName") & " - " & dtCourse.Rows(j).Item("Course"), k)
                            Next
                        End If
                    End If
                ElseIf rbnDivision.Checked = True Then
                    If Not dtDivision Is Nothing Then
                        If dtDivision.Rows.Count > 0 Then
                            For j As Integer = 0 To dtDivision.Rows.Count - 1
                                drr = Set_Rank("CourseSubjectId =" & dtTempSub.Rows(i).Item("CourseSubjectId") & " And DivisionId = " & dtDivision.Rows(j).Item("DivisionId"))
                                k = FillGridRows(drr, dtTempSub.Rows(i).Item("ShortName") & " - " & dtDivision.Rows(j).Item("Division"), k)
                            Next
                        End If
                    End If
                Else
                    ' Here the id goes through Val before being placed in the filter, unlike the
                    ' course and division cases above.
                    drr = Set_Rank("CourseSubjectId =" & Val(dtTempSub.Rows(i).Item("CourseSubjectId")))
                    k = FillGridRows(drr, dtTempSub.Rows(i).Item("ShortName"), k)
                End If
            Next
        ElseIf cboSubject.SelectedValue = -9999L Then
            If rbnCourse.Checked = True Then
                If Not dtCourse Is Nothing Then
                    If dtCourse.Rows.Count > 0 Then
                        For j As Integer = 0 To dtCourse.Rows.Count - 1
                            drr = Set_Rank("CourseId = " & dtCourse.Rows(j).Item("CourseId"))
                            k = FillGridRows(drr, dtCourse.Rows(j).Item("Course"), k)
                        Next
                    End If
                End If
            ElseIf rbnDivision.Checked = True Then
                If Not dtDivision Is Nothing Then
                    If dtDivision.Rows.Count > 0 Then
                        For j As Integer = 0 To dtDivision.Rows.Count - 1
                            drr = Set_Rank("DivisionId = " & dtDivision.Rows(j).Item("DivisionId"))
                            k = FillGridRows(drr, dtDivision.Rows(j).Item("Division"), k)
                        Next
                    End If
                End If
            Else
                drr = Set_Rank("")
                k = FillGridRows(drr, "", k)
            End If
        ElseIf str = "O" Then
            If rbnCourse.Checked = True Then
                If Not dtCourse Is Nothing Then
                    If dtCourse.Rows.Count > 0 Then
                        For j As Integer = 0 To dtCourse.Rows.Count - 1
                            ' For each course, one group is written per non-null optional subject,
                            ' headed by the course name followed by the subject name.
                            If dtOpSubj.Rows.Count > 0 Then
                                For a As Integer = 0 To dtOpSubj.Rows.Count - 1
                                    If IsDBNull(dtOpSubj.Rows(a).Item("optionalSubjectId")) Then Continue For
                                    ' The optional subject id is passed through strCSV before it
                                    ' goes into the filter text.
                                    drr = Set_Rank("optionalSubjectId=" & strCSV(dtOpSubj.Rows(a).Item("optionalSubjectId")) & " and CourseId = " & dtCourse.Rows(j).Item("CourseId"))
                                    k = FillGridRows(drr, dtCourse.Rows(j).Item("Course") & " " & dtOpSubj.Rows(a).Item("optionalSubject"), k)
                                Next
                            End If
                        Next
                    End If
                End If
            ElseIf rbnDivision.Checked = True Then
                If Not dtDivision Is Nothing Then
                    If dtDivision.Rows.Count > 0 Then
                        For j As Integer = 0 To dtDivision.Rows.Count - 1
                            If dtOpSubj.Rows.Count > 0 Then
                                For a As Integer = 0 To dtOpSubj.Rows.Count - 1
                                    If IsDBNull(dtOpSubj.Rows(a).Item("optionalSubjectId")) Then Continue For
                                    drr = Set_Rank("optionalSubjectId=" & strCSV(dtOpSubj.Rows(a).Item("optionalSubjectId")) & " and DivisionId = " & dtDivision.Rows(j).Item("DivisionId"))
                                    k = FillGridRows(drr, dtDivision.Rows(j).Item("Division") & " " & dtOpSubj.Rows(a).Item("optionalSubject"), k)
                                Next
                            End If
                        Next
                    End If
                End If
            Else
                ' When neither course nor division is chosen, each optional subject forms its own
                ' group across all rows.
                If dtOpSubj.Rows.Count > 0 Then
                    For j As Integer = 0 To dtOpSubj.Rows.Count - 1
                        If Not IsDBNull(dtOpSubj.Rows(j).Item("optionalSubjectId")) Then
                            drr = Set_Rank("optionalSubjectId = " & dtOpSubj.Rows(j).Item("optionalSubjectId"))
                            k = FillGridRows(drr, dtOpSubj.Rows(j).Item("optionalSubject"), k)
                        End If
                    Next
                End If
            End If
        Else
            ' This is the fallback for any other selection. It uses the same course, division or
            ' all-rows grouping as the -9999 branch.
            If rbnCourse.Checked = True Then
                If Not dtCourse Is Nothing Then
                    If dtCourse.Rows.Count > 0 Then
                        For j As Integer = 0 To dtCourse.Rows.Count - 1
                            drr = Set_Rank("CourseId = " & dtCourse.Rows(j).Item("CourseId"))
                            k = FillGridRows(drr, dtCourse.Rows(j).Item("Course"), k)
                        Next
                    End If
                End If
            ElseIf rbnDivision.Checked = True Then
                If Not dtDivision Is Nothing Then
                    If dtDivision.Rows.Count > 0 Then
                        For j As Integer = 0 To dtDivision.Rows.Count - 1
                            drr = Set_Rank("DivisionId = " & dtDivision.Rows(j).Item("DivisionId"))
                            k = FillGridRows(drr, dtDivision.Rows(j).Item("Division"), k)
                        Next
                    End If
                End If
            Else
                ' An empty filter string lets Set_Rank work over the whole table, and the result
                ' is written under a blank heading.
                drr = Set_Rank("")
                k = FillGridRows(drr, "", k)
            End If
        End If
    End Sub

End Class
