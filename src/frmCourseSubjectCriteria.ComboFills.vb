' Fills a chain of combo boxes, each from a query filtered by the selected value of the one above
' it: section, course, part, subject, assessment, term, trial and tool. From the final selection
' it resolves trial and tool row ids, the maximum mark and the criteria list. Each fill clears the
' target's DataSource before calling ucboFillBySort, so the earlier binding is dropped before the
' new one is applied. Form-level fields dt and strQry are reused by every query, and the id fields
' set by getCourseSubjectTermTrialToolId are read by getMaxMarkS and getCourseSubjectCriteria. The
' Tag properties of cboTerm and cboTrial hold id lists that getTermId and getTrialId must build
' before fillTrial or fillTool reads them.
Partial Public Class frmCourseSubjectCriteria
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Binds cboTool to an empty result, because the condition 1=2 never matches a row.
    ''' </summary>
    Private Sub fillInitTool()
        Me.cboTool.DataSource = Nothing
        ucboFillBySort("ToolId", "ToolName", "USAToolMaster where 1=2 ", cboTool, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub


    ''' <summary>
    ''' Binds cboTrial to an empty result through the never-true 1=2 condition, sorted by TrialName.
    ''' </summary>
    Private Sub fillInitTrial()
        Me.cboTrial.DataSource = Nothing
        ucboFillBySort("TrialId", "TrialName", "USATrialMaster where 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "TrialName", Nothing)

    End Sub

    ''' <summary>
    ''' Sets the form's title icon, then runs the shared combo initialisation.
    ''' </summary>
    Private Sub initform()
        showTitleIcon(Me)

        Call initcombo()
    End Sub


    ''' <summary>
    ''' Reloads courses for the selected section, ordered by CourseOrder.
    ''' </summary>
    Private Sub fillCourse()

        cboCourse.DataSource = Nothing
        ' When the section value is -99999 the query is kept empty. The appended value makes the
        ' condition read 1=2-99999, which is still never true.
        If cboSection.SelectedValue = -99999L Then
            ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        Else
            ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lists the parts linked to the selected course. Its key is USACoursePart.CoursePartId, which
    ''' fillSubject uses as its filter.
    ''' </summary>
    Private Sub fillPart()
        Me.cboPart.DataSource = Nothing
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("USACoursePart.CoursePartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId  where 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            ' Marks the part list as holding no course parts. The Tag is set only in this branch
            ' and is left as it was when a real course is chosen.
            cboPart.Tag = -1L
        Else
            ucboFillBySort("USACoursePart.CoursePartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId  where CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        End If
    End Sub
    ''' <summary>
    ''' Lists the subjects of the selected course part. Its key is CourseSubjectId, the value
    ''' fillAssessment filters on.
    ''' </summary>
    Private Sub fillSubject()
        Me.cboSubject.DataSource = Nothing
        ' Items.Clear comes after DataSource is set to Nothing, because WinForms does not allow
        ' the Items collection to be changed while a data source is bound.
        Me.cboSubject.Items.Clear()

        If Me.cboPart.SelectedValue = -99999L Then
            ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        Else
            ucboFillBySort("USACourseSubject.CourseSubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId where USACourseSubject.CoursePartId=" & cboPart.SelectedValue, cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists only the assessments of the selected course subject that already have trial rows,
    ''' because of the inner join to USACourseSubjectTrial.
    ''' </summary>
    Private Sub fillAssessment()
        Me.cboAssessment.DataSource = Nothing
        If Me.cboSubject.SelectedValue = -99999L Then
            ' The DISTINCT prefix goes into the key column text, so one row is returned per
            ' assessment even when it has several trials.
            ucboFillBySort(" DISTINCT USACourseSubjectTrial.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", "(USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort(" DISTINCT USACourseSubjectTrial.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", "(USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId WHERE  USACourseSubjectAssessment.CourseSubjectId=" & Me.cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        End If
    End Sub
    ''' <summary>
    ''' Loads the terms that have trials under the selected assessment, ordered by TermOrder.
    ''' </summary>
    Private Sub fillTerm()
        Me.cboTerm.DataSource = Nothing
        If cboAssessment.SelectedValue = -99999L Then
            ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        Else
            ' This call passes a different set of flags than the empty fill, so the list it builds
            ' can differ from the empty one.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", " USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue, cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
        ' If the term fill ends with exactly one item, the list is rebuilt with the empty query
        ' instead.
        If cboTerm.Items.Count = 1 Then
            cboTerm.DataSource = Nothing
            ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Loads the trials for the selected assessment, either for the chosen term or for the list of
    ''' terms in cboTerm.Tag.
    ''' </summary>
    Private Sub fillTrial()
        Me.cboTrial.DataSource = Nothing
        ' Builds cboTerm.Tag first, because the -9999 branch inserts it into the IN clause.
        Call getTermId()
        ' A term value of -9999 restricts trials to the term ids gathered from the list. A value
        ' of -99999 gives an empty list, and any other value filters on that single term.
        If cboTerm.SelectedValue = -9999L Then
            ucboFillBySort("DISTINCT USATrialMaster.TrialId", "USATrialMaster.TrialName ", "USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId IN (" & cboTerm.Tag & ")", cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        ElseIf cboTerm.SelectedValue = -99999L Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster where 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        Else
            ucboFillBySort("DISTINCT USATrialMaster.TrialId", "USATrialMaster.TrialName", " USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)

        End If
    End Sub
    ''' <summary>
    ''' Loads the tools for the selected assessment, term and trial. Both Tag id lists are rebuilt
    ''' first so that the IN clauses read current values.
    ''' </summary>
    Private Sub fillTool()
        Me.cboTool.DataSource = Nothing
        Call getTermId()
        Call getTrialId()
        ' If either term or trial is -9999, both are filtered by their Tag lists. A single term id
        ' in Tag works the same way inside IN.
        If cboTrial.SelectedValue = -9999L Or cboTerm.SelectedValue = -9999L Then
            ucboFillBySort("DISTINCT USAToolMaster.ToolId", "USAToolMaster.ToolName ", "USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & "And TermId IN (" & cboTerm.Tag & ") AND TrialId IN (" & cboTrial.Tag & ")", cboTool, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboTrial.SelectedValue = -9998L Then
            ' For trial value -9998, the Condition text is taken from the dsCustom row named by
            ' clscustomarray.Trial and inserted as raw SQL. At least one matching row is required,
            ' or drCustom(0) raises an exception.
            Dim drCustom() As DataRow = dsCustom.Tables(0).Select("Name=" & strSQL(clscustomarray.Trial))
            ucboFillBySort("DISTINCT USAToolMaster.ToolId", "USAToolMaster.ToolName ", "USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId WHERE " & drCustom(0).Item("Condition") & " And USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId IN (" & cboTerm.Tag & ")", cboTool, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Filters on one specific assessment, term and trial.
            ucboFillBySort("DISTINCT USAToolMaster.ToolId", "USAToolMaster.ToolName", " USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) On USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & "And TermId =" & cboTerm.SelectedValue &
                                                                        "And TrialId=" & cboTrial.SelectedValue, cboTool, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        End If
    End Sub

    ''' <summary>
    ''' Binds dgvList to every criterion, sorted by CriteriaName, replacing the shared dt.
    ''' </summary>
    Private Sub filldgvCriteria()
        dt = New DataTable
        strQry = "Select CriteriaId,CriteriaName from USACriteriaMaster order by CriteriaName"
        dt = getDataTable(strQry, conSchool, Nothing)
        dgvList.DataSource = dt
    End Sub

    ''' <summary>
    ''' Shows the maximum mark of the selected tool. It relies on getCourseSubjectTermTrialToolId to
    ''' set courseSubTrialId and courseSubjectToolId first.
    ''' </summary>
    Private Sub getMaxMarkS()
        Call getCourseSubjectTermTrialToolId()

        ' Runs only when assessment, term, trial and tool all hold specific values. Otherwise
        ' txtMaxMark keeps its earlier text.
        If cboAssessment.SelectedValue <> -99999L And cboTerm.SelectedValue <> -9999L And cboTrial.SelectedValue <> -9999L And cboTrial.SelectedValue <> -9998L And cboTool.SelectedValue <> -99999L Then
            strQry = "SELECT USACourseSubjectTrialTool.MaxMark FROM USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
            WHERE CourseSubjectAssessmentId = " & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & " And USACourseSubjectTrialTool.CourseSubjectTrialId = " & courseSubTrialId & " And USACourseSubjectTrialTool.CourseSubjectTrialToolId = " & courseSubjectToolId
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            ' If the ids resolved to -1, no row matches and the text box is cleared. When a row
            ' exists, the first MaxMark is shown.
            If dt.Rows.Count > 0 Then
                txtMaxMark.Text = dt.Rows(0)("MaxMark")
            Else
                txtMaxMark.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts the term id, or a comma-separated list of term ids, into cboTerm.Tag. The list items
    ''' are read as DataRowView rows with an "Id" column.
    ''' </summary>
    Private Sub getTermId()
        cboTerm.Tag = ""
        If cboTerm.SelectedValue = -9999L Then
            ' At i=0 the Tag becomes ", a", and at i=1 it is overwritten with the second id. With
            ' ids a, b, c the result is "b, c", so the list starts from the second item.
            For i As Integer = 0 To cboTerm.Items.Count - 1

                If i = 1 Then
                    Dim rView As System.Data.DataRowView = cboTerm.Items.Item(i)
                    cboTerm.Tag = rView.Item("Id").ToString
                Else
                    Dim rView As System.Data.DataRowView = cboTerm.Items.Item(i)
                    cboTerm.Tag += ", " & rView.Item("Id").ToString
                End If
            Next
        Else
            ' Any other selection stores just the selected term id.
            cboTerm.Tag = cboTerm.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Same as getTermId, but the loop starts at index 2, so only items from the third onward are
    ''' listed. With ids a, b, c, d the Tag is "c, d".
    ''' </summary>
    Private Sub getTrialId()
        cboTrial.Tag = ""
        If cboTrial.SelectedValue = -9999L Then
            For i As Integer = 2 To cboTrial.Items.Count - 1

                If i = 2 Then
                    Dim rView As System.Data.DataRowView = cboTrial.Items.Item(i)
                    cboTrial.Tag = rView.Item("Id").ToString
                Else
                    Dim rView As System.Data.DataRowView = cboTrial.Items.Item(i)
                    cboTrial.Tag += ", " & rView.Item("Id").ToString
                End If
            Next
        ElseIf cboTrial.SelectedValue = -9998L Then
            ' Trial value -9998 stores customCourseId instead of a list taken from the items.
            cboTrial.Tag = customCourseId
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Returns each distinct CourseSubjectToolCriteriaId found in USACriteriaMarkEntryDet. The
    ''' result also replaces the shared dt.
    ''' </summary>
    Private Function getCriteriaId() As DataTable
        dt = New DataTable
        Dim dtTemp As New DataTable
        strQry = "SELECT DISTINCT CourseSubjectToolCriteriaId FROM USACriteriaMarkEntryDet"
        dt = getDataTable(strQry, conSchool, Nothing)
        Return dt
    End Function

    ''' <summary>
    ''' Resolves the trial row id and trial-tool row id for the selected assessment, term, trial and
    ''' tool. When no branch matches, the fields stay unchanged.
    ''' </summary>
    Private Sub getCourseSubjectTermTrialToolId()

        ' This first branch needs one specific term and trial. It sets courseSubTrialId and
        ' courseSubjectToolId from the first matching row, or sets both to -1.
        If cboAssessment.SelectedValue <> -99999L And cboTerm.SelectedValue <> -9999L And cboTrial.SelectedValue <> -9999L And cboTrial.SelectedValue <> -9998L And cboTool.SelectedValue <> -99999L Then
            strQry = "Select USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrial.TrialId, USACourseSubjectTrialTool.MaxMark
   From USATrialMaster INNER Join (USAToolMaster INNER Join (USATermMaster INNER Join (USACourseSubjectTrial INNER Join USACourseSubjectTrialTool On USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId 
WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND USATermMaster.TermId=" & cboTerm.SelectedValue & " AND USATrialMaster.TrialId=" & cboTrial.SelectedValue & " AND USAToolMaster.ToolId=" & cboTool.SelectedValue

            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                courseSubTrialId = dt.Rows(0)("CourseSubjectTrialId")
                courseSubjectToolId = dt.Rows(0)("CourseSubjectTrialToolId")
            Else
                courseSubTrialId = -1
                courseSubjectToolId = -1
            End If
        ElseIf cboAssessment.SelectedValue <> -99999L And cboTrial.SelectedValue <> -9999L And cboTrial.SelectedValue <> -9998L And cboTerm.SelectedValue = -9999L And cboTool.SelectedValue <> -99999L Then
            ' With term -9999 and a specific trial, both configured terms are queried together.
            ' This branch sets per-term tool ids and leaves courseSubjectToolId as it was.
            strQry = "SELECT USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.MaxMark
            FROM USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
            WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId IN(" & gcnstTerm1Id & "," & gcnstTerm2Id & ") AND TrialId=" & cboTrial.SelectedValue & " AND ToolId=" & cboTool.SelectedValue
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            ' courseSubTrialId comes from whichever row the query returns first, so it may belong
            ' to either term.
            If dt.Rows.Count > 0 Then
                courseSubTrialId = dt.Rows(0)("CourseSubjectTrialId")
            Else
                courseSubTrialId = -1
            End If


            ' The combined result is split in memory by TermId, so each term gets its own tool id,
            ' or -1 when that term has no row.
            Dim dr As DataRow() = dt.Select("TermId=" & gcnstTerm1Id)
            If dr.Count > 0 Then
                courseSubToolTerm1Id = dr(0)("CourseSubjectTrialToolId")
            Else
                courseSubToolTerm1Id = -1
            End If

            Dim dr1 As DataRow() = dt.Select("TermId=" & gcnstTerm2Id)
            If dr1.Count > 0 Then
                courseSubToolTerm2Id = dr1(0)("CourseSubjectTrialToolId")
            Else
                courseSubToolTerm2Id = -1

            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the criteria of the selected tool, ordered by CriteriaOrder. It first refreshes
    ''' courseSubjectToolId through getCourseSubjectTermTrialToolId.
    ''' </summary>
    Private Function getCourseSubjectCriteria() As DataTable
        getCourseSubjectTermTrialToolId()

        ' When the id is -1, no criteria match and an empty table is returned.
        strQry = "SELECT USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACourseSubjectToolCriteria.CourseSubjectTrialToolId, USACourseSubjectToolCriteria.CriteriaId, USACourseSubjectToolCriteria.MaxMark, USACourseSubjectToolCriteria.CriteriaOrder, USACourseSubjectTrialTool.ToolId,CriteriaName
        FROM USACourseSubjectTrialTool INNER JOIN (USACriteriaMaster INNER JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId
         WHERE USACourseSubjectToolCriteria.CourseSubjectTrialToolId=" & courseSubjectToolId & " order by USACourseSubjectToolCriteria.CriteriaOrder"
        dt = New DataTable
        dt = getDataTable(strQry, conSchool, Nothing)
        Return dt
    End Function

End Class
