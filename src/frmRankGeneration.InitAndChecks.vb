' Supplies the rank generation form's setup, combo filling and pre-checks. init fills the combos
' and then calls refreshForm, which fills them again and resets the controls. The combos must fill
' in order: course, then division, term and assessment, because each later filler reads
' cboCourse.SelectedValue and FillOptionCombo also reads cboTerm.SelectedValue. isValidGenerate
' and isValidDelete run cheap selection checks first and query the database only after them.
' isValidGenerate also stores strPromotionSetting and promotionSettingId for later use, and
' deleteTermGeneration removes term ranks inside a caller's transaction.
Imports System.Data.OleDb

Partial Public Class frmRankGeneration
    Inherits System.Windows.Forms.Form

    Private Sub init()
        ' Runs once at startup. initCombo runs here and again inside refreshForm, so every combo
        ' is filled twice before the form is shown.
        mdlForm.showTitleIcon(Me)
        initCombo()
        refreshForm()
    End Sub
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        FillOptionCombo()
    End Sub
    ''' <summary>
    ''' Resets the form to the Assessment mode and rebuilds the combos, so any earlier selection is
    ''' cleared.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        lblAssess.Visible = True
        CboAssessType.Visible = True
        rbnAssess.Checked = True
        lblAssess.Text = "Assessment"
        ' deleteTermGeneration reads dtDivision.Rows(c)("DivisionId"), so the column has to exist
        ' before any row is added. The guard adds it only once, which lets refreshForm run again
        ' without adding a duplicate column.
        If dtDivision.Columns.Count = 0 Then
            dtDivision.Columns.Add("DivisionId")
        End If
        ' Loads schoolMinPer from the registry connection under a fixed key, so the value is
        ' refreshed on every reset.
        schoolMinPer = getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing)
        pgbRank.Minimum = 0
        pgbRank.Maximum = 100
        pgbRank.Visible = False
        ' Permission checks are made against cnstFormCaption, so the buttons follow whatever
        ' rights are recorded for this form's caption.
        btnGenerate.Enabled = mdlGeneral.isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = mdlGeneral.isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        rbnAssess.Focus()
    End Sub
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ' Course is the root filter. Division, term and assessment lists are all built from its
        ' SelectedValue.
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillDivision()
        CboDivison.DataSource = Nothing
        ' When the code compares a combo to -99999, it treats that as "nothing chosen";
        ' isValidGenerate answers it with "Select Course". In that case the "where 1=2" query
        ' returns no rows, so the combo is bound to an empty list of the same shape rather than
        ' left unbound.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ' The course id is joined directly into the SQL text, so SelectedValue must be
            ' numeric. This call uses a different set of flag values than the other fillers.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseId=" & cboCourse.SelectedValue, CboDivison, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        If cboCourse.SelectedValue <> -99999 Then
            ' PartId is pinned to gcnstPart1Id, so only terms that have trials under that course
            ' part are offered.
            Dim strWhere As String = "1=1 AND USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & gcnstPart1Id
            ' The nested inner joins keep only terms that are linked through part, subject and
            ' subject assessment to at least one trial. DISTINCT removes a term that is reached
            ' through several trials.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
               Where " & strWhere, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId 
              Where 1=2  ", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Fills CboAssessType according to the chosen radio button. Assessment mode lists trials,
    ''' periodic mode lists periodic assessments, and any other mode gets an empty list.
    ''' </summary>
    Private Sub FillOptionCombo()
        CboAssessType.DataSource = Nothing
        ' The data source and the items are both cleared so that no stale entries survive a mode
        ' switch.
        CboAssessType.Items.Clear()
        Dim strWhere As String = "1=1"
        Dim strTable As String = ""
        If cboCourse.SelectedValue = -99999 Then
            strTable = "USATrialMaster WHERE 1=2"
            ucboFillBySort("USATrialMaster.TrialId", "USATrialMaster.TrialName", strTable, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "USATrialMaster.TrialName", Nothing)
        Else
            If rbnAssess.Checked Then
                If cboTerm.SelectedValue <> -99999 Then
                    strWhere = strWhere & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue
                End If
                If cboCourse.SelectedValue <> -99999 Then
                    ' Only subject assessments flagged ConsiderPromotion='Y' contribute trials. A
                    ' course with no such assessments gives an empty combo.
                    strWhere = strWhere & " And USACoursePart.CourseId = " & cboCourse.SelectedValue & " And USACourseSubjectAssessment.ConsiderPromotion='Y'"
                End If
                strTable = "USATrialMaster INNER JOIN (USATermMaster 
                    INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                    INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId 
                    WHERE PartId = 1 And " & strWhere
                ucboFillBySort("DISTINCT USATrialMaster.TrialId", "USATrialMaster.TrialName", strTable, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            ElseIf rbnPeriAssess.Checked Then
                ' Both -9999 and -99999 are treated as "no filter" here. With course 7 and term
                ' -9999, for example, strWhere becomes "1=1 And B.CourseID = 7" and the term is
                ' not restricted.
                If cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -99999 Then
                    strWhere = strWhere & " And B.CourseID = " & cboCourse.SelectedValue
                End If

                If cboTerm.SelectedValue <> -9999 And cboTerm.SelectedValue <> -99999 Then
                    strWhere = strWhere & " And B.TermId = " & cboTerm.SelectedValue
                End If

                ' GROUP BY collapses the rows for one periodic assessment across many course links
                ' into a single combo entry.
                strTable = "(USAPeriodicAssessment AS A INNER JOIN USACoursePeriodicAssessment AS B ON A.PeriodicAssessmentId = B.PeriodicAssessmentId) INNER JOIN Courses ON B.CourseId = Courses.CourseID
                where " & strWhere & " GROUP BY A.PeriodicAssessmentId, A.PeriodicAssessment, A.PeriodicAssessment"
                ucboFillBySort("A.PeriodicAssessmentId", "A.PeriodicAssessment", strTable, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Else
                ucboFillBySort("USAPeriodicAssessment.PeriodicAssessmentId", "USAPeriodicAssessment.PeriodicAssessment", " USAPeriodicAssessment where 1 =2 ", CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The checks run in a fixed order: course, term, assessment, data present, method
    ''' compatibility, then promotion setting. Only the first failure is reported and given focus.
    ''' No return type is declared, so callers get the Boolean as an Object.
    ''' </summary>
    Private Function isValidGenerate()
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        ElseIf rbnAssess.Checked = True And CboAssessType.SelectedValue = -99999 Then
            uMsgE("Select Assessment")
            CboAssessType.Focus()
            Return False
        ElseIf rbnPeriAssess.Checked = True And CboAssessType.SelectedValue = -99999 Then
            uMsgE("Select Periodic Assessment Group")
            CboAssessType.Focus()
            Return False
        ElseIf isConversionDone() = False Then
            If rbnAssess.Checked Then
                uMsgE("Mark Entry not done")
            Else
                uMsgE("Conversion not done")
            End If
            ' This branch sets the function result instead of returning, so execution falls
            ' through to the end of the function with False.
            isValidGenerate = False
            cboCourse.Focus()
        ElseIf isNotValidToGenerateRank() Then
            uMsgE("Can't generate Rank; Change Promotion Method")
            cboCourse.Focus()
            Return False
        ElseIf cboCourse.SelectedValue <> -99999 Then
            ' dtPromotionSetting must be loaded before validation. A course with no row in it is
            ' rejected, and when several rows match, the first one is used.
            Dim row() As DataRow = dtPromotionSetting.Select("CourseId=" & cboCourse.SelectedValue)
            If row.Length = 0 Then
                uMsgE("Set Promotion Method in Course Promotion Setting for the selected Course")
                isValidGenerate = False
                cboCourse.Focus()
            Else
                ' The promotion method and setting id are saved in form-level fields so that the
                ' generation code can read them after validation passes.
                strPromotionSetting = row(0)("PromotionMethod")
                promotionSettingId = row(0)("PromotionSettingId")
                isValidGenerate = True
                cboCourse.Focus()
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns True only in periodic mode, when promotionMethodId equals the
    ''' proMtInternalorTerminal value and the needed periodic components are missing. In every other
    ''' case it returns False.
    ''' </summary>
    Private Function isNotValidToGenerateRank() As Boolean
        If rbnPeriAssess.Checked Then
            If promotionMethodId = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                ' newTabulationUsedCourses must run first because it sets newTabulation, which
                ' decides which component check applies.
                newTabulationUsedCourses()
                If newTabulation Then
                    ' Each helper sets its flag (containsPPt_MA_PF_SE or containsPT_NB_SE), which
                    ' is read on the next line. Calling the helper before reading the flag is what
                    ' makes the flag current.
                    periodicAssContainsPpt_Ma_Pf_Se()
                    If containsPPt_MA_PF_SE = False Then Return True Else Return False
                Else
                    periodicAssContainsPtNbSe()
                    If containsPT_NB_SE = False Then Return True Else Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Follows the same selection checks as isValidGenerate, then refuses deletion when no rank
    ''' rows exist for the selection.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        ElseIf rbnAssess.Checked = True And CboAssessType.SelectedValue = -99999 Then
            uMsgE("Select Assessment")
            CboAssessType.Focus()
            Return False
        ElseIf rbnPeriAssess.Checked = True And CboAssessType.SelectedValue = -99999 Then
            uMsgE("Select Periodic Assessment Group")
            CboAssessType.Focus()
            Return False
        ElseIf isDataToDelete() Then
            uMsgE("No data to delete")
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Picks the rank list table that matches the mode: term, periodic or trial. It filters by
    ''' course, term and the division list, plus the assessment id in the periodic and trial modes.
    ''' </summary>
    Private Function isDataToDelete() As Boolean
        Dim dt As New DataTable
        Dim strSelect As String
        If rbnTerm.Checked = True Then
            strSelect = "SELECT DISTINCT Students.CourseID, Students.DivisionID, USATermRankList.TermId
                  FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo 
                  WHERE USATermRankList.TermId=" & cboTerm.SelectedValue & " and Students.CourseID=" & cboCourse.SelectedValue & " and Students.DivisionId in(" & CboDivison.Tag & ")"
        ElseIf rbnPeriAssess.Checked = True Then
            strSelect = "SELECT DISTINCT Students.CourseID, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId
                      FROM USAPeriodicRankList INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                      WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND (Students.DivisionID in(" & CboDivison.Tag & ")) AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & "));"
        Else
            strSelect = "SELECT DISTINCT Students.CourseID, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId
                      FROM USATrialRankList INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                      WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND (Students.DivisionID in(" & CboDivison.Tag & ")) AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & CboAssessType.SelectedValue & "));"
        End If


        ' Only the row count matters. Any match, even one row, means there is rank data to delete.
        dt = getDataTable(strSelect, conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Term mode looks for final term results, periodic mode for final periodic assessment marks,
    ''' and trial mode for mark entry details. Each mode returns True as soon as its query finds at
    ''' least one row.
    ''' </summary>
    Private Function isConversionDone() As Boolean
        Dim dt As New DataTable
        If rbnTerm.Checked = True Then
            Dim strSelect = " SELECT DISTINCT Students.CourseID, USACourseFinalTerm.TermId
                       FROM (USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) 
                       INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId
                       WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") and Students.DivisionId in (" & CboDivison.Tag & "));"

            ' The connection argument is Nothing here, whereas isDataToDelete passes conSchool.
            dt = getDataTable(strSelect, Nothing, Nothing)
            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        ElseIf rbnPeriAssess.Checked = True Then
            Dim strSelect = "SELECT Students.CourseID, USAPeriodicAssessmentFinal.TermId, USAPeriodicAssessmentFinal.PeriodicAssessmentId
                      FROM (USAPeriodicAssessmentFinal INNER JOIN USAPeriodicAssessmentFinalMark ON 
                      USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) 
                      INNER JOIN Students ON USAPeriodicAssessmentFinalMark.AdmissionNo = Students.AdmissionNo
                      WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND 
                      ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ") and Students.DivisionId in(" & CboDivison.Tag & "));"

            dt = getDataTable(strSelect, Nothing, Nothing)
            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Dim strSelect = "SELECT USATrialMarkEntry.TermId, Students.CourseID, Students.DivisionID, USACourseSubjectTrial.TrialId
                    From USACourseSubjectTrial INNER Join (((USATrialMarkEntry INNER Join USATrialEntryBy On USATrialMarkEntry.TrialEntryId = 
                    USATrialEntryBy.TrialEntryId) INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) 
                    INNER Join Students On USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USACourseSubjectTrial.CourseSubjectTrialId = 
                    USATrialMarkEntry.CourseSubjectTrialId
                    Where (((Students.CourseID) = " & cboCourse.SelectedValue & ") And ((USACourseSubjectTrial.TrialId) = " & CboAssessType.SelectedValue & ")) And Students.DivisionID in(" & CboDivison.Tag & ")" &
                                        " and USATrialMarkEntry.TermId=" & cboTerm.SelectedValue

            dt = getDataTable(strSelect, Nothing, Nothing)
            If dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Deletes term rank data for the chosen term, course and division or divisions, inside the
    ''' caller's transaction.
    ''' </summary>
    Private Sub deleteTermGeneration(ByVal tranObj As OleDbTransaction)
        Dim dtRank As New DataTable
        Dim dr() As DataRow

        ' Loads every term rank row joined to its student through the same transaction, then
        ' filters it in memory instead of issuing one query per division.
        dtRank = getDataTable("SELECT DISTINCT USATermRankList.TermId, USATermRankList.CourseId, USATermRankList.AdmissionNo, Students.DivisionID
                  FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo;", conSchool, tranObj)

        ' A division value of -9999 makes the code walk every row of dtDivision. For example, with
        ' division rows 3 and 5 it runs two Select filters and two deleteRankGeneration calls.
        If CboDivison.SelectedValue = -9999 Then
            For c As Integer = 0 To dtDivision.Rows.Count - 1
                ' A division with no matching ranks yields an empty array, which is still passed
                ' to deleteRankGeneration.
                dr = dtRank.Select("TermId=" & cboTerm.SelectedValue & " And CourseId=" & cboCourse.SelectedValue & " And DivisionId=" & dtDivision.Rows(c)("DivisionId"))
                ' Each call gets the matched rows together with the detail and header table names,
                ' and the same transaction, so every division's deletion commits or rolls back
                ' together.
                deleteRankGeneration(dr, "USATermRankListDet", "USATermRankList", tranObj)
            Next c
        Else
            dr = dtRank.Select("TermId=" & cboTerm.SelectedValue & " And CourseId=" & cboCourse.SelectedValue & " And DivisionId=" & CboDivison.SelectedValue)
            deleteRankGeneration(dr, "USATermRankListDet", "USATermRankList", tranObj)
        End If
    End Sub
End Class
