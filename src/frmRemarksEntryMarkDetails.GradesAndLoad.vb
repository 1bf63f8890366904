' Shows one student's marks in a grid for the category (Assessment, Periodic, Term or Final) that
' the calling form passes in, and includes helpers that map a percentage to a grade name and read
' the course's promotion method. FrmName must be set before the form loads, because it copies the
' category, course, term, assessment and student from the open caller into shared fields that
' Load, view and the detail routines read. Load sets the title and calls view, which clears the
' grid and sends control to the routine for the category. For Final, changing the term in cboTerm
' rebuilds the grid. Grade lookup reloads the grade ranges for the selected term each time it runs
' and then picks the range that holds the percentage.
Partial Public Class frmRemarksEntryMarkDetails
    Inherits System.Windows.Forms.Form

    Dim Catagory As String
    Dim dtGradeDetails_ScholasticFinal As DataTable

    ''' <summary>
    ''' Rounds the percentage with ourRound and returns the GradeName of the first row whose
    ''' inclusive Min/Max range holds it. For example, 75 falls in a row with MinPercentage 60 and
    ''' MaxPercentage 79.
    ''' </summary>
    Private Function getGradeFinal(ByVal percentage As Decimal) As String

        Dim dcmPercentage As Decimal
        dcmPercentage = percentage
        Dim a As Decimal
        a = System.Convert.ToDecimal(ourRound(dcmPercentage))
        ' Reloads the grade table on every call from cboTerm.SelectedValue, so the term combo must
        ' hold a value before grades are asked for.
        Call getGradeTypeCholasticTerm1()
        If Not dtGradeDetails_ScholasticFinal.Columns.Contains("MinPercentage") Then Return ""
        getGradeFinal = dtGradeDetails_ScholasticFinal.Select("MinPercentage<=" & a & " AND MaxPercentage>=" & a)(0).Item("GradeName")


    End Function
    ''' <summary>
    ''' Returns the grade ranges of the course's first part without filtering by term.
    ''' </summary>
    Private Function getGradeFinal() As DataTable
        getGradeFinal = New DataTable
        Return getDataTable("SELECT USAGradeMaster.GradeId,GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage FROM USACoursePart" & _
                           " INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId" & _
                           " WHERE USACoursePart.CourseId=" & CourseId & " And USACoursePart.PartId=" & gcnstPart1Id, conSchool)
    End Function
    ''' <summary>
    ''' Works in two steps. It finds the grade type of the first course part whose trials belong to
    ''' the selected term, then replaces the table with that grade type's ranges.
    ''' </summary>
    Private Sub getGradeTypeCholasticTerm1()
        dtGradeDetails_ScholasticFinal = New DataTable
        StrQry = " Select DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, " & _
                         " USACoursePart.PartId, USACourseSubjectTrial.TrialId " & _
                         " FROM ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                         " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" & _
                         " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                         " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") And ((USACoursePart.CourseId)=" & CourseId & ")" & _
                         " And ((USACoursePart.PartId)=" & gcnstPart1Id & "));"
        dtGradeDetails_ScholasticFinal = getDataTable(StrQry, conSchool)
        ' If the term has no trial rows, the table stays the empty first result, which has no
        ' grade columns, and getGradeFinal gives no grade.
        If dtGradeDetails_ScholasticFinal.Rows.Count > 0 Then
            ' Uses only the first row's GradeTypeId, even if the distinct trial rows list more
            ' than one.
            StrQry = "Select USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeDetails_ScholasticFinal.Rows(0).Item("GradeTypeId")
            dtGradeDetails_ScholasticFinal = getDataTable(StrQry, conSchool)
        End If
    End Sub
    ''' <summary>
    ''' Returns whole values unchanged and passes fractional ones through formatToCurrency, so 80
    ''' stays 80 and 80.456 is reformatted.
    ''' </summary>
    Private Function twoDecimal(ByVal fig As Decimal) As Decimal
        Dim a As Double
        a = fig
        If a - Int(a) > 0 Then
            twoDecimal = formatToCurrency(a)
        Else
            twoDecimal = a
        End If

    End Function
    ''' <summary>
    ''' Returns False, and leaves promotionMethod and subjectWisePromotionMethod untouched, when the
    ''' course has no setting row. A code that matches none of the three methods keeps its raw value
    ''' in promotionMethod.
    ''' </summary>
    Private Function setPromotionSetting() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT PromotionMethod FROM USACoursePromotionSetting WHERE CourseId=" & CourseId, conSchool)
        If dt.Rows.Count > 0 Then
            promotionMethod = dt.Rows(0).Item("PromotionMethod")
            If promotionMethod = Val(genumPromotionMethod.proMtOverAll) Then
                promotionMethod = "OverAll"
                subjectWisePromotionMethod = False
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                promotionMethod = "Internal+Terminal"
                subjectWisePromotionMethod = True
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                promotionMethod = "Internal/Terminal"
                subjectWisePromotionMethod = True
            End If

            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The calling form (frmRemarksEntry) by name: its public fields give the category, course,
    ''' division, term, assessment and student whose marks are shown.
    ''' </summary>
    Public WriteOnly Property FrmName As String
        Set(value As String)
            ' The caller must be open under this name. Its members are resolved late, at run time,
            ' so a missing form or field fails only when this setter runs.
            Dim frm As Object = Application.OpenForms(value)
            Catagory = frm.Catagory
            CourseId = frm.CourseId
            DivisionId = frm.DivisionId
            TermId = frm.TermId
            AdmnNo = frm.AdmnNo
            Ass_PeriodicID = frm.Ass_PeriodicID
            Term = frm.Term
            confirmCourse9Or10 = frm.confirmCourse9Or10
        End Set
    End Property

    ''' <summary>Fills the grid for the category; VALID tells the caller whether marks were found.</summary>
    Private Sub view()
        ' Resets the grid first, so a category that matches no case leaves an empty grid.
        InitGrid()
        Select Case Catagory
            Case "Assessment" : AssessmentDetails()
            Case "Periodic" : PeriodicDetails()
            Case "Term" : TermDetails()
            Case "Final"
                ' Fills the term list before FinalDetails builds the Final view.
                FillTermcbo()
                FinalDetails()
        End Select
    End Sub

    ''' <summary>The student's marks of the chosen assessment and term, one row per course subject.</summary>
    Private Sub AssessmentDetails()
        ' OleDb matches ? placeholders by position, so the three AddWithValue calls must stay in
        ' the order AdmissionNo, TrialId, TermId. The LEFT JOIN keeps marks that have no grade,
        ' with a null GradeName.
        Dim cmd As New OleDb.OleDbCommand("SELECT USATrialMarkEntry.CourseSubjectId, USACourseSubjectAssessment.ConsiderPromotion, USATrialMarkEntryDet.Attendance," &
            " USATrialMarkEntryDet.Mark, USACourseSubjectTrial.MaxMark, USAGradeMaster.GradeName" &
            " FROM ((USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)" &
            " INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId = USACourseSubjectAssessment.CourseSubjectAssessmentId)" &
            " ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId)" &
            " LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId" &
            " WHERE USATrialMarkEntryDet.AdmissionNo = ? AND USACourseSubjectTrial.TrialId = ? AND USATrialMarkEntry.TermId = ?", conSchool)
        ' CLng raises an exception if the caller passed a value that is not numeric.
        cmd.Parameters.AddWithValue("AdmissionNo", CLng(AdmnNo))
        cmd.Parameters.AddWithValue("TrialId", CLng(Ass_PeriodicID))
        cmd.Parameters.AddWithValue("TermId", CLng(TermId))
        dtStudentMarkDetails = New DataTable
        Call New OleDb.OleDbDataAdapter(cmd).Fill(dtStudentMarkDetails)
        If dtStudentMarkDetails.Rows.Count > 0 Then
            getSubjectsAss()
            FillGridAss()
            VALID = 1
        Else
            uMsgE("Mark Entry not generated")
            VALID = 0
        End If
    End Sub
    ''' <summary>
    ''' Any unmatched category keeps the designer title. Exceptions from loading the marks go to
    ''' errorTrap instead of closing the form.
    ''' </summary>
    Private Sub frmRemarksEntryMarkDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Catagory = "Assessment" Then
                Me.Text = "Assessment Mark Details"
            ElseIf Catagory = "Periodic" Then
                Me.Text = "Periodic Assessment Mark Details"
            ElseIf Catagory = "Term" Then
                Me.Text = "Term Mark Details"
            ElseIf Catagory = "Final" Then
                Me.Text = "Final Mark Details"
            End If
            Call showTitleIcon(Me)
            view()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            ' Acts only when the user is working in cboTerm, so the selection changes made while
            ' FillTermcbo fills the list do not run FinalDetails again.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" Then
                Call InitGrid()
                Call FinalDetails()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
