Imports System.Data.OleDb

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the shared maxMark for the selected assessment, term and trial of the current course
    ''' subject, reading inside the given transaction. When the trial query finds no row, maxMark
    ''' keeps its earlier value.
    ''' </summary>
    Private Sub getMaxMark(ByVal tranObj As OleDbTransaction)

        Dim sSQL As String
        ' When the part combo's Tag equals gcnstPart1Id, the limit comes from the configured
        ' subject trial. Otherwise it comes from the grade master, and only when entryMethod is
        ' "M"; with any other entry method maxMark is not touched.
        If cboPart.Tag = gcnstPart1Id Then
            ' The three combo SelectedValue values and courseSubid are concatenated into the SQL
            ' as bare numbers. Each one must hold a value, or a comparison is left without a
            ' right-hand side and the query fails.
            sSQL = "Select MaxMark " & " FROM USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
        WHERE USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue & " AND USACourseSubjectAssessment.CourseSubjectId = " & courseSubid
            dt = getDataTable(sSQL, conSchool, tranObj)
            ' Only the first matching row is read, so if several trials match, the remaining rows
            ' are ignored.
            If dt.Rows.Count > 0 Then
                maxMark = dt.Rows(0).Item("MaxMark")
            End If
        Else
            'For other orgs the grade point should come from grade master.
            If entryMethod = "M" Then

                sSQL = "Select MAX(GradePoint)" & " FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId

                dt = getDataTable(sSQL, conSchool, tranObj)
                ' An aggregate query always returns exactly one row, so no row check is needed
                ' here. The value is DBNull when no grade of that GradeTypeId exists.
                maxMark = dt.Rows(0).Item(0)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Works the same way as getMaxMark but for one sub-subject. The joins go assessment to subject
    ''' trial to sub-subject trial, and the query is filtered by course subject, term, trial,
    ''' assessment and SubSubjectId.
    ''' </summary>
    Private Sub getSubSubjectMaxMark(ByVal tranObj As OleDbTransaction)

        Dim sSQL As String
        sSQL = "SELECT USACourseSubSubjectTrial.MaxScore
                    FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                    WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & SubSubjectId & "))"

        dt = getDataTable(sSQL, conSchool, tranObj)

        ' With no match, maxMark keeps whatever an earlier call set, such as the subject-level
        ' limit from getMaxMark.
        If dt.Rows.Count > 0 Then
            maxMark = dt.Rows(0).Item("MaxScore")
        End If

    End Sub


    ''' <summary>
    ''' Loads the tools configured for courseSubjectTrialId, with id, name and maximum mark, ordered
    ''' by ToolOrder. The rows go into the shared dtToolDet, and that same table is returned.
    ''' </summary>
    Private Function getToolDetails(ByVal transObj As OleDbTransaction) As DataTable
        Dim qryToolDetails As String = String.Empty


        qryToolDetails = "Select USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolId, USAToolMaster.ToolName,MaxMark" & _
                        " From USAToolMaster INNER Join USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId" & _
                        " Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & "))" & _
                        " Order By USACourseSubjectTrialTool.ToolOrder "

        ' When transObj is Nothing, the query runs outside any transaction.
        If transObj Is Nothing Then
            dtToolDet = getDataTable(qryToolDetails, conSchool, Nothing)
        Else
            dtToolDet = getDataTable(qryToolDetails, conSchool, transObj)
        End If

        Return dtToolDet

    End Function
    ''' <summary>
    ''' Runs the same tool query as getToolDetails, but the result goes into a local table, so
    ''' dtToolDet is left untouched. The result can optionally be narrowed to chosen
    ''' CourseSubjectTrialToolId values.
    ''' </summary>
    Private Function getTempToolDetails(ByVal transObj As OleDbTransaction, Optional ByVal TempCouSubTrTool As String = Nothing) As DataTable
        Dim qryToolDetails As String = String.Empty
        Dim TempDT As New DataTable

        ' In VB, Nothing compares equal to "", so leaving out the optional argument selects every
        ' tool of the trial.
        If TempCouSubTrTool = "" Then
            qryToolDetails = "Select USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolId, USAToolMaster.ToolName,MaxMark" & _
                        " From USAToolMaster INNER Join USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId" & _
                        " Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & "))" & _
                        " Order By USACourseSubjectTrialTool.ToolOrder "
        Else
            ' TempCouSubTrTool is inserted into IN(...) exactly as given, so it must be a
            ' comma-separated id list. For example, "12,15" produces IN(12,15).
            qryToolDetails = "Select USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolId, USAToolMaster.ToolName,MaxMark" & _
                        " From USAToolMaster INNER Join USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId" & _
                        " Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And USACourseSubjectTrialTool.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & "))" & _
                        " Order By USACourseSubjectTrialTool.ToolOrder "
        End If

        If transObj Is Nothing Then
            TempDT = getDataTable(qryToolDetails, conSchool, Nothing)
        Else
            TempDT = getDataTable(qryToolDetails, conSchool, transObj)
        End If

        Return TempDT

    End Function

    ''' <summary>
    ''' Loads the tools of the current sub-subject trial, ordered by ToolOrder with ToolName
    ''' breaking ties. Like getToolDetails, it overwrites and returns dtToolDet, so a call to either
    ''' method replaces the table the other one produced.
    ''' </summary>
    Private Function getSubSubjectToolDetails(ByVal transObj As OleDbTransaction) As DataTable
        Dim qryToolDetails As String = String.Empty

        qryToolDetails = "SELECT USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId, USACourseSubSubjectTrialTool.MaxMark, USAToolMaster.ToolName
                    FROM USAToolMaster INNER JOIN USACourseSubSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubSubjectTrialTool.ToolId
                    WHERE (((USACourseSubSubjectTrialTool.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & "))
                    ORDER BY USACourseSubSubjectTrialTool.ToolOrder, USAToolMaster.ToolName"

        If transObj Is Nothing Then
            dtToolDet = getDataTable(qryToolDetails, conSchool, Nothing)
        Else
            dtToolDet = getDataTable(qryToolDetails, conSchool, transObj)
        End If

        Return dtToolDet

    End Function

    ''' <summary>
    ''' For each row of dtDelImportStatus, sends five "Mark Entry Upload Cancel" requests through
    ''' toWeb. Each request carries EntryType 1 to 5, paired with the workbook suffixes Assessment,
    ''' Tool, Criteria, SubSubject and SubSubjectTool.
    ''' </summary>
    Private Sub DeleteImportedFiles()
        If dtDelImportStatus.Rows.Count > 0 Then
            For MarkFile As Integer = 0 To dtDelImportStatus.Rows.Count - 1
                ' The file name is Division_Subject_Term_Assessment_ followed by the suffix. For
                ' example, division 7A, subject Maths, term T1 and assessment FA1 give
                ' 7A_Maths_T1_FA1_Assessment.xlsx. The user's id, name and stored password come
                ' from the same row.
                Call toWeb("Mark Entry Upload Cancel", "&EntryType=1&UserId=" & dtDelImportStatus.Rows(MarkFile).Item("UserId") & "&UserName=" & dtDelImportStatus.Rows(MarkFile).Item("UserName") &
                           "&Password=" & dtDelImportStatus.Rows(MarkFile).Item("UserPswrd") & "&filename=" & dtDelImportStatus.Rows(MarkFile).Item("Division") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Subject") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Term") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Assessment") & "_" & "Assessment.xlsx&rand=55", "")
                Call toWeb("Mark Entry Upload Cancel", "&EntryType=2&UserId=" & dtDelImportStatus.Rows(MarkFile).Item("UserId") & "&UserName=" & dtDelImportStatus.Rows(MarkFile).Item("UserName") &
                           "&Password=" & dtDelImportStatus.Rows(MarkFile).Item("UserPswrd") & "&filename=" & dtDelImportStatus.Rows(MarkFile).Item("Division") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Subject") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Term") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Assessment") & "_" & "Tool.xlsx&rand=55", "")
                Call toWeb("Mark Entry Upload Cancel", "&EntryType=3&UserId=" & dtDelImportStatus.Rows(MarkFile).Item("UserId") & "&UserName=" & dtDelImportStatus.Rows(MarkFile).Item("UserName") &
                           "&Password=" & dtDelImportStatus.Rows(MarkFile).Item("UserPswrd") & "&filename=" & dtDelImportStatus.Rows(MarkFile).Item("Division") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Subject") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Term") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Assessment") & "_" & "Criteria.xlsx&rand=55", "")
                Call toWeb("Mark Entry Upload Cancel", "&EntryType=4&UserId=" & dtDelImportStatus.Rows(MarkFile).Item("UserId") & "&UserName=" & dtDelImportStatus.Rows(MarkFile).Item("UserName") &
                           "&Password=" & dtDelImportStatus.Rows(MarkFile).Item("UserPswrd") & "&filename=" & dtDelImportStatus.Rows(MarkFile).Item("Division") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Subject") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Term") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Assessment") & "_" & "SubSubject.xlsx&rand=55", "")
                Call toWeb("Mark Entry Upload Cancel", "&EntryType=5&UserId=" & dtDelImportStatus.Rows(MarkFile).Item("UserId") & "&UserName=" & dtDelImportStatus.Rows(MarkFile).Item("UserName") &
                           "&Password=" & dtDelImportStatus.Rows(MarkFile).Item("UserPswrd") & "&filename=" & dtDelImportStatus.Rows(MarkFile).Item("Division") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Subject") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Term") & "_" & dtDelImportStatus.Rows(MarkFile).Item("Assessment") & "_" & "SubSubjectTool.xlsx&rand=55", "")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Merges dtSubjectStatus into dtImportStatus. Any subject row with no import row of the same
    ''' user, division, subject, term and assessment is appended with its Status, so the result
    ''' lists imported and not-yet-imported entries together.
    ''' </summary>
    Private Sub CombineImportStatusAndSubjectStatus()
        If dtImportStatus.Rows.Count > 0 Then
            ' Sorting through DefaultView and ToTable replaces dtImportStatus with a new sorted
            ' table. Rows appended further down land at the end, outside that sort order.
            dtImportStatus.DefaultView.Sort = "UserName ASC, Division ASC"
            dtImportStatus = dtImportStatus.DefaultView.ToTable
        End If
        Dim dtCombinedTable As New DataTable
        If dtSubjectStatus.Rows.Count > 0 Then
            ' The copy is a separate table, so walking it is unaffected by the rows added to
            ' dtImportStatus.
            dtCombinedTable = dtSubjectStatus.Copy()
            For SubjectList As Integer = 0 To dtCombinedTable.Rows.Count - 1
                ' Reset for each subject row. It becomes 1 once any import row matches, and the
                ' inner loop still scans every remaining row after that.
                Dim recordPresence As Integer = 0
                For ImportList As Integer = 0 To dtImportStatus.Rows.Count - 1
                    ' When OptSubject is set, the import row's Subject is compared with OptSubject
                    ' instead of Subject, so an optional subject is matched and stored under its
                    ' own name.
                    If IsDBNull(dtCombinedTable.Rows(SubjectList).Item("OptSubject")) Then
                        If dtImportStatus.Rows(ImportList).Item("UserName") = dtCombinedTable.Rows(SubjectList).Item("UserName") And
                        dtImportStatus.Rows(ImportList).Item("Division") = dtCombinedTable.Rows(SubjectList).Item("Division") And
                        dtImportStatus.Rows(ImportList).Item("Subject") = dtCombinedTable.Rows(SubjectList).Item("Subject") And
                        dtImportStatus.Rows(ImportList).Item("Term") = dtCombinedTable.Rows(SubjectList).Item("Term") And
                        dtImportStatus.Rows(ImportList).Item("Assessment") = dtCombinedTable.Rows(SubjectList).Item("Assessment") Then
                            recordPresence = 1
                        End If
                    Else
                        If dtImportStatus.Rows(ImportList).Item("UserName") = dtCombinedTable.Rows(SubjectList).Item("UserName") And
                        dtImportStatus.Rows(ImportList).Item("Division") = dtCombinedTable.Rows(SubjectList).Item("Division") And
                        dtImportStatus.Rows(ImportList).Item("Subject") = dtCombinedTable.Rows(SubjectList).Item("OptSubject") And
                        dtImportStatus.Rows(ImportList).Item("Term") = dtCombinedTable.Rows(SubjectList).Item("Term") And
                        dtImportStatus.Rows(ImportList).Item("Assessment") = dtCombinedTable.Rows(SubjectList).Item("Assessment") Then
                            recordPresence = 1
                        End If
                    End If
                Next
                ' Each inner loop reads Rows.Count when it starts, so rows appended here are
                ' checked by later subject rows. Two identical subject rows therefore add only one
                ' import row.
                If recordPresence = 0 Then
                    If Not IsDBNull(dtCombinedTable.Rows(SubjectList).Item("OptSubject")) Then
                        ' Values are added by position, so the first six columns of dtImportStatus
                        ' must be UserName, Division, Subject, Term, Assessment and Status, in
                        ' that order.
                        dtImportStatus.Rows.Add(dtCombinedTable.Rows(SubjectList).Item("UserName"), dtCombinedTable.Rows(SubjectList).Item("Division"), dtCombinedTable.Rows(SubjectList).Item("OptSubject"), dtCombinedTable.Rows(SubjectList).Item("Term"), dtCombinedTable.Rows(SubjectList).Item("Assessment"), dtCombinedTable.Rows(SubjectList).Item("Status"))
                    Else
                        dtImportStatus.Rows.Add(dtCombinedTable.Rows(SubjectList).Item("UserName"), dtCombinedTable.Rows(SubjectList).Item("Division"), dtCombinedTable.Rows(SubjectList).Item("Subject"), dtCombinedTable.Rows(SubjectList).Item("Term"), dtCombinedTable.Rows(SubjectList).Item("Assessment"), dtCombinedTable.Rows(SubjectList).Item("Status"))
                    End If

                End If
            Next
        End If
    End Sub
End Class
