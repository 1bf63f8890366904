Imports System.Data.OleDb
Partial Public Class frmRankGeneration
    Inherits System.Windows.Forms.Form

    ' The three lookups btnGenerate_Click and getFailedStudents call.

    ''' <summary>
    ''' Admission numbers of the course's terminated students as a comma-separated list for the
    ''' Not In filters ("" when there are none).
    ''' </summary>
    Private Function getTerminatedStudent() As String
        ' OleDb binds parameters by position, not by name, so the "@CourseID" name is only a label
        ' and this value fills the single "?".
        Dim cmd As New OleDbCommand("SELECT AdmissionNo FROM Students WHERE TerminationStatus=True AND CourseID=?", conSchool)
        cmd.Parameters.AddWithValue("@CourseID", CLng(cboCourse.SelectedValue))
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter(cmd)
        da.Fill(dt)
        ' Joins the admission numbers without quotes, so the list can go straight into an In (...)
        ' clause; no rows gives "".
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("AdmissionNo"))))
    End Function

    ''' <summary>
    ''' Each student's term total (TermMark) over the promotion subjects, with its maximum,
    ''' percentage and grade, in the columns getTotalMarkForAssesment returns.
    ''' </summary>
    Private Function getTotalMarksForTerm(ByVal tranObj As OleDbTransaction) As DataTable
        Return getTotals("SELECT USACourseFinalOverAll.AdmissionNo, Sum(USACourseFinalTerm.TermMark) AS TotalMark, Sum(USACourseFinalTerm.TermMaxMark) AS MaxMark
                FROM USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId
                WHERE USACourseFinalTerm.TermId=? AND USACourseFinalOverAll.CourseSubjectId In (SELECT CourseSubjectId FROM USACourseSubjectAssessment WHERE ConsiderPromotion='Y') GROUP BY USACourseFinalOverAll.AdmissionNo", tranObj)
    End Function

    ''' <summary>The same for the periodic assessment totals (TotalMark) of the term.</summary>
    Private Function getTotalMarkForPeriodicAssessment(ByVal tranObj As OleDbTransaction) As DataTable
        Return getTotals("SELECT USAPeriodicAssessmentFinalMark.AdmissionNo, Sum(USAPeriodicAssessmentFinalMark.TotalMark) AS TotalMark, Sum(USAPeriodicAssessmentFinalMark.TotalMaxMark) AS MaxMark
                FROM USAPeriodicAssessmentFinal INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId
                WHERE USAPeriodicAssessmentFinal.TermId=? AND USAPeriodicAssessmentFinal.CourseSubjectId In (SELECT CourseSubjectId FROM USACourseSubjectAssessment WHERE ConsiderPromotion='Y') GROUP BY USAPeriodicAssessmentFinalMark.AdmissionNo", tranObj)
    End Function

    ''' <summary>
    ''' Wraps the given mark query in a LEFT JOIN on Students, so every student of the course and
    ''' its divisions is returned, even one with no marks.
    ''' </summary>
    Private Function getTotals(ByVal markQry As String, ByVal tranObj As OleDbTransaction) As DataTable
        ' "1=1" keeps the trailing "AND" of the WHERE clause valid when there is nothing to
        ' exclude.
        Dim avoidQry As String = If(AvoidAdmnNo = "", "1=1", "Students.AdmissionNo Not In (" & AvoidAdmnNo & ")")
        ' CboDivison.Tag is pasted into In (...), so it must hold a comma-separated list of
        ' division ids.
        Dim cmd As New OleDbCommand("SELECT Students.AdmissionNo, Students.Name, Students.CourseID, Students.DivisionID, B.TotalMark AS TotalMarks, B.MaxMark AS TotalMaxMark
                FROM Students LEFT JOIN (" & markQry & ") AS B ON Students.AdmissionNo = B.AdmissionNo
                WHERE Students.CourseID=? AND Students.DivisionID In (" & CboDivison.Tag & ") AND " & avoidQry, conSchool, tranObj)
        ' The TermId "?" inside markQry comes before the outer CourseID "?", so TermId must be
        ' added first; swapping these two lines would swap the values.
        cmd.Parameters.AddWithValue("@TermId", CLng(cboTerm.SelectedValue))
        cmd.Parameters.AddWithValue("@CourseID", CLng(cboCourse.SelectedValue))
        Dim dtMarks As New DataTable
        Dim da As New OleDbDataAdapter(cmd)
        da.Fill(dtMarks)
        ' These columns are added without a type, so they take the DataColumn default of String.
        dtMarks.Columns.Add("TotalPer")
        dtMarks.Columns.Add("TotalGrade")
        For Each dr As DataRow In dtMarks.Rows
            ' A student with no marks gets 0 rather than null, so the descending sort puts them
            ' last.
            If IsDBNull(dr("TotalMarks")) Then dr("TotalMarks") = 0
            ' A null or zero maximum leaves TotalPer and TotalGrade empty instead of dividing by
            ' zero. A total of 360 over 500 gives 72.
            If Not IsDBNull(dr("TotalMaxMark")) AndAlso dr("TotalMaxMark") > 0 Then
                dr("TotalPer") = (dr("TotalMarks") / dr("TotalMaxMark")) * 100
                dr("TotalGrade") = getGradeId(dr("TotalPer"))
            End If
        Next
        dtMarks.DefaultView.Sort = "TotalMarks DESC"
        ' ToTable copies the rows in the view's sort order, so the table returned is ordered from
        ' highest to lowest total.
        dtMarks = dtMarks.DefaultView.ToTable
        pgbRank.Value = 50
        Return dtMarks
    End Function
End Class
