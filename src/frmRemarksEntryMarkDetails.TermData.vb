Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlConnection
Imports RALLEREL.mdlDatabase

Partial Public Class frmRemarksEntryMarkDetails
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Number of promotion-counted subjects for the current term, set by getSubjectsTerm. It equals
	''' the row count of dtSubjectsTerm.
	''' </summary>
	Dim PromotionalSubjectCountTerm As Integer
	''' <summary>
	''' Sums of MaxMark over the term's promotion-counted assessments. Rows with AssessmentType "I"
	''' go to internalTotal, all other rows go to terminalTotal, and termTotal is the sum of both.
	''' getInternalTerminalAssessments resets and refills them on each call.
	''' </summary>
	Dim internalTotal, terminalTotal, termTotal As Decimal
	Dim dtSubjectsTerm As DataTable
	Dim dtSubjectAdditionalTerm As DataTable
	Dim dtAssAdditionalTerm, dtAssTerm As DataTable
	Dim dtStudentOptionDetTerm As DataTable

	''' <summary>
	''' Loads this course's subjects for the current term in part gcnstPart1Id. dtSubjectsTerm gets
	''' the subjects with ConsiderPromotion 'Y' and dtSubjectAdditionalTerm gets those with 'N',
	''' both in SlOrder order. It reads the CourseId and TermId values at the moment of the call, so
	''' those must already be set.
	''' </summary>
	Private Sub getSubjectsTerm()
		StrQry = ""
		' The joins through trial, assessment and final-setting rows can repeat a subject once per
		' matching assessment. DISTINCT with GROUP BY over the selected columns reduces this to
		' one row per course subject.
		StrQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & CourseId & " AND PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId=" & TermId & " AND ConsiderPromotion='Y' " & " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,  USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & " ORDER BY USACourseSubject.SlOrder;"
		dtSubjectsTerm = getDataTable(StrQry, conSchool, Nothing)
		' The query already keeps only 'Y' rows, so this filter matches every row. The count is
		' the number of subjects returned, and it is zero when the term has none.
		Dim dr() As DataRow = dtSubjectsTerm.Select("ConsiderPromotion='Y'")
		PromotionalSubjectCountTerm = dr.Length


		' Same query with ConsiderPromotion='N'. These subjects are kept apart, and nothing here
		' counts them toward PromotionalSubjectCountTerm.
		StrQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & CourseId & " AND PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId=" & TermId & " AND ConsiderPromotion='N' " & " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,  USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & " ORDER BY USACourseSubject.SlOrder;"
		dtSubjectAdditionalTerm = getDataTable(StrQry, conSchool, Nothing)
	End Sub

	''' <summary>
	''' Loads the term's assessments for this course and derives the mark totals from the
	''' promotion-counted ones. The assessments with ConsiderPromotion 'N' are stored in
	''' dtAssAdditionalTerm, and nothing here adds them to any total.
	''' </summary>
	Private Sub getInternalTerminalAssessments()
		' The totals are cleared first so a second call does not add onto the previous term's
		' figures. If the query returns no rows, all three stay 0.
		internalTotal = 0
		terminalTotal = 0
		termTotal = 0
		' An assessment is kept only when it appears both in the subject's assessment list and in
		' the final-term assessment setup for TermId. DISTINCT covers the whole selected column
		' list, so one assessment with two different MaxMark values comes back as two rows, and
		' both are summed below.
		StrQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark ,USACourseSubjectAssessment.AssessmentOrder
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
                    And USACourseFinalTerm.TermId=" & TermId & "
                    ORDER BY USACourseSubjectAssessment.AssessmentOrder  "

		dtAssTerm = getDataTable(StrQry, conSchool, Nothing)
		If dtAssTerm.Rows.Count > 0 Then
			For i As Integer = 0 To dtAssTerm.Rows.Count - 1
				' Only the code "I" is treated as internal. Any other AssessmentType value counts
				' as terminal.
				If dtAssTerm.Rows(i)("AssessmentType") = "I" Then
					internalTotal += Val(dtAssTerm.Rows(i).Item("MaxMark"))
				Else
					terminalTotal += Val(dtAssTerm.Rows(i).Item("MaxMark"))
				End If
				' For example, rows of 20 (I), 30 (I) and 50 (T) give internalTotal 50,
				' terminalTotal 50 and termTotal 100.
				termTotal += Val(dtAssTerm.Rows(i).Item("MaxMark"))
			Next
		End If
		' Each total goes through getTwoDecimals once, after the loop. The per-row MaxMark values
		' are summed as Val returns them.
		internalTotal = getTwoDecimals(internalTotal)
		terminalTotal = getTwoDecimals(terminalTotal)
		termTotal = getTwoDecimals(termTotal)


		StrQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark ,USACourseSubjectAssessment.AssessmentOrder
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
                    And USACourseFinalTerm.TermId=" & TermId & "
                    ORDER BY USACourseSubjectAssessment.AssessmentOrder  "

		dtAssAdditionalTerm = getDataTable(StrQry, conSchool, Nothing)
	End Sub

	''' <summary>
	''' Loads the optional subjects chosen by the given students in any part of this course. The
	''' query has no term filter.
	''' </summary>
	Private Sub getStudOptionSubjectTerm()
		' AdmnNo is inserted directly inside IN (...), so it must already be one admission number
		' or a comma-separated list of them, written as valid SQL values and holding at least one
		' entry.
		StrQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                  WHERE  USACoursePart.CourseId= " & CourseId & " AND USAStudentOptions.AdmissionNo IN (" & AdmnNo & ")"
		dtStudentOptionDetTerm = getDataTable(StrQry, conSchool, Nothing)
	End Sub

End Class
