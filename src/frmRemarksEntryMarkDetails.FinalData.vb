Partial Public Class frmRemarksEntryMarkDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by getStudOptionSubject with one row per subject option that the listed admission
    ''' numbers hold in the current course.
    ''' </summary>
    Private dtStudentOptionDetails As DataTable
    ''' <summary>
    ''' Sum of MaxMark over term-1 assessments of type "E"; it always ends equal to
    ''' terminalTotalTerm1.
    ''' </summary>
    Private hfTotal As Decimal
    ''' <summary>
    ''' Sum of MaxMark over type "E" assessments in any term other than term 1; it always ends equal
    ''' to terminalTotalTerm2.
    ''' </summary>
    Private annualTotal As Decimal
    Private term1Total As Decimal
    Private term2Total As Decimal
    Private internalTotalTerm1 As Decimal
    Private internalTotalTerm2 As Decimal
    Private terminalTotalTerm1 As Decimal
    Private terminalTotalTerm2 As Decimal
    ''' <summary>
    ''' Promotion-counting assessments (ConsiderPromotion='Y') for the selected terms, ordered by
    ''' term and then by AssessmentOrder; all the totals above are derived from it.
    ''' </summary>
    Private dtAssessments As DataTable
    ''' <summary>
    ''' Assessments with ConsiderPromotion='N' for the same terms, ordered only by AssessmentOrder;
    ''' no totals are computed from them.
    ''' </summary>
    Private dtAssessmentsAdditional As DataTable
    ''' <summary>
    ''' Loads the promotion-counting assessments for the course and the selected terms and splits
    ''' their MaxMark into per-term, terminal ("E") and internal totals. Then it loads the
    ''' non-promotion assessments separately. For example, term-1 rows E=80 and internal=20 give
    ''' term1Total 100, hfTotal 80, terminalTotalTerm1 80, internalTotalTerm1 20, and add 100 to
    ''' termTotal.
    ''' </summary>
    Private Sub getInternalTerminalAssessmentsFinal()
        Dim a As Integer
        ' The totals are fields that the loop only adds to, so they are zeroed first; otherwise a
        ' second call would double them.
        hfTotal = 0
        annualTotal = 0
        term1Total = 0
        term2Total = 0
        internalTotalTerm1 = 0
        internalTotalTerm2 = 0
        terminalTotalTerm1 = 0
        terminalTotalTerm2 = 0
        termTotal = 0

        ' cboTerm.SelectedValue is placed inside IN (...), so it may hold one term id or a
        ' comma-separated list of ids.
        StrQry = " Select DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark,USACourseFinalTerm.TermId ,USACourseSubjectAssessment.AssessmentOrder
                    FROM ((((((USACourseFinalSetting 
                    INNER JOIN USACourseSubjectAssessment On USACourseFinalSetting.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId )
                    INNER JOIN USACourseSubject On USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId  )
                    INNER JOIN USACoursePart On USACourseSubject.CoursePartId=USACoursePart.CoursePartId   )
                    INNER JOIN USACourseFinalOverAll On USACourseSubject.CourseSubjectId=USACourseFinalOverAll.CourseSubjectId  )
                    INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId =USACourseFinalTerm.FinalId  )
                    INNER JOIN USACourseFinalAssessment On USACourseFinalTerm.FinalTermId =USACourseFinalAssessment.FinalTermId    )
                    INNER JOIN USAAssessmentMaster On (USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId) 
                    AND (USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)  
                    WHERE CourseId=" & CourseId & "  And ConsiderPromotion='Y'  
                    And USACourseFinalTerm.TermId in (" & cboTerm.SelectedValue & " )
                    ORDER BY USACourseFinalTerm.TermId,USACourseSubjectAssessment.AssessmentOrder  "
        dtAssessments = getDataTable(StrQry, conSchool, Nothing)
        ' With no matching rows, every total stays at zero.
        If dtAssessments.Rows.Count > 0 Then
            For a = 0 To dtAssessments.Rows.Count - 1
                ' Any TermId other than gcnstTerm1Id falls into the term-2 branch, so a third term
                ' would be added to the term-2 totals.
                If dtAssessments.Rows(a).Item("TermId") = gcnstTerm1Id Then
                    term1Total += Val(dtAssessments.Rows(a).Item("MaxMark")) 'Term1 Total

                    ' Only type "E" counts as terminal; every other type is added to the internal
                    ' total.
                    If dtAssessments.Rows(a).Item("AssessmentType") = "E" Then
                        hfTotal += Val(dtAssessments.Rows(a).Item("MaxMark"))
                        terminalTotalTerm1 += Val(dtAssessments.Rows(a).Item("MaxMark"))
                    Else
                        internalTotalTerm1 += Val(dtAssessments.Rows(a).Item("MaxMark"))
                    End If
                    ' termTotal collects MaxMark from both branches, so it equals term1Total +
                    ' term2Total before rounding.
                    termTotal += Val(dtAssessments.Rows(a).Item("MaxMark"))
                Else
                    term2Total += Val(dtAssessments.Rows(a).Item("MaxMark")) 'Term2 Total
                    If dtAssessments.Rows(a).Item("AssessmentType") = "E" Then
                        annualTotal += Val(dtAssessments.Rows(a).Item("MaxMark"))
                        terminalTotalTerm2 += Val(dtAssessments.Rows(a).Item("MaxMark"))
                    Else
                        internalTotalTerm2 += Val(dtAssessments.Rows(a).Item("MaxMark"))
                    End If
                    termTotal += Val(dtAssessments.Rows(a).Item("MaxMark"))
                End If
            Next
        End If
        ' Rounding is applied once, after all rows are summed, so per-row fractions are not
        ' rounded separately.
        internalTotalTerm1 = getTwoDecimals(internalTotalTerm1)
        internalTotalTerm2 = getTwoDecimals(internalTotalTerm2)
        terminalTotalTerm1 = getTwoDecimals(terminalTotalTerm1)
        terminalTotalTerm2 = getTwoDecimals(terminalTotalTerm2)
        termTotal = getTwoDecimals(termTotal)
        hfTotal = getTwoDecimals(hfTotal)
        annualTotal = getTwoDecimals(annualTotal)

        term1Total = getTwoDecimals(term1Total)
        term2Total = getTwoDecimals(term2Total)

        ' This query is the same as the first except that it uses ConsiderPromotion='N' and does
        ' not order by term.
        StrQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark ,USACourseFinalTerm.TermId ,USACourseSubjectAssessment.AssessmentOrder
                    FROM ((((((USACourseFinalSetting 
                    INNER JOIN USACourseSubjectAssessment On USACourseFinalSetting.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId )
                    INNER JOIN USACourseSubject On USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId  )
                    INNER JOIN USACoursePart On USACourseSubject.CoursePartId=USACoursePart.CoursePartId   )
                    INNER JOIN USACourseFinalOverAll On USACourseSubject.CourseSubjectId=USACourseFinalOverAll.CourseSubjectId  )
                    INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId =USACourseFinalTerm.FinalId  )
                    INNER JOIN USACourseFinalAssessment On USACourseFinalTerm.FinalTermId =USACourseFinalAssessment.FinalTermId    )
                    INNER JOIN USAAssessmentMaster On (USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId) 
                    AND (USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)  
                    WHERE CourseId=" & CourseId & "  And ConsiderPromotion='N'  
                    And USACourseFinalTerm.TermId in (" & cboTerm.SelectedValue & " )
                    ORDER BY USACourseSubjectAssessment.AssessmentOrder "
        dtAssessmentsAdditional = getDataTable(StrQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Loads each student's chosen subjects for the course. AdmnNo goes into an IN list, so it may
    ''' name several admission numbers at once.
    ''' </summary>
    Private Sub getStudOptionSubject()
        StrQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                  WHERE  USACoursePart.CourseId= " & CourseId & " AND USAStudentOptions.AdmissionNo IN (" & AdmnNo & ")"
        dtStudentOptionDetails = getDataTable(StrQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Loads the distinct assessment and subject pairs, with subject names and their
    ''' ConsiderPromotion flag, for the course, limited to part gcnstPart1Id and covering both flag
    ''' values.
    ''' </summary>
    Private Sub getSubjectsAndAssessments()
        dtSubjectaAndAssessments = New DataTable
        StrQry = " SELECT DISTINCT AssessmentId,USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId, SubjectName,ConsiderPromotion FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId) INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId) INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId WHERE CourseId=" & CourseId & " AND PartId=" & gcnstPart1Id & ""
        dtSubjectaAndAssessments = getDataTable(StrQry, conSchool, Nothing)
    End Sub
End Class
