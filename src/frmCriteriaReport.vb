' Lets a user narrow a course, division, part, subject, assessment, term, trial and tool through
' cascading combo boxes, then renders a criteria-level marks report for every student of the
' chosen division in a ReportViewer local report. Each combo's SelectedIndexChanged handler
' refills only the combos below it, in dependency order, because every fill method builds its SQL
' from the SelectedValue of the combos above it. In these combos -99999 marks a combo with nothing
' chosen, and -9999 marks a subject or tool choice that stands for every listed item. The View
' button runs isValidView and then viewReport, which turns the subject and tool choices into comma
' lists in the combos' Tag properties and nests Access-style SQL subqueries (IIf, IsNull, CStr)
' inside one outer query. viewReport binds the result to rdlcCriteria.rdlc with fourteen named
' parameters, and the chkAdmission state is saved after each successful report and read back by
' refreshForm.
Imports Microsoft.Reporting.WinForms

Public Class frmCriteriaReport
    Const cxCheckBox As Byte = 0
    Const cxTrailEnryId As Byte = 1
    Const cxClassNo As Byte = 2
    Const cxAdmissionNo As Byte = 3
    Const cxName As Byte = 4
    Const cxAdmissionNoPrimary As Byte = 5
    Const cxGuardianName As Byte = 6

    Dim smsOption As String
    Dim ShowHeaders As Boolean
    Dim Information3List As New List(Of String)
    Dim HeaderList As New List(Of String)
    ''' <summary>
    ''' refreshForm resets these public selection strings, setting StrAssessement to "NO" and the
    ''' rest to empty; StrAdmissionNo and StrGrade keep their "NO" defaults because refreshForm does
    ''' not touch them.
    ''' </summary>
    Public StrDivision As String = ""
    Public StrCourse As String = ""
    Public StrAssessement As String = ""
    Public StrPart As String = ""
    Public StrSubject As String = ""
    Public StrTerm As String = ""
    Public StrTrail As String = ""
    Public StrAdmissionNo As String = "NO"
    Public StrGrade As String = "NO"
    ''' <summary>
    ''' Holds the rows of the last report built by viewReport; each run replaces it with a new table
    ''' rather than adding to it.
    ''' </summary>
    Public dt As DataTable

    Dim hashTable As New Hashtable
    Dim dtCoursesubjectId As New DataTable
    ''' <summary>
    ''' Folder of the RDLC files, set in the Load handler after init has run; viewReport appends the
    ''' report file name to it.
    ''' </summary>
    Private reportPath As String
    ''' <summary>
    ''' Comma-separated id lists used in place of the combo selection when the subject or tool combo
    ''' holds -9998 (see getSubjectId and getToolId).
    ''' </summary>
    Dim customCourseId, customToolId As String
    ''' <summary>
    ''' Grade type of the selected course part, looked up in viewReport; it is -1 when that lookup
    ''' finds no USACoursePart row.
    ''' </summary>
    Private gradeTypeId As Integer
    ''' <summary>
    ''' Highest GradePoint of that grade type, sent to the report as strmxGrPoint. Because it is a
    ''' field, it keeps the value of the previous report when the selected part is neither
    ''' gcnstPart2Id nor gcnstPart3Id, since only that branch recomputes it.
    ''' </summary>
    Private maxGradePoint As Integer
#Region "Form Event"
    ''' <summary>
    ''' Runs once from the Load handler: sets the window icon, then performs the same reset that the
    ''' Refresh button performs.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub


    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Lists terms that have at least one trial under the chosen assessment and course, ordered by
    ''' TermOrder. The first branch also narrows the list to the chosen subject, and the -9999
    ''' all-subjects entry drops that subject filter. In every other case the combo is refilled from
    ''' a query that matches no rows.
    ''' </summary>
    Private Sub fillTerm()
        ' DataSource is released before Items.Clear because WinForms does not allow the Items
        ' collection of a data-bound ComboBox to be changed.
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()


        ' The subject must also differ from the -9999 all-subjects entry, which the ElseIf handles
        ' with its own query.
        If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " and USACoursePart.CourseId=" & cboCourse.SelectedValue & " and USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
        ElseIf cboSubject.SelectedValue = -9999 Then
            ' All subjects: the same joins without the CourseSubjectId filter, so terms of any
            ' subject of the course are listed; the selected part is not part of this filter.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
        Else
            ' No usable selection: WHERE 1=2 can never match, so the combo ends up with no data
            ' rows.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")

        End If
    End Sub

    ''' <summary>
    ''' Lists the parts linked to the chosen course through USACoursePart, ordered by PartOrder;
    ''' with no course chosen, the combo is refilled from a query that matches no rows.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()


        If cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseId=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder")

        Else
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE 1=2" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder")
        End If
    End Sub

    ''' <summary>
    ''' Lists the divisions of the chosen course by SlOrder. The extra Nothing test also requires
    ''' the course combo to have a value at all; otherwise the combo is refilled empty.
    ''' </summary>
    Private Sub fillDivision()
        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()

        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If
    End Sub

    ''' <summary>
    ''' Lists course subjects for the chosen course and part, ordered by USACourseSubject.SlOrder.
    ''' getSubjectId later reads each row's Id column to build its IN lists. Without both selections
    ''' the combo is refilled from a query that matches no rows.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()

        If cboPart.SelectedValue <> -99999 And cboCourse.SelectedValue <> -99999 Then

            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & cboPart.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder")
        Else
            ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub

    ''' <summary>
    ''' Stores in cboSubject.Tag the subject id text that viewReport and fillTool place into SQL IN
    ''' (...) clauses. For -9999 it joins the Id of every item from index 1 on, leaving out item 0;
    ''' for example, items 1 to 3 with Ids 4, 7 and 9 give "4,7,9". For -9998 it takes
    ''' customCourseId, and for any other value it takes the single selected id. When the combo has
    ''' no item past index 0, the Tag stays empty.
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            For i As Integer = 1 To cboSubject.Items.Count - 1
                Dim cboSubjRow As DataRowView
                ' The first id starts the list and later ids are prefixed with a comma, so the
                ' text never starts or ends with a separator.
                If i = 1 Then
                    cboSubjRow = CType(cboSubject.Items(i), DataRowView)
                    cboSubject.Tag = cboSubjRow("Id").ToString()
                Else
                    cboSubjRow = CType(cboSubject.Items(i), DataRowView)
                    cboSubject.Tag += "," + cboSubjRow("Id").ToString()
                End If
            Next
        ElseIf cboSubject.SelectedValue = -9998 Then
            cboSubject.Tag = customCourseId
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Uses the same scheme as getSubjectId for the tool combo. cboAssessmentToolc.Tag receives the
    ''' id list for the ToolId IN (...) filter of SQL4 in viewReport. That list is built from items
    ''' 1 onward for -9999, comes from customToolId for -9998, and is otherwise the one selected
    ''' tool id.
    ''' </summary>
    Private Sub getToolId()

        cboAssessmentToolc.Tag = ""
        If cboAssessmentToolc.SelectedValue = -9999 Then
            For i As Integer = 1 To cboAssessmentToolc.Items.Count - 1
                Dim cboSubjRow As DataRowView
                If i = 1 Then
                    cboSubjRow = CType(cboAssessmentToolc.Items(i), DataRowView)
                    cboAssessmentToolc.Tag = cboSubjRow("Id").ToString()
                Else
                    cboSubjRow = CType(cboAssessmentToolc.Items(i), DataRowView)
                    cboAssessmentToolc.Tag += "," + cboSubjRow("Id").ToString()
                End If
            Next
        ElseIf cboAssessmentToolc.SelectedValue = -9998 Then
            cboAssessmentToolc.Tag = customToolId
        Else
            cboAssessmentToolc.Tag = cboAssessmentToolc.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Lists assessments (AssessmentShort) set up for the chosen course and part. A single chosen
    ''' subject narrows the list and sorts it by AssessmentOrder. The -9999 all-subjects entry lists
    ''' them across every subject of the part with no sort column, and anything else leaves the
    ''' combo without data rows.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()


        If cboCourse.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubjectAssessment.AssessmentOrder")
        ElseIf cboSubject.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub

    ''' <summary>
    ''' Lists the trials held for the chosen course, part, assessment and term, either for the one
    ''' chosen subject or, when the subject combo holds -9999 and a part is chosen, across all
    ''' subjects of that part. DISTINCT on TrialId lists a trial shared by several subjects only
    ''' once.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()


        If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        ElseIf cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999 And cboSubject.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue & "  And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub

    Private Sub FillCriteriaTool()
        cboAssessmentToolc.DataSource = Nothing
        cboAssessmentToolc.Items.Clear()


        If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "ToolOrder")
        ElseIf cboSubject.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub

    ''' <summary>
    ''' Lists the tools for the chosen part, assessment, term and trial, either for the single
    ''' chosen subject or, with -9999, for the subject ids collected in cboSubject.Tag. Every
    ''' SelectedIndexChanged cascade ends with this call, so the tool list always reflects the
    ''' latest upstream choices.
    ''' </summary>
    Private Sub fillTool()
        cboAssessmentToolc.DataSource = Nothing
        cboAssessmentToolc.Items.Clear()
        ' This must run before the queries below, because the all-subjects branch places
        ' cboSubject.Tag into an IN clause.
        getSubjectId()
        If cboPart.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 Then

            ' The nested joins link each tool to its trial, assessment, subject and part, so the
            ' WHERE clause can filter on all five selections. DISTINCT lists a tool only once, and
            ' the list is sorted by ToolOrder.
            ucboFillBySort("DISTINCT USACourseSubjectTrialTool.ToolId", "USAToolMaster.ToolName", "USAToolMaster INNER Join (USACoursePart INNER Join (USACourseSubject INNER Join (USACourseSubjectAssessment INNER Join (USACourseSubjectTrial INNER Join USACourseSubjectTrialTool On USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId" & vbCrLf & _
            "            Where (((USACourseSubjectTrial.TermId) = " & cboTerm.SelectedValue & ") And ((USACourseSubjectAssessment.AssessmentId) =" & cboAssessment.SelectedValue & ") And  ((USACourseSubject.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USACoursePart.PartId) = " & cboPart.SelectedValue & ")) And ((USACourseSubjectTrial.TrialId) = " & cboTrial.SelectedValue & ")", cboAssessmentToolc, conSchool, True, False, False, False, False, "2", "Asc", "ToolOrder")
        ElseIf cboPart.SelectedValue <> -99999 And cboSubject.SelectedValue = -9999 And cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 Then

            ' Same query, with the subject test turned into IN (cboSubject.Tag) to cover every
            ' listed subject, and no sort column.
            ucboFillBySort("DISTINCT USACourseSubjectTrialTool.ToolId", "USAToolMaster.ToolName", "USAToolMaster INNER Join (USACoursePart INNER Join (USACourseSubject INNER Join (USACourseSubjectAssessment INNER Join (USACourseSubjectTrial INNER Join USACourseSubjectTrialTool On USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId" & vbCrLf & _
            "            Where (((USACourseSubjectTrial.TermId) = " & cboTerm.SelectedValue & ") And ((USACourseSubjectAssessment.AssessmentId) =" & cboAssessment.SelectedValue & ") And  ((USACourseSubject.CourseSubjectId) in ( " & cboSubject.Tag & " )) And ((USACoursePart.PartId) = " & cboPart.SelectedValue & ")) And ((USACourseSubjectTrial.TrialId) = " & cboTrial.SelectedValue & ")", cboAssessmentToolc, conSchool, True, False, False, False, False, "2", "Asc", "")
        Else
            ucboFillBySort("ToolId", "ToolName", "USAToolMaster WHERE 1=2", cboAssessmentToolc, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
        ' When the fill leaves exactly one entry, the combo is rebound to the query that matches
        ' no rows.
        If cboAssessmentToolc.Items.Count = 1 Then
            cboAssessmentToolc.DataSource = Nothing
            ucboFillBySort("ToolId", "ToolName", "USAToolMaster WHERE 1=2", cboAssessmentToolc, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub

    ''' <summary>
    ''' Puts every combo back to its starting state. cboCourse gets all rows of Courses, ordered by
    ''' CourseOrder. Each other combo is bound to a WHERE 1=2 query, so it holds no data rows until
    ''' the cascade refills it.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
        cboAssessment.DataSource = Nothing
        ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentName", "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "")
        cboSubject.DataSource = Nothing
        ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "")
        CboDivison.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        cboTrial.DataSource = Nothing
        ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "TrialName")
        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster  WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "USAPartMaster.PartOrder")
        cboAssessmentToolc.DataSource = Nothing
        ucboFillBySort("ToolId", "ToolName", "USAToolMaster WHERE 1=2", cboAssessmentToolc, conSchool, False, False, True, False, False, "2", "Asc", "")
    End Sub

    Private Function fillCourseSubject() As DataTable
        Dim strWhere As String = " 1 = 1"
        Dim strSubjectIds As String = ""
        If cboSubject.SelectedValue <> -9999 Then
            strWhere = strWhere + " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        Else
            For i As Integer = 1 To cboSubject.Items.Count - 1
                Dim cboSubjRow As DataRowView = CType(cboSubject.Items(i), DataRowView)
                If i <> cboSubject.Items.Count - 1 Then
                    strSubjectIds = strSubjectIds & cboSubjRow("Id") & ","
                Else
                    strSubjectIds = strSubjectIds & cboSubjRow("Id")
                End If
            Next
            strWhere = strWhere + " AND USACourseSubject.CourseSubjectId IN (" + strSubjectIds + ")"
        End If
        Return getDataTable("SELECT USACourseSubject.CourseSubjectId,USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectTrial.MaxMark" & vbCrLf & _
            "         FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACourseSubjectAssessment.CourseSubjectId = USACourseSubject.CourseSubjectId where " + strWhere + " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " Order by USACourseSubject.SlOrder,USASubjectMaster.SubjectName", conSchool)
    End Function

    ''' <summary>
    ''' Checks the combos in screen order and stops at the first one still holding -99999, focusing
    ''' it and showing a message that names it. It returns True only when course, division, part,
    ''' assessment, term, trial and tool all have a choice.
    ''' </summary>
    Private Function isValidView()

        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgI("Select Course")
            isValidView = False
        ElseIf CboDivison.SelectedValue = -99999 Then
            CboDivison.Select()
            uMsgI("Select Divison")
            isValidView = False
        ElseIf cboPart.SelectedValue = -99999 Then
            cboPart.Select()
            uMsgI("Select Part")
            isValidView = False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            cboAssessment.Select()
            uMsgI("Select Assessment Type")
            isValidView = False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgI("Select Term")
            isValidView = False
        ElseIf cboTrial.SelectedValue = -99999 Then
            cboTrial.Select()
            uMsgI("Select Assessment")
            isValidView = False
        ElseIf cboAssessmentToolc.SelectedValue = -99999 Then
            cboAssessmentToolc.Select()
            uMsgI("Select Tool")
            isValidView = False
        Else
            isValidView = True
        End If
    End Function

    ''' <summary>
    ''' Stores the chkAdmission state as 1 or 0 under SHOW-ADMNNO-FAREPORT for this form's name, the
    ''' key that refreshForm reads back. A failure is reported through errorTrap and does not reach
    ''' the caller.
    ''' </summary>
    Private Sub saveForm_Settings()
        Try
            If chkAdmission.Checked = True Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 1, conReg)
            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 0, conReg)
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the screen: initCombo empties the cascade, the public selection strings are cleared,
    ''' chkAdmission is restored from the saved setting, and the viewer is hidden so no report from
    ''' an earlier selection stays visible.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        StrAssessement = "NO"
        StrDivision = ""
        StrCourse = ""
        StrTerm = ""
        StrTrail = ""
        StrPart = ""
        StrSubject = ""

        ' Any stored value other than 1 leaves the box unchecked. Setting Checked here also raises
        ' chkAdmission_CheckedChanged, which hides the viewer again.
        If getFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", conReg) = 1 Then
            chkAdmission.Checked = True

        Else
            chkAdmission.Checked = False
        End If

        ' The viewer stays hidden until viewReport builds a report with rows.
        rvCriteriaRpt.Visible = False
    End Sub
    ''' <summary>
    ''' Builds one query out of nested subqueries and loads it into dt. If the query returns rows,
    ''' it works out the grading flags and binds dt and the report parameters to the viewer. Every
    ''' filter value is concatenated from the combos' SelectedValue and Tag, so the Tag lists must
    ''' be filled before the SQL strings are built.
    ''' </summary>
    Private Sub viewReport()
        Dim dsCrt As New ReportDataSource
        Dim SQL1, SQL2, SQL3, SQL4, SQL5, SQL6 As String
        Dim SQLCriteria, SQL7 As String
        Dim strMarkGrade As String = "NO"
        Dim strPercen As String = "NO"
        Dim IntExamRecID(50) As String
        Dim IntCondcutedMarks As New List(Of Double)
        Dim IntBelowSml As New List(Of Integer)
        Dim strShowAdmnNo As String = "NO"
        Dim StrNoShowAll As String = "NO"
        Dim strSql8 As String
        dtCoursesubjectId.Clear()
        hashTable.Clear()
        ShowHeaders = False
        ' These calls fill cboSubject.Tag and cboAssessmentToolc.Tag, which SQL3, SQL4, SQL6 and
        ' SQL7 read in their IN (...) filters.
        getSubjectId()
        getToolId()
        ' Text shown in place of a mark, percentage or grade for a student whose Attendance is
        ' "A"; it goes through strSQL before being placed in the SQL.
        Dim strParam = getParams("USA_ABSENT_CHARACTER", conReg)

        ' SQL1 gives one row per student per trial entry, with the trial mark, percentage and
        ' grade name. An absent student gets the absent text in all three columns, and a missing
        ' mark becomes an empty string. CStr turns the mark into text, matching the absent text of
        ' the other branch. The RIGHT JOIN keeps entries whose GradeId matches no grade.
        SQL1 = "SELECT USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, " & _
                        "USATrialMarkEntry.TermId, USATrialMarkEntryDet.TrialEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.GradeId AS TrialGradeId, USATrialMarkEntryDet.Attendance, " & vbCrLf & _
                        "IIf([Attendance]=""A""," & strSQL(strParam) & ", CStr(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)))As TrialMark," & _
                        "IIf([Attendance]=""A""," & strSQL(strParam) & ",[USATrialMarkEntryDet.MarkInPer]) As TrialPer, " & _
                        "IIf([Attendance]=""A""," & strSQL(strParam) & ",[USAGradeMaster.GradeName]) As TrialGradeName " & _
                        "FROM USATrialMarkEntry INNER JOIN (USAGradeMaster RIGHT JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId"


        ' SQL2 gives the tool-level marks of each trial entry detail, linked by TrialEntryDetId.
        ' It uses the same absent-text and empty-mark handling as SQL1, and it keeps tool rows
        ' whose GradeId matches no grade.
        SQL2 = "SELECT USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntryDet.TrialEntryDetId, USATrialMarkEntryDet.AdmissionNo, USAToolMarkEntryDet.ToolEntryDetId, " & _
                    "USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.GradeId AS ToolGradeId," & vbCrLf & _
                    "IIf([Attendance]=""A""," & strSQL(strParam) & ", CSTR(IIF (ISNULL(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark))) as ToolMark,IIf([Attendance]=""A""," & strSQL(strParam) & ",[USAToolMarkEntryDet.MarkInPer])" & _
                    " AS ToolPer, IIf([Attendance]=""A""," & strSQL(strParam) & ",[USAGradeMaster.GradeName]) AS ToolGradeName FROM USAGradeMaster RIGHT JOIN " & _
                            "(USATrialMarkEntryDet INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId)" & _
                            " ON USAGradeMaster.GradeId = USAToolMarkEntryDet.GradeId"

        ' SQLCriteria gives the criteria marks with their grade name, type and point. SQL7 joins
        ' to it on ToolEntryDetId and CourseSubjectToolCriteriaId, so those two columns must stay
        ' in the select list.
        SQLCriteria = "SELECT USAToolMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, " & _
                    "USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId, USACriteriaMarkEntryDet.Mark, USACriteriaMarkEntryDet.GradeId, " & _
                    "USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId, USAGradeMaster.GradePoint,USAToolMarkEntryDet.ToolEntryDetId, USAToolMarkEntryDet.TrialEntryDetId" & vbCrLf & _
                    "FROM USAToolMarkEntryDet INNER JOIN (USAGradeMaster RIGHT JOIN USACriteriaMarkEntryDet ON USAGradeMaster.GradeId = USACriteriaMarkEntryDet.GradeId)" & _
                    " ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId"

        ' SQL3 pairs each trial entry detail (SQL1) with its tool entries (SQL2) on
        ' TrialEntryDetId and adds course, part, trial and assessment ids through the course
        ' structure tables. It keeps only rows of the selected subjects, term, course, part, trial
        ' and assessment. The inner joins drop trial entries that have no tool entry.
        SQL3 = "SELECT strTrialDetails.AdmissionNo, strTrialDetails.CourseSubjectTrialId, strTrialDetails.TrialMark, " & _
            "strTrialDetails.TrialPer, strTrialDetails.TrialGradeId, strTrialDetails.Attendance, strTrialDetails.TrialGradeName, strTrialDetails.TrialEntryDetId," & _
            "strToolDetails.CourseSubjectTrialToolId, strToolDetails.ToolMark, strToolDetails.ToolGradeId, strToolDetails.ToolGradeName, strTrialDetails.CourseSubjectId, " & _
            "strTrialDetails.TermId, USACoursePart.CourseId, USACoursePart.PartId, strToolDetails.ToolEntryDetId, " & _
            "USACourseSubjectTrial.TrialId, USAAssessmentMaster.AssessmentId" & vbCrLf & _
            "FROM ((USACoursePart INNER JOIN (((" & SQL1 & ")  " & _
            "AS strTrialDetails INNER JOIN (" & SQL2 & ")  " & _
            "AS strToolDetails ON strTrialDetails.TrialEntryDetId = strToolDetails.TrialEntryDetId) INNER JOIN USACourseSubject ON " & _
            "strTrialDetails.CourseSubjectId = USACourseSubject.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectTrial ON strTrialDetails.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" & vbCrLf & _
            "WHERE (((strTrialDetails.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((strTrialDetails.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAAssessmentMaster.AssessmentId)=" & cboAssessment.SelectedValue & "))"

        ' SQL4 builds the expected grid: every student of the chosen course and division crossed
        ' with each selected subject's trial tools and their criteria, plus maximum marks and
        ' ordering columns. The LEFT JOIN to USACourseSubjectToolCriteria keeps a tool with no
        ' criteria as one row with null criteria columns. The RIGHT JOIN keeps rows whose ToolId
        ' has no USAToolMaster entry.
        SQL4 = " Select Students.AdmissionNo, Students.ClassNo, Students.Name, Students.AdmissionNoActual, USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectTrialTool.ToolId, USAToolMaster.ToolName, " & _
            "USACourseSubjectTrialTool.MaxMark As ToolMaxmark, USACourseSubjectToolCriteria.CriteriaId, USACourseSubjectToolCriteria.MaxMark As CriteriaMaxMark, " & _
            "USACourseSubjectTrial.MaxMark As TrialMaxmark, USACourseSubjectTrial.CourseSubjectTrialId,USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId,USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACoursePart.EntryMethod,USACourseSubject.SlOrder, USACourseSubjectTrialTool.ToolOrder, USACourseSubjectToolCriteria.CriteriaOrder" &
            vbCrLf & "From USAToolMaster RIGHT Join (USASubjectMaster INNER Join (((((Students INNER Join USACoursePart On Students.CourseID = USACoursePart.CourseId) INNER Join USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
            "INNER Join USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER Join USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
            "INNER Join (USACourseSubjectTrialTool LEFT Join USACourseSubjectToolCriteria On USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) " & _
            "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId" & _
            vbCrLf & "WHERE (((USACourseSubjectTrialTool.ToolId) in ( " & cboAssessmentToolc.Tag & " )) And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") And ((Students.DivisionID)=" & CboDivison.SelectedValue & ") And ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") And ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId) In (" & cboSubject.Tag & ")))"

        ' SQL5 adds the criteria name to SQL4 and groups by every selected column, which collapses
        ' duplicate rows. The outer queries apply their own ORDER BY.
        SQL5 = "Select USACriteriaMaster.CriteriaName, strAllstudexpCrt.AdmissionNo, strAllstudexpCrt.ClassNo, strAllstudexpCrt.Name, " & _
            "strAllstudexpCrt.AdmissionNoActual, strAllstudexpCrt.CourseSubjectId, strAllstudexpCrt.ToolId, strAllstudexpCrt.ToolName, " & _
            "strAllstudexpCrt.ToolMaxmark, strAllstudexpCrt.CriteriaId, strAllstudexpCrt.CriteriaMaxMark, " & _
            "strAllstudexpCrt.TrialMaxmark, strAllstudexpCrt.CourseSubjectTrialId,strAllstudexpCrt.CourseSubjectToolCriteriaId, " & _
            "strAllstudexpCrt.CourseSubjectTrialToolId, strAllstudexpCrt.SubjectName, strAllstudexpCrt.ShortName,strAllstudexpCrt.EntryMethod, " & _
            "strAllstudexpCrt.SlOrder, strAllstudexpCrt.ToolOrder, strAllstudexpCrt.CriteriaOrder" & _
            vbCrLf & "FROM (" & SQL4 & " )strAllstudexpCrt LEFT JOIN USACriteriaMaster ON strAllstudexpCrt.CriteriaId = USACriteriaMaster.CriteriaId " & _
            vbCrLf & "GROUP BY USACriteriaMaster.CriteriaName, strAllstudexpCrt.AdmissionNo, strAllstudexpCrt.ClassNo, strAllstudexpCrt.Name, " & _
            "strAllstudexpCrt.AdmissionNoActual, strAllstudexpCrt.CourseSubjectId, " & _
            "strAllstudexpCrt.ToolId, strAllstudexpCrt.ToolName, strAllstudexpCrt.ToolMaxmark, strAllstudexpCrt.CriteriaId, " & _
            "strAllstudexpCrt.CriteriaMaxMark, strAllstudexpCrt.TrialMaxmark, strAllstudexpCrt.CourseSubjectTrialId, " & _
            "strAllstudexpCrt.CourseSubjectToolCriteriaId, strAllstudexpCrt.CourseSubjectTrialToolId, " & _
            "strAllstudexpCrt.SubjectName, strAllstudexpCrt.ShortName,strAllstudexpCrt.EntryMethod , strAllstudexpCrt.SlOrder, strAllstudexpCrt.ToolOrder, strAllstudexpCrt.CriteriaOrder" & _
            " ORDER BY CriteriaName"

        ' SQL6 joins the marks (SQL3) to the expected grid (SQL5) on admission number, trial,
        ' subject and trial tool, so only students with a tool entry remain. Each remaining row is
        ' one criteria slot carrying the trial and tool marks. It repeats the selection filters of
        ' SQL3.
        SQL6 = "SELECT DISTINCT strAllstudCrt.AdmissionNo, strAllstudCrt.ClassNo, strAllstudCrt.Name, strAllstudCrt.AdmissionNoActual, " & _
            "strAllstudCrt.CourseSubjectId, strAllstudCrt.ToolId,  strAllstudCrt.ToolName, " & _
            "strAllstudCrt.ToolMaxmark, strAllstudCrt.CriteriaId, strAllstudCrt.CriteriaMaxMark, " & _
            "strAllstudCrt.TrialMaxmark, strAllstudCrt.CourseSubjectTrialId, strAllstudCrt.CourseSubjectToolCriteriaId, strAllstudCrt.CourseSubjectTrialToolId, " & _
            vbCrLf & "strAllstudCrt.SubjectName,strAllstudCrt.CriteriaName, strAllstudCrt.ShortName, strAllstudCrt.EntryMethod, strAllstudCrt.SlOrder," & _
            vbCrLf & "strAllstudCrt.ToolOrder, strAllstudCrt.CriteriaOrder, strTrialToolDetails.ToolMark,strTrialToolDetails.ToolGradeName, strTrialToolDetails.TermId, " & _
            vbCrLf & "strTrialToolDetails.CourseId, strTrialToolDetails.PartId, strTrialToolDetails.CourseSubjectId, " & _
            "strTrialToolDetails.TrialMark, strTrialToolDetails.TrialPer, strTrialToolDetails.TrialGradeId, strTrialToolDetails.TrialGradeName,strTrialToolDetails.TrialId, strTrialToolDetails.AssessmentId,strTrialToolDetails.ToolEntryDetId, strTrialToolDetails.TrialEntryDetId" & _
            vbCrLf & "FROM  (" & SQL3 & ")strTrialToolDetails INNER JOIN ( " & SQL5 & ")strAllstudCrt ON (strTrialToolDetails.AdmissionNo = strAllstudCrt.AdmissionNo) AND (strTrialToolDetails.CourseSubjectTrialId = strAllstudCrt.CourseSubjectTrialId) AND (strTrialToolDetails.CourseSubjectId = strAllstudCrt.CourseSubjectId) AND (strTrialToolDetails.CourseSubjectTrialToolId = strAllstudCrt.CourseSubjectTrialToolId)" & _
            vbCrLf & "WHERE (((strTrialToolDetails.TermId)=" & cboTerm.SelectedValue & ") AND ((strTrialToolDetails.CourseId)=" & cboCourse.SelectedValue & ") AND ((strTrialToolDetails.PartId)=" & cboPart.SelectedValue & ") AND ((strTrialToolDetails.CourseSubjectId) in (" & cboSubject.Tag & " ))  AND ((strTrialToolDetails.TrialId)=" & cboTrial.SelectedValue & ") AND ((strTrialToolDetails.AssessmentId)=" & cboAssessment.SelectedValue & "))"

        ' SQL7 adds the criteria mark, grade name, grade type and grade point to each SQL6 row.
        ' TrialGradeName is returned a second time as OverallGrade for the report.
        SQL7 = "SELECT DISTINCT strAllStudTrialTool.AdmissionNo, strAllStudTrialTool.ClassNo, " & _
            vbCrLf & "strAllStudTrialTool.Name, strAllStudTrialTool.AdmissionNoActual, strAllStudTrialTool.CriteriaName," & _
            vbCrLf & "strAllStudTrialTool.strAllstudCrt.CourseSubjectId, strAllStudTrialTool.ToolId, strAllStudTrialTool.ToolName,strAllStudTrialTool.ToolGradeName," & _
            vbCrLf & "strAllStudTrialTool.ToolMaxmark, strAllStudTrialTool.CriteriaId, strAllStudTrialTool.CriteriaMaxMark, " & _
            vbCrLf & "strAllStudTrialTool.CriteriaId, strAllStudTrialTool.CriteriaMaxMark, strAllStudTrialTool.TrialMaxmark, " & _
            vbCrLf & "strAllStudTrialTool.CourseSubjectTrialId, strAllStudTrialTool.CourseSubjectToolCriteriaId, " & _
            vbCrLf & "strAllStudTrialTool.CourseSubjectTrialToolId, strAllStudTrialTool.SubjectName, strAllStudTrialTool.ShortName, " & _
            vbCrLf & "strAllStudTrialTool.EntryMethod, strAllStudTrialTool.SlOrder, strAllStudTrialTool.ToolOrder, strAllStudTrialTool.ToolEntryDetId, strAllStudTrialTool.TrialEntryDetId," & _
            vbCrLf & "strAllStudTrialTool.CriteriaOrder, strAllStudTrialTool.ToolMark AS ToolMark , strAllStudTrialTool.TermId, " & _
            vbCrLf & "strAllStudTrialTool.CourseId, strAllStudTrialTool.PartId,strCriteriaDetails.Mark AS Mark , strCriteriaDetails.GradeId, " & _
            vbCrLf & "strCriteriaDetails.GradeName, strCriteriaDetails.GradeTypeId, strCriteriaDetails.GradePoint,strAllStudTrialTool.TrialMark AS TrialMark,strAllStudTrialTool.TrialPer AS TrialPer, strAllStudTrialTool.TrialGradeId,strAllStudTrialTool.TrialGradeName,strAllStudTrialTool.TrialGradeName AS OverallGrade,strAllStudTrialTool.TrialId, strAllStudTrialTool.AssessmentId"
        ' A LEFT JOIN, so a tool row with no criteria mark, or a tool that has no criteria at all,
        ' still appears with null Mark and grade columns.
        SQL7 = SQL7 & vbCrLf & "FROM  (" & SQL6 & ") strAllStudTrialTool LEFT JOIN  (" & SQLCriteria & ")strCriteriaDetails " &
            vbCrLf & "ON (strAllStudTrialTool.ToolEntryDetId = strCriteriaDetails.ToolEntryDetId) AND (strAllStudTrialTool.CourseSubjectToolCriteriaId = strCriteriaDetails.CourseSubjectToolCriteriaId)"
        ' Filters again on the selection and orders rows by class number and then name.
        SQL7 = SQL7 & vbCrLf & "WHERE (((strAllStudTrialTool.strAllstudCrt.CourseSubjectId)in (" & cboSubject.Tag & ")) AND ((strAllStudTrialTool.TermId)=" & cboTerm.SelectedValue & ") AND ((strAllStudTrialTool.CourseId)=" & cboCourse.SelectedValue & ") AND ((strAllStudTrialTool.PartId)=" & cboPart.SelectedValue & ")AND ((strAllStudTrialTool.TrialId)=" & cboTrial.SelectedValue & ") AND ((strAllStudTrialTool.AssessmentId)=" & cboAssessment.SelectedValue & "))  order by strAllStudTrialTool.ClassNo, strAllStudTrialTool.Name"

        ' strSql8 starts from the Students of the chosen course and division and LEFT JOINs SQL7
        ' on course and admission number, so a student without any mark still gets one row. Null
        ' criteria maximum marks, tool, criteria and trial marks and trial percentages become
        ' empty strings through CStr, so these columns arrive as text. Rows are ordered by ClassNo
        ' and then AdmissionNoActual.
        strSql8 = "Select Students.AdmissionNo, Students.Name, Students.AdmissionNoActual, Students.CourseID, Students.DivisionID, Students.ClassNo, " & vbCrLf & _
                        " strCriteriaMarkDetails.CriteriaName,strCriteriaMarkDetails.strAllstudCrt.CourseSubjectId, strCriteriaMarkDetails.ToolId, strAllStudTrialTool.ToolName,strAllStudTrialTool.ToolGradeName," & vbCrLf & _
                        "strCriteriaMarkDetails.ToolMaxmark, strCriteriaMarkDetails.CriteriaId, CStr(IIf(IsNull(strCriteriaMarkDetails.CriteriaMaxMark),"""",strCriteriaMarkDetails.CriteriaMaxMark)), " & vbCrLf & _
                        "strCriteriaMarkDetails.CriteriaId, strAllStudTrialTool.CriteriaMaxMark, strCriteriaMarkDetails.TrialMaxmark, " & vbCrLf & _
                        "strCriteriaMarkDetails.CourseSubjectTrialId, strCriteriaMarkDetails.CourseSubjectToolCriteriaId, " & vbCrLf & _
                        "strCriteriaMarkDetails.CourseSubjectTrialToolId, strCriteriaMarkDetails.SubjectName, strCriteriaMarkDetails.ShortName, " & vbCrLf & _
                        "strCriteriaMarkDetails.EntryMethod, strCriteriaMarkDetails.SlOrder, strCriteriaMarkDetails.ToolOrder, strCriteriaMarkDetails.ToolEntryDetId, strCriteriaMarkDetails.TrialEntryDetId," & vbCrLf & _
                "strCriteriaMarkDetails.CriteriaOrder, CStr(IIf(IsNull(strCriteriaMarkDetails.ToolMark),"""",strCriteriaMarkDetails.ToolMark)) AS ToolMark , strCriteriaMarkDetails.TermId, " & vbCrLf & _
                        "strCriteriaMarkDetails.CourseId, strCriteriaMarkDetails.PartId,CStr(IIf(IsNull(strCriteriaMarkDetails.Mark),"""",strCriteriaMarkDetails.Mark)) AS Mark , strCriteriaMarkDetails.GradeId, " & vbCrLf & _
                        "strCriteriaMarkDetails.GradeName, strCriteriaMarkDetails.GradeTypeId, strCriteriaMarkDetails.GradePoint,CStr(IIf(IsNull(strCriteriaMarkDetails.TrialMark),"""",strCriteriaMarkDetails.TrialMark)) AS TrialMark," & vbCrLf & _
                        "CStr(IIf(IsNull(strCriteriaMarkDetails.TrialPer),"""",strCriteriaMarkDetails.TrialPer)) AS TrialPer, " & vbCrLf & _
                "strCriteriaMarkDetails.TrialGradeId,strCriteriaMarkDetails.TrialGradeName,strCriteriaMarkDetails.TrialGradeName AS OverallGrade,strCriteriaMarkDetails.TrialId, strCriteriaMarkDetails.AssessmentId" & vbCrLf & _
        "From Students LEFT Join (" & SQL7 & " )strCriteriaMarkDetails On (Students.CourseID = strCriteriaMarkDetails.CourseId) And (Students.AdmissionNo = strCriteriaMarkDetails.AdmissionNo)" & vbCrLf & _
        "Where (((Students.CourseID) = " & cboCourse.SelectedValue & ") And ((Students.DivisionID) = " & CboDivison.SelectedValue & ")) order by Students.ClassNo,Students.AdmissionNoActual "

        ' When the result is empty, the viewer is left as it was and only a message is shown (see
        ' the Else branch).
        dt = getDataTable(strSql8, conSchool)

        If dt.Rows.Count > 0 Then

            ' GradeTypeId of the selected course part; it is needed only for the maximum grade
            ' point below.
            Dim SQLString8 As String = "SELECT GradeTypeId FROM USACoursePart WHERE PartId=" & cboPart.SelectedValue & " AND CourseID = " & cboCourse.SelectedValue
            Dim GradDtable As New DataTable
            gradeTypeId = -1
            GradDtable = getDataTable(SQLString8, conSchool)
            If GradDtable.Rows.Count > 0 Then
                ' Only the first matching row is read.
                gradeTypeId = GradDtable.Rows(0)("GradeTypeId")
            End If

            ' For the parts named by gcnstPart2Id and gcnstPart3Id, the report shows no
            ' percentage, and the mark/grade flag and maximum grade point are worked out. Any
            ' other part sets strPercen to YES and leaves strMarkGrade at NO.
            If cboPart.SelectedValue = gcnstPart2Id Or cboPart.SelectedValue = gcnstPart3Id Then
                strPercen = "NO"

                Dim dtEntyMethod As New DataTable
                ' Distinct EntryMethod values of the result with nulls filtered out. The nulls
                ' come from students whom the outer LEFT JOIN matched to no marks.
                dtEntyMethod = dt.DefaultView.ToTable(True, "EntryMethod")
                Dim dv As DataView = dtEntyMethod.DefaultView
                dv.RowFilter = "EntryMethod Is Not NULL"
                dtEntyMethod = dv.ToTable
                If dtEntyMethod.Rows.Count > 0 Then
                    ' Only the first non-null EntryMethod is consulted: "M" sets strMarkGrade to
                    ' YES and anything else sets NO. If every row has a null EntryMethod, the flag
                    ' keeps its initial NO.
                    If dtEntyMethod.Rows(0)("EntryMethod") = "M" Then
                        strMarkGrade = "YES"
                    Else
                        strMarkGrade = "NO"
                    End If
                End If

                Dim dtMaxGradePoint As New DataTable
                ' gradeTypeId is -1 here when the part lookup above found no row.
                dtMaxGradePoint = getDataTable("Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId, conSchool)
                If dtMaxGradePoint.Rows.Count > 0 Then
                    maxGradePoint = dtMaxGradePoint.Rows(0).Item(0)
                End If
            Else
                strPercen = "YES"
            End If

            ' The data source name must match the dataset name defined inside rdlcCriteria.rdlc,
            ' because the viewer binds them by name.
            dsCrt.Name = "dsCriteriaRpt"
            dsCrt.Value = dt

            ' Clearing first stops data sources from earlier runs from piling up on the same
            ' LocalReport.
            rvCriteriaRpt.LocalReport.DataSources.Clear()

            ' reportPath already ends with a separator, so the file name is appended directly.
            rvCriteriaRpt.LocalReport.ReportPath = reportPath & "rdlcCriteria.rdlc"

            rvCriteriaRpt.LocalReport.DataSources.Add(dsCrt)

            Dim varParam1 As String
            Dim varParam2 As String
            Dim varParam3 As String
            Dim varParam4 As String
            Dim varParam5 As String
            Dim varParam6 As String
            Dim IntAllTool As Integer

            ' The report captions come from the combos' displayed Text, not their ids.
            varParam1 = cboTrial.Text
            varParam2 = CboDivison.Text
            varParam3 = cboAssessment.Text
            varParam4 = cboTerm.Text
            ' With the -9999 all-tools entry, the tool caption is blank and IntToolAll is 1; with
            ' a single tool, its caption is passed and IntToolAll is 0.
            If cboAssessmentToolc.SelectedValue = -9999 Then
                varParam5 = ""
            Else
                varParam5 = cboAssessmentToolc.Text
            End If
            varParam6 = cboPart.Text
            If cboAssessmentToolc.SelectedValue = -9999 Then
                IntAllTool = 1
            Else
                IntAllTool = 0
            End If


            ' strAdmissionNo is YES when chkAdmission is ticked and keeps its initial NO
            ' otherwise.
            If chkAdmission.Checked = True Then
                strShowAdmnNo = "YES"
            End If

            ' strGrandTotal is YES only when a single tool is chosen.
            If cboAssessmentToolc.SelectedValue <> -9999 Then
                StrNoShowAll = "YES"
            End If

            ' The school name is the two global name parts joined by a space.
            Dim p1 As New ReportParameter("strSchool", gSchoolFirstName + " " + gSchoolSecondName)
            Dim p2 As New ReportParameter("strPlace", gSchoolPlace)
            Dim p3 As New ReportParameter("strDivision", varParam2)
            Dim p4 As New ReportParameter("strTrail", varParam1)
            Dim p5 As New ReportParameter("strTerm", varParam4)
            Dim p6 As New ReportParameter("strTool", varParam5)
            Dim p7 As New ReportParameter("strPart", varParam6)
            Dim p8 As New ReportParameter("strAssessement", varParam3)
            Dim p9 As New ReportParameter("strAdmissionNo", strShowAdmnNo)
            Dim p10 As New ReportParameter("IntToolAll", CStr(IntAllTool))
            Dim p11 As New ReportParameter("strMarkGrade", strMarkGrade)
            Dim p12 As New ReportParameter("strPercen", strPercen)
            Dim p14 As New ReportParameter("strGrandTotal", StrNoShowAll)
            Dim p15 As New ReportParameter("strmxGrPoint", CStr(maxGradePoint))

            ' SetParameters matches parameters by name, so the array order (p15 before p14) does
            ' not matter; no p13 is created.
            rvCriteriaRpt.LocalReport.SetParameters(New ReportParameter() {p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p15, p14})
            rvCriteriaRpt.RefreshReport()
            rvCriteriaRpt.Visible = True

            ' The checkbox setting is saved only after a report has been built, so an empty or
            ' failing run leaves the stored value unchanged.
            saveForm_Settings()
        Else
            uMsgE("No Data for Specified Condition")
        End If


    End Sub


#End Region
    ''' <summary>
    ''' Resets the form and then sets reportPath; this order is fine because only viewReport reads
    ''' reportPath. A failure in init is reported, and the handler still goes on to RefreshReport.
    ''' </summary>
    Private Sub frmCriteriaReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            init()
            ' Folder under the application's startup directory; viewReport appends
            ' rdlcCriteria.rdlc to it.
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
        rvCriteriaRpt.RefreshReport()
    End Sub
#Region "Combo Events"


    ''' <summary>
    ''' A course change refills every dependent combo in dependency order, each fill reading the
    ''' selections just set by the fills before it, and then hides the stale report. The
    ''' ActiveControl test lets only a change made while the user is on this combo start a cascade.
    ''' The fill methods rebind other combos while focus stays here, so those combos' handlers do
    ''' not start cascades of their own.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then


                ' The Nothing test skips the cascade when the combo has no selected value.
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                    fillDivision()
                    fillPart()
                    fillSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    fillTool()
                    rvCriteriaRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Division only filters SQL4 and strSql8, so no combo depends on it; a change just hides the
    ''' report.
    ''' </summary>
    Private Sub CboDivison_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivison.SelectedIndexChanged
        Try
            rvCriteriaRpt.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Refills subject, assessment, term, trial and tool in that order. Division is left alone
    ''' because it depends only on the course.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged

        Try
            If Not IsNothing(Me.ActiveControl) Then


                If Me.ActiveControl.Name = "cboPart" Then
                    fillSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    fillTool()
                    rvCriteriaRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The subject choice, including -9999, decides which query each of assessment, term, trial and
    ''' tool uses, so all four are refilled.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then


                If Me.ActiveControl.Name = "cboSubject" Then
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    fillTool()
                    rvCriteriaRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Assessment feeds the term, trial and tool queries, so those three are refilled in that
    ''' order.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then


                If Me.ActiveControl.Name = "cboAssessment" Then
                    fillTerm()
                    fillTrial()
                    fillTool()
                    rvCriteriaRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Term feeds the trial and tool queries, so only those two are refilled.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then


                If Me.ActiveControl.Name = "cboTerm" Then
                    fillTrial()
                    fillTool()
                    rvCriteriaRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the tool list depends on the trial.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then


                If Me.ActiveControl.Name = "cboTrial" Then
                    fillTool()
                    rvCriteriaRpt.Visible = False

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the admission-number option hides the report until View is pressed again. This
    ''' handler also runs when refreshForm sets the box from the saved setting.
    ''' </summary>
    Private Sub chkAdmission_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdmission.CheckedChanged
        Try
            rvCriteriaRpt.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Enter (key code 13) moves focus down the selection order: course, division, part, subject,
    ''' assessment, term, trial, tool, admission option, then the View button. The handlers below
    ''' repeat the same pattern.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = 13 Then
            CboDivison.Focus()
        End If
    End Sub

    Private Sub CboDivison_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = 13 Then
            cboPart.Focus()
        End If
    End Sub

    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = 13 Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = 13 Then
            cboAssessment.Focus()
        End If
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = 13 Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = 13 Then
            cboTrial.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = 13 Then
            cboAssessmentToolc.Focus()
        End If
    End Sub

    Private Sub cboAssessmentToolc_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessmentToolc.KeyDown
        If e.KeyValue = 13 Then
            chkAdmission.Focus()
        End If
    End Sub

    Private Sub chkAdmission_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAdmission.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the starting state, with a wait cursor shown while the course list and other combos
    ''' are reloaded.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub chkShowGrade_CheckedChanged(sender As Object, e As EventArgs)
        Try
            rvCriteriaRpt.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnCRClose_Click(sender As Object, e As EventArgs) Handles btnCRClose.Click
        Try
            Close()
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The tool is the last combo of the cascade, so a change only hides the report.
    ''' </summary>
    Private Sub cboAssessmentToolc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessmentToolc.SelectedIndexChanged
        Try
            rvCriteriaRpt.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the report only after isValidView confirms that every required combo has a choice.
    ''' Errors from the queries or the viewer are reported through errorTrap.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                viewReport()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub



End Class
