' Windows form that stores, for each course, term, subject and assessment type, which trials feed
' the termly conversion and which function combines them: average, best, sum, sum of best N or
' average of best N. The course, term, subject and assessment-type combos cascade, and each change
' rebinds the combos after it from joined course tables. The assessment-type change also reloads
' saved rows from USACourseFinalSetting and USACourseFinalSettingDet to re-tick trials and
' reselect the function. Subject can be one CourseSubjectId, every listed subject (-9999) or a
' custom pick (-9998) made in PnlCustom and kept in dsCustom. getSubjectId turns any of these into
' the comma id list in cboSubject.Tag that the queries splice in, so it must run before them. Save
' and delete each run in one OleDb transaction on conSchool, and isActionAvailable permissions
' gate both buttons.
Option Explicit On
Imports System.Data.OleDb
Imports RALLEREL.mdlDatabase
Imports RALLEREL.mdlConnection
Imports RALLEREL.mdlGeneral

Public Class frmFinalAssessmentSettings

    ''' <summary>
    ''' Header id used by save(): for each CourseSubjectAssessmentId it is taken from the matching
    ''' saved row or from getNewUnreservedId, and the detail loop that follows reads it so every
    ''' USACourseFinalSettingDet row points at that header.
    ''' </summary>
    Dim finalSettingId As Long = -1
    ''' <summary>
    ''' Receives a fresh id from getNewUnreservedId for each detail row that save() inserts, one per
    ''' ticked trial.
    ''' </summary>
    Dim finalSettingDetId As Long = -1
    ''' <summary>
    ''' Set in the assessment-type handler to the CourseSubjectAssessmentId of the saved row being
    ''' restored, then used to filter dtsavedTrials so only trials saved under that id are
    ''' re-ticked.
    ''' </summary>
    Dim courseSubAssessmentId As Long = -1

    Dim courseId As Long = -1
    Dim assessmentId As Long = -1
    Dim convertfunction As String

    ''' <summary>
    ''' Key passed to isActionAvailable for the save and delete permission checks, and used as the
    ''' title of the delete confirmation.
    ''' </summary>
    Private Const cnstFormCaption As String = "Termly Conversion Settings"
    ''' <summary>
    ''' Shared query text that getCourseSubjectAssessmentTypeId, getCourseSubjectAssessmentId and
    ''' delete each overwrite, so it holds nothing between calls.
    ''' </summary>
    Dim strQry As String
    ''' <summary>
    ''' Shared result table reassigned by the same methods; delete replaces it inside its loop, so
    ''' don't keep a reference to it across those calls.
    ''' </summary>
    Dim dt As DataTable = New DataTable
    ''' <summary>
    ''' Number of ticked entries in the custom list, written by customOKSave; customAdd joins that
    ''' many slots of strarray, and btnCustomOK_Click stores a custom pick only when it is above
    ''' zero.
    ''' </summary>
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    ''' <summary>
    ''' Comma-joined ids of the last custom pick built by customAdd; getSubjectId copies it into
    ''' cboSubject.Tag when the subject value is -9998. With strarray 4, 7, 9 and index 3 it becomes
    ''' "4,7,9".
    ''' </summary>
    Dim customCourseId As String
    ''' <summary>
    ''' Holds one table with the columns Name, Condition and Id, created by customok, with one row
    ''' per custom key; listCheck reads Id to restore ticks and contentDelete removes rows by Name.
    ''' </summary>
    Dim dsCustom As DataSet = New DataSet
    ''' <summary>
    ''' Declared with bounds 0 to 50, so it starts with 51 slots; customOKSave clears it and
    ''' enlarges it when the list has more items.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl As Integer
    Dim cntCont As Integer
    Dim membCnt As Integer
    Dim rowchecknum As Integer
    ''' <summary>
    ''' Ids of the stored custom pick, split from the Id column of dsCustom; listCheck re-ticks the
    ''' list items whose hidden id matches. Array.Clear blanks the entries but keeps the length.
    ''' </summary>
    Dim arrayId As Array
    ''' <summary>
    ''' Key of the custom pick being edited; the custom OK and Cancel handlers compare it with
    ''' clscustomarray.Subject before they store or drop rows.
    ''' </summary>
    Dim cmbString As String
    Dim cmbsubString As String
    ''' <summary>
    ''' Combo that opened the custom panel; the OK and Cancel handlers reset its value and return
    ''' focus to it. The shown code only ever sets it to cboSubject.
    ''' </summary>
    Dim ctrl As ComboBox
    Dim clscustomarray As clsCustomArray = New clsCustomArray


    Dim load As Integer
    ''' <summary>
    ''' Guard flag: while it is 1, chkCustomSelectAll_CheckedChanged does not tick or untick every
    ''' list item. This lets lstCustom_ItemCheck clear the select-all box without wiping the user's
    ''' own ticks.
    ''' </summary>
    Dim chkLod As Integer

    ''' <summary>
    ''' Saved header rows joined with their detail rows for the current course and term, so one
    ''' header repeats once per saved trial. It is reloaded on assessment-type change, on save, on
    ''' delete and when two or more trials are ticked.
    ''' </summary>
    Dim dtsavedTrials As New DataTable
    Dim drsavedTrials() As DataRow
    ''' <summary>
    ''' Lower bound for the best-count text boxes: isValidSave rejects any value at or below it.
    ''' </summary>
    Dim valuezero As Integer = 0
    Dim dtCSsavedAssessmentId As New DataTable
    ''' <summary>
    ''' Distinct TrialId values taken from dtsavedTrials, used to re-tick trials when saved settings
    ''' are shown.
    ''' </summary>
    Dim dtsavedFinalTrailId As New DataTable
    ''' <summary>
    ''' CourseSubjectAssessmentIds that match the selected course, term, assessment type, subject
    ''' list and ticked trials; save() writes one header per row.
    ''' </summary>
    Dim dtSubjectAssessment As New DataTable
    ''' <summary>
    ''' CourseSubjectAssessmentIds for the course, term, assessment type and subject list, without
    ''' the trial filter; the assessment-type handler uses it to find saved rows to show, and delete
    ''' uses it to find rows to remove.
    ''' </summary>
    Dim dtSubjectAssessmentType As New DataTable
    ''' <summary>
    ''' Ticked TrialIds split from chklistAssessments.Tag. Its Length is the trial count checked
    ''' against the best-count limits, and each entry becomes one detail row. Splitting an empty Tag
    ''' yields one empty element, so Length 1 can mean nothing ticked.
    ''' </summary>
    Dim arrayTrial As Array
    ''' <summary>
    ''' AssessmentType of the chosen assessment; when it is "E" the handlers untick every function
    ''' and disable the function group. When the lookup finds no row it keeps its previous value.
    ''' </summary>
    Dim assessmenttype As String = String.Empty


#Region "Initialisation"
    ''' <summary>
    ''' The order matters: customok creates the dsCustom table that refreshForm reaches through
    ''' contentDelete and Tables(0), so it must run before refreshForm; listLoad sets up the list
    ''' columns that listCheck fills later.
    ''' </summary>
    Private Sub init()
        initForm()
        customok()
        listLoad()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    Private Sub fillCourse()
        ' Clearing DataSource detaches the old binding before the helper binds courses sorted by
        ' CourseOrder.
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    ''' <summary>
    ''' Each WHERE 1=2 matches no table rows, so term, subject and assessment type are rebound with
    ''' no data rows until a course and term are chosen.
    ''' </summary>
    Private Sub initCombo()
        cboTerm.DataSource = Nothing
        ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        cboSubject.DataSource = Nothing
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        cboAssessmentType.DataSource = Nothing
        ucboFillBySort("AssessmentId", "AssessmentName", "USAAssessmentMaster WHERE 1=2 ", cboAssessmentType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        ' Course value -99999 gets the no-row query; any other value lists the distinct terms that
        ' have at least one trial in that course, reached through the inner joins from course part
        ' to subject to assessment to trial.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", " USATermMaster " &
                     "INNER JOIN ((((Courses INNER JOIN USACoursePart ON Courses.CourseId = " &
                     "USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                     "USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON " &
                     "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                     "INNER JOIN USACourseSubjectTrial ON " &
                     "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                     "ON USATermMaster.TermId = USACourseSubjectTrial.TermId" &
                                " WHERE Courses.CourseId =" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The combo value is USACourseSubject.CourseSubjectId, not SubjectId, so every later
    ''' comparison with CourseSubjectId, including the Tag id lists, uses the values bound here.
    ''' Only part gcnstPart1Id subjects with a trial in the selected term are listed.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        If cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "SubjectName",
                                "((USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId)" &
                                " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON" &
                                " USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON" &
                                " USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " & vbCrLf &
                                 "WHERE PartId=" & gcnstPart1Id & " AND CourseId=" & cboCourse.SelectedValue & " And TermId= " & cboTerm.SelectedValue,
                        cboSubject, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillInitAssessmentType()
        cboAssessmentType.DataSource = Nothing
        ucboFillBySort("USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort",
                            " ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId)" &
                             " INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" &
                             " INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment" &
                             " ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)" &
                             " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                             "USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId =" &
                             " USACourseSubjectAssessment.CourseSubjectId WHERE 1=2", cboAssessmentType,
                            conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

    ''' <summary>
    ''' getSubjectId runs first so that cboSubject.Tag matches the current subject choice before the
    ''' IN clause below reads it.
    ''' </summary>
    Private Sub fillAssessmentType()
        getSubjectId()
        cboAssessmentType.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort",
                             " ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId)" &
                             " INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" &
                             " INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment" &
                             " ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)" &
                             " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                             "USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId =" &
                             " USACourseSubjectAssessment.CourseSubjectId WHERE 1=2", cboAssessmentType,
                            conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)


        ElseIf cboSubject.SelectedValue = -9998 Or cboSubject.SelectedValue = -9999 Then

            ' For all or custom subjects, a Tag id list limits the assessment types to those
            ' CourseSubjectIds; otherwise the combo is bound with no rows.
            If cboSubject.Tag <> Nothing Then
                ucboFillBySort("DISTINCT USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort",
                                   " ((Courses" &
                                   " INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId)" &
                                   " INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" &
                                   " INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment" &
                                   " ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)" &
                                   " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =" &
                                   " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId =" &
                                   " USACourseSubjectAssessment.CourseSubjectId" &
                                   " WHERE USACoursePart.PartId = " & gcnstPart1Id & " And Courses.CourseId = " & cboCourse.SelectedValue &
                                   " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue &
                                   " And USACourseSubject.CourseSubjectId in (" & cboSubject.Tag & ")",
                                   cboAssessmentType,
                                    conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Else
                ucboFillBySort("USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort",
                             " ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId)" &
                             " INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" &
                             " INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment" &
                             " ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)" &
                             " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                             "USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId =" &
                             " USACourseSubjectAssessment.CourseSubjectId WHERE 1=2", cboAssessmentType,
                            conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            End If
        Else
            ' Single-subject case: the filter uses the selected CourseSubjectId directly, and
            ' DISTINCT collapses an assessment type that has several trials into one entry.
            ucboFillBySort("DISTINCT USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort",
                             " ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId)" &
                             " INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" &
                             " INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment" &
                             " ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)" &
                             " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                             "USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId =" &
                             " USACourseSubjectAssessment.CourseSubjectId WHERE USACoursePart.PartId = " & gcnstPart1Id & " And Courses.CourseId = " & cboCourse.SelectedValue & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & " And USACourseSubject.CourseSubjectId = " & cboSubject.SelectedValue, cboAssessmentType,
                            conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Binds the trial checklist for course, term, assessment type and the Tag subject list, so one
    ''' query serves single, all and custom subjects. When the assessment type is -99999 the list
    ''' stays unbound because DataSource was cleared first.
    ''' </summary>
    Private Sub fillAssessment()
        chklistAssessments.DataSource = Nothing
        getSubjectId()
        If cboAssessmentType.SelectedValue <> -99999 Then
            Dim DtChecklist As DataTable = getDataTable("SELECT DISTINCT USACourseSubjectTrial.TrialId,USATrialMaster.TrialName" &
                        " from (((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId)" &
                        " INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" &
                        " INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON" &
                        " USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON" &
                        " USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN" &
                        " (USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId =" &
                        " USACourseSubjectTrial.TrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId =" &
                        " USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
                        "WHERE USACoursePart.PartId = " & gcnstPart1Id & "  And Courses.CourseId = " & cboCourse.SelectedValue &
                        " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue &
                        " And USACourseSubjectAssessment.AssessmentId= " & cboAssessmentType.SelectedValue &
                        " And USACourseSubject.CourseSubjectId in ( " & cboSubject.Tag & ")", conSchool, Nothing)
            ' When no trials match, the list stays unbound, so isTrialNotChecked sees an empty
            ' list.
            If DtChecklist.Rows.Count > 0 Then
                chklistAssessments.DataSource = DtChecklist
                chklistAssessments.DisplayMember = "TrialName"
                chklistAssessments.ValueMember = "TrialId"
            Else
                chklistAssessments.DataSource = Nothing
            End If
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Clear empties rows but keeps any tables, and Tables.Add adds another one, so the code works
    ''' on Tables(0) throughout; init calls this once per load.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    'List view
    Private Sub listLoad()
        ' The Id column has width 0, so the CourseSubjectId in SubItems(1) is hidden but still
        ' read by listCheck and customOKSave; column 0 carries only the checkbox.
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub
    ''' <summary>
    ''' Rebuilds the custom list from the combo items from index 2 onward, putting each item's first
    ''' field (the id) in SubItems(1) and its second field (the name) in SubItems(2), then re-ticks
    ''' the ids stored under Name in dsCustom.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        ' Blanking old ids keeps a previous pick from re-ticking items when Name has no stored
        ' row.
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If

        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            For hv As Integer = 2 To cbo.Items.Count - 1
                Dim lstitem As ListViewItem = New ListViewItem()
                lstitem.SubItems.Add(cbo.Items(hv)(0))
                lstitem.SubItems.Add(cbo.Items(hv)(1))

                lstCustom.Items.Add(lstitem)
            Next
        Else
            For hv As Integer = 2 To cbo.Items.Count - 1
                Dim lstitem As ListViewItem = New ListViewItem()
                lstitem.SubItems.Add(cbo.Items(hv)(0))
                lstitem.SubItems.Add(cbo.Items(hv)(1))

                lstCustom.Items.Add(lstitem)
            Next
        End If
        ' When several rows carry this Name, the last one wins. An Id of "4,7" splits to "4" and
        ' "7", and the loop below ticks the items whose hidden id text equals either value.
        For rw As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(rw)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(rw)("Id"), ",")
            End If
        Next
        If Not IsNothing(arrayId) Then
            For k As Integer = 0 To arrayId.Length - 1
                For cntt As Integer = 0 To lstCustom.Items.Count - 1
                    ' Both sides are text, from Split and from the SubItem, so "04" would not
                    ' match "4".
                    If arrayId(k) = lstCustom.Items(cntt).SubItems(1).Text Then
                        lstCustom.Items(cntt).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Joins the first index entries of value into customCourseId, builds the Condition text Name
    ''' &amp; " IN(ids) ", and appends a row. With index 2 and value 12, 15 it stores Id "12,15".
    ''' With index 0 the loop is skipped and customCourseId keeps its previous text.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        Dim Cndt As String
        Dim assignt As DataRow
        Dim inset As Integer
        dsCustom.AcceptChanges()
        For gm As Integer = 0 To index - 1
            If gm = 0 Then
                customCourseId = value(gm)
            Else
                customCourseId = customCourseId & "," & value(gm)
            End If
        Next


        Cndt = Name & " IN(" & customCourseId & ") "

        ' Rows.Add appends at the end, so the old count is the new row's index.
        inset = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(inset)("Name") = Name
        dsCustom.Tables(0).Rows(inset)("Condition") = Cndt
        dsCustom.Tables(0).Rows(inset)("Id") = customCourseId
    End Sub
    ''' <summary>
    ''' Shows the custom panel just below the combo and disables the other inputs so only the panel
    ''' can be used; cboSubject is not in that list.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        PnlCustom.Visible = True
        uEnableControls(False, cboCourse, cboTerm, cboAssessmentType, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
        PnlCustom.Focus()

        ' The combo sits inside grpbxAssessment, so its coordinates are shifted by the group box
        ' offset. With cbo.Left 100 and group Left 10 the panel X is 110; with cbo.Top 40, Height
        ' 21 and group Top 20 its Y is 81.
        PnlCustom.Location = New Point(cbo.Left + grpbxAssessment.Left, (cbo.Top + cbo.Height) + grpbxAssessment.Top)
        PnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' Removes every dsCustom row stored under Name; the AcceptChanges at the end makes the
    ''' removals final, so Rows.Count in later loops no longer includes them.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)

        For dj As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(dj)("Name") = Name Then
                dsCustom.Tables(0).Rows(dj).Delete()
            End If
        Next
        dsCustom.AcceptChanges()

    End Sub
    ''' <summary>
    ''' Copies the ticked ids into strarray and their count into index. strarray is grown to a slot
    ''' for every list item. The Clear first zeroes the ids from the previous pick.
    ''' </summary>
    Private Sub customOKSave()

        Array.Clear(Me.strarray, 0, Me.strarray.Length)
        ' With 60 list items and 51 slots, ReDim makes 60 slots, 0 to 59, so every item can be
        ' stored when all are ticked.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For l As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(l).Checked = True Then
                strarray(index) = CInt(lstCustom.Items(l).SubItems(1).Text)
                index = index + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Full reset of the form: rebinds courses, drops the stored custom subject pick, empties the
    ''' dependent combos, clears the function choices and text boxes, and then reapplies the
    ''' permissions.
    ''' </summary>
    Private Sub refreshForm()
        fillCourse()
        uTxtClear(txtAvgBest, txtSumofBEst)
        chklistAssessments.DataSource = Nothing
        PnlCustom.Visible = False
        uEnableControls(True, cboCourse, cboTerm, cboAssessmentType, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
        ' This needs the dsCustom table that customok created, which is why init calls customok
        ' before refreshForm.
        contentDelete(clscustomarray.Subject)
        txtSumofBEst.ReadOnly = False
        rbtAvg.Checked = False
        rbtBest.Checked = False
        rbtSum.Checked = False
        rbtSumofBest.Checked = False
        rbtAvgofBest.Checked = False
        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        gbxConvertFunction.Enabled = False
        grpDirectSumOrNot.Visible = False
        lblAvgBest.Visible = False
        txtAvgBest.Enabled = False
        lblSumBest.Visible = False
        txtSumofBEst.Enabled = False

        cboCourse.Select()

        ' initCombo runs after the other resets so term, subject and assessment type end up with
        ' no data rows.
        initCombo()
        grpDirectSumOrNot.Visible = False
        ' Permissions are reapplied after uEnableControls(True, ...) has turned everything on;
        ' without these lines Save and Delete would stay enabled whatever isActionAvailable says.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        ' The link to the final assessment form is disabled whenever MainMenu.mainMenuflagFas is
        ' set.
        If MainMenu.mainMenuflagFas Then
            LnklblFinalAssessment.Enabled = False
        Else
            LnklblFinalAssessment.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Reset after a successful save that keeps course, term and subject so the user can set up
    ''' another assessment type. Setting SelectedValue in code does not run the assessment-type
    ''' handler's body, because the handler checks that cboAssessmentType is the active control.
    ''' </summary>
    Private Sub saveRefresh()
        cboAssessmentType.SelectedValue = -99999
        ' With the assessment type now -99999, fillAssessment only clears the trial list.
        fillAssessment()
        uTxtClear(txtAvgBest, txtSumofBEst)
        chklistAssessments.DataSource = Nothing
        txtSumofBEst.ReadOnly = False
        rbtAvg.Checked = False
        rbtBest.Checked = False
        rbtSum.Checked = False
        rbtSumofBest.Checked = False
        rbtAvgofBest.Checked = False
        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        gbxConvertFunction.Enabled = False
        grpDirectSumOrNot.Visible = False
        lblAvgBest.Visible = False
        txtAvgBest.Enabled = False
        lblSumBest.Visible = False
        txtSumofBEst.Enabled = False
        cboAssessmentType.Select()
    End Sub
    Private Sub addRefresh()
        cboAssessmentType.SelectedValue = -99999

        chklistAssessments.DataSource = Nothing
        uTxtClear(txtSumofBEst)
        cboAssessmentType.Focus()
        rbtAvg.Checked = False
        rbtBest.Checked = False
        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
    End Sub
#Region "Validations"
    ''' <summary>
    ''' Returns True when the list has items and none of them is ticked. With an empty list the loop
    ''' never runs and the default False comes back, so the caller reads it as "something ticked".
    ''' </summary>
    Private Function isTrialNotChecked() As Boolean
        Dim trialNotChecked As Boolean
        For x As Integer = 0 To chklistAssessments.Items.Count - 1
            If chklistAssessments.GetItemChecked(x) = True Then
                trialNotChecked = False
                Exit For
            Else
                trialNotChecked = True
            End If
        Next
        If trialNotChecked = True Then
            trialNotChecked = True
        Else
            trialNotChecked = False
        End If
        Return trialNotChecked
    End Function
    ''' <summary>
    ''' Runs its checks in order; the first failure shows a message, focuses the control concerned
    ''' and returns False. The Avg of Best and Sum of Best branches return before the
    ''' conversion-exists check, so that check only runs when neither of those functions is
    ''' selected.
    ''' </summary>
    Private Function isValidSave() As Boolean

        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf (cboTerm.SelectedValue = -99999) Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf (cboSubject.SelectedValue = -99999) Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf (cboAssessmentType.SelectedValue = -99999) Then
            uMsgE(" Select Assessment Type")
            cboAssessmentType.Focus()
            Return False

        ElseIf (isTrialNotChecked() = True) Then
            uMsgE(" Select Assessment ")
            chklistAssessments.Focus()
            Return False
        ElseIf rbtAvgofBest.Checked Then
            If String.IsNullOrWhiteSpace(txtAvgBest.Text) Then
                uMsgE(" Enter Avg of Best ")
                txtAvgBest.Focus()
                Return False
            ElseIf Val(txtAvgBest.Text) <= valuezero Then
                uMsgE(" Invalid Avg of Best ")
                txtAvgBest.Text = ""
                txtAvgBest.Focus()
                Return False
            Else
                If txtAvgBest.Text <> "0" Then
                    ' With 3 trials ticked, arrayTrial.Length is 3: "4" is rejected and the box
                    ' cleared, while "3" or "2" passes.
                    If arrayTrial.Length < Val(txtAvgBest.Text) Then
                        uMsgE("Avg of Best should be less than or equal to number of Assessments selected. ")
                        txtAvgBest.Text = ""
                        txtAvgBest.Focus()
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
        ElseIf rbtSumofBest.Checked Then
            If String.IsNullOrWhiteSpace(txtSumofBEst.Text) Then
                uMsgE(" Enter Sum of Best ")
                txtSumofBEst.Focus()
                Return False
            ElseIf Val(txtSumofBEst.Text) <= valuezero Then
                uMsgE(" Invalid Sum of Best ")
                txtSumofBEst.Text = ""
                txtSumofBEst.Focus()
                Return False
            Else
                If txtSumofBEst.Text <> "0" Then
                    ' Same limit as for Avg of Best, using the same arrayTrial count, which
                    ' btnSave_Click fills before this validation runs.
                    If arrayTrial.Length < Val(txtSumofBEst.Text) Then
                        uMsgE("Sum of Best should be less than or equal to number of Assessments selected. ")
                        txtSumofBEst.Text = ""
                        txtSumofBEst.Focus()
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
        ElseIf isExistFinalSettingsConversion() Then
            uMsgE("Can't change; Termly Conversion already done.")
            btnSave.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Delete needs saved rows, which btnDelete_Click reloads just before this check, plus a chosen
    ''' assessment type, and no existing conversion rows for the selection.
    ''' </summary>
    Private Function isValidDelete() As Boolean

        If dtsavedTrials.Rows.Count = 0 Then
            uMsgE(" No saved data to delete")
            cboAssessmentType.Focus()
            Return False
        ElseIf (cboAssessmentType.SelectedValue = -99999) Then
            uMsgE(" Select Assessment Type")
            cboAssessmentType.Focus()
            Return False
        ElseIf isExistFinalSettingsConversion() Then
            uMsgE("Can't change; Termly Conversion already done.")
            btnDelete.Focus()
            Return False
        Else
            Return True
        End If
    End Function
#End Region

    ''' <summary>
    ''' Builds cboSubject.Tag as the comma id list that the queries place inside IN (...). For -9999
    ''' it joins each row's Id column from combo item 2 onward, so ids 11, 12, 13 give "11,12,13".
    ''' For -9998 it copies customCourseId, and otherwise it uses the selected value.
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            For k As Integer = 2 To cboSubject.Items.Count - 1
                If k = 2 Then
                    Dim subjectresult As DataRowView = CType(cboSubject.Items(k), DataRowView)
                    cboSubject.Tag = subjectresult("Id").ToString()
                Else
                    Dim subjectresult As DataRowView = CType(cboSubject.Items(k), DataRowView)
                    cboSubject.Tag += "," & subjectresult("Id").ToString()
                End If
            Next
        ElseIf cboSubject.SelectedValue = -9998 Then
            cboSubject.Tag = customCourseId
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Builds chklistAssessments.Tag from the TrialId of each ticked item in list order: ticked
    ''' trials 5 and 8 give "5,8", and no ticks leave "".
    ''' </summary>
    Private Sub getTrialId()
        chklistAssessments.Tag = ""
        For k As Integer = 0 To chklistAssessments.CheckedItems.Count - 1
            If chklistAssessments.Tag = "" Then
                chklistAssessments.Tag = chklistAssessments.CheckedItems(k)("TrialId").ToString
            Else
                chklistAssessments.Tag += "," & chklistAssessments.CheckedItems(k)("TrialId").ToString
            End If
        Next

    End Sub

#Region "Fetch Record"

    ''' <summary>
    ''' Distinct CourseSubjectAssessmentIds for the course, assessment type, term and Tag subject
    ''' list, without a trial filter. When a selection is -99999 or the query finds no rows, the
    ''' function reaches its end without Return, so the result is Nothing.
    ''' </summary>
    Private Function getCourseSubjectAssessmentTypeId() As DataTable

        ' Refreshes cboSubject.Tag, which the IN clause below reads.
        getSubjectId()

        If (cboCourse.SelectedValue <> -99999 And
            cboTerm.SelectedValue <> -99999 And
            cboAssessmentType.SelectedValue <> -99999) Then

            strQry = "Select DISTINCT USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
                    "    FROM ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                    "INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                    "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
                    "     WHERE Courses.CourseId =" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessmentType.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
                      " And USACourseSubject.CourseSubjectId  in (" & cboSubject.Tag & ")"
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                Return dt
            End If
        End If
    End Function

    ''' <summary>
    ''' Like getCourseSubjectAssessmentTypeId but also limited to the ticked trials, so only
    ''' assessments that contain those trials get headers in save(). It returns an empty table when
    ''' term, assessment type or trial ticks are missing, and Nothing when the query finds no rows.
    ''' </summary>
    Private Function getCourseSubjectAssessmentId() As DataTable


        ' Both Tags must be rebuilt first because the query places both of them in IN lists.
        getSubjectId()
        getTrialId()
        dt = New DataTable
        If (cboTerm.SelectedValue <> -99999 And
            cboAssessmentType.SelectedValue <> -99999 And
            chklistAssessments.Tag <> Nothing) Then

            strQry = "Select DISTINCT USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
                    "    FROM ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                    "INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                    "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
                    "     WHERE Courses.CourseId =" & cboCourse.SelectedValue & "And USACourseSubjectAssessment.AssessmentId=" & cboAssessmentType.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
                    " And USACourseSubject.CourseSubjectId  in (" & cboSubject.Tag & ")  And USACourseSubjectTrial.TrialId in (" & chklistAssessments.Tag & ")"
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                Return dt
            End If
        Else
            Return dt
        End If
    End Function

    ''' <summary>
    ''' Reads every saved header joined with its detail rows for the course and term, one row per
    ''' detail. The aliased CourseSubjectAssessmentId and FinalSettingId columns give callers fixed
    ''' names to match on across the joined tables. Subject and assessment type are not filtered
    ''' here; callers match rows by CourseSubjectAssessmentId.
    ''' </summary>
    Private Function getSavedTrials() As DataTable
        Dim dt As DataTable = New DataTable

        dt = getDataTable("SELECT *,USACourseFinalSetting.CourseSubjectAssessmentId As CourseSubjectAssessmentId,USACourseFinalSetting.FinalSettingId 
                    As FinalSettingId
                    FROM Courses INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment 
                    INNER JOIN (USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = 
                    USACourseFinalSettingDet.FinalSettingId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = 
                    USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                    USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    ON Courses.CourseId = USACoursePart.CourseId
                    where TermId = " & cboTerm.SelectedValue & " And Courses.CourseID = " & cboCourse.SelectedValue, conSchool, Nothing)
        Return dt

    End Function

#Region "Final Settings Conversion Exists"

    ''' <summary>
    ''' Returns True when SELECT 1 finds a row joining USACourseFinalOverAll, USACourseFinalTerm and
    ''' USACourseFinalAssessment for the course, term, assessment type and subject. With no rows,
    ''' ExecuteScalar yields Nothing, which does not equal 1, so the result is False.
    ''' </summary>
    Private Function isExistFinalSettingsConversion() As Boolean
        Dim cmd As OleDbCommand = New OleDbCommand()
        Dim strQuery As String
        Dim strsub As String
        getSubjectId()
        ' A single subject is compared with =, while the all and custom choices use the Tag list;
        ' a subject of -99999 also goes through the = branch.
        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            strsub = " And USACourseFinalOverAll.CourseSubjectId = " & cboSubject.SelectedValue
        Else
            strsub = " And USACourseFinalOverAll.CourseSubjectId In ( " & cboSubject.Tag & ")"
        End If
        strQuery = "SELECT 1
FROM Courses INNER JOIN ((USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON Courses.CourseId = USACoursePart.CourseId
                  Where Courses.CourseID = " & cboCourse.SelectedValue & " And TermId = " & cboTerm.SelectedValue & " And USACourseFinalAssessment.AssessmentId =  " & cboAssessmentType.SelectedValue & strsub
        cmd = New OleDbCommand(strQuery, conSchool)
        If cmd.ExecuteScalar = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#End Region

#Region "Save"
    ''' <summary>
    ''' Runs inside the caller's transaction; any exception propagates so btnSave_Click can roll
    ''' back. It writes one header per row of dtSubjectAssessment, then rewrites that header's
    ''' detail rows from arrayTrial. It needs dtSubjectAssessment, dtsavedTrials and arrayTrial,
    ''' which btnSave_Click loads beforehand.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        Dim htblSave As Hashtable = New Hashtable
        Dim SavedTrialId As String = String.Empty
        Dim savedAssessmentId As String = String.Empty
        Dim dtsubAssId As DataTable = New DataTable
        Dim dtsavedTrial As DataTable = New DataTable
        Dim drsavedTrial As DataRow()
        For k As Integer = 0 To dtSubjectAssessment.Rows.Count - 1
            ' A new Hashtable for each header, because Add throws on a duplicate key and every
            ' pass adds the same keys.
            htblSave = New Hashtable
            htblSave.Add("CourseSubjectAssessmentId", dtSubjectAssessment.Rows(k)("CourseSubjectAssessmentId"))
            htblSave.Add("TermId", cboTerm.SelectedValue)

            ' AvgBestSum stores "A", "B" or "S" for average, best or sum. For average and sum,
            ' rdbSumAfterConvertMaxScore gives IsDirectSum "N" and the other choice "Y". Best
            ' always gives "N". Average of best and sum of best fall to the Else branch:
            ' AvgBestSum is NULL and IsDirectSum is "N".
            If rbtAvg.Checked Then
                htblSave.Add("AvgBestSum", strSQL("A"))
                If (rdbSumAfterConvertMaxScore.Checked = True) Then
                    htblSave.Add("IsDirectSum", strSQL("N"))
                Else
                    htblSave.Add("IsDirectSum", strSQL("Y"))
                End If
            ElseIf rbtBest.Checked Then
                htblSave.Add("AvgBestSum", strSQL("B"))
                htblSave.Add("IsDirectSum", strSQL("N"))

            ElseIf rbtSum.Checked Then
                htblSave.Add("AvgBestSum", strSQL("S"))
                If (rdbSumAfterConvertMaxScore.Checked = True) Then
                    htblSave.Add("IsDirectSum", strSQL("N"))
                Else
                    htblSave.Add("IsDirectSum", strSQL("Y"))
                End If
            Else
                ' The bare text "NULL" is passed here, while the letter codes go through strSQL.
                htblSave.Add("AvgBestSum", "NULL")
                htblSave.Add("IsDirectSum", strSQL("N"))

            End If
            ' For average of best with text "3", AvgBestCount becomes 3 and SumBestCount NULL; sum
            ' of best is the mirror case.
            If rbtAvgofBest.Checked Then
                If txtAvgBest.Text = "" Then
                    htblSave.Add("AvgBestCount", "NULL")
                Else
                    htblSave.Add("AvgBestCount", Val(txtAvgBest.Text))
                End If
            Else
                htblSave.Add("AvgBestCount", "NULL")
            End If
            If rbtSumofBest.Checked Then
                If txtSumofBEst.Text = "" Then
                    htblSave.Add("SumBestCount", "NULL")
                Else
                    htblSave.Add("SumBestCount", Val(txtSumofBEst.Text))
                End If
            Else
                htblSave.Add("SumBestCount", "NULL")
            End If
            ' dtsavedTrials has one row per saved trial, so several rows can share a header; the
            ' first row supplies the FinalSettingId to reuse.
            drsavedTrial = dtsavedTrials.Select("CourseSubjectAssessmentId=  " & dtSubjectAssessment.Rows(k)("CourseSubjectAssessmentId"))
            If drsavedTrial.Count > 0 Then 'For combination of course subject assessmentId, termId and assessTypeId
                finalSettingId = drsavedTrial(0)("FinalSettingId")
                ' Deleting the old details before the insert loop leaves exactly the current
                ' ticks. With trials 5, 6 and 8 saved and 5 and 8 now ticked, only 5 and 8 remain.
                deleteRecords("USACourseFinalSettingDet", "FinalSettingId=" & drsavedTrial(0)("FinalSettingId"), conSchool, tranObj)
                saveRecords("USACourseFinalSetting", htblSave, "FinalSettingId=" & finalSettingId, conSchool, tranObj)
            Else

                ' Only a new header gets FinalSettingId in the Hashtable; the update above finds
                ' its row through the where clause instead.
                finalSettingId = getNewUnreservedId("FinalSettingId", "USACourseFinalSetting", conSchool, tranObj)
                htblSave.Add("FinalSettingId", finalSettingId)
                saveRecords("USACourseFinalSetting", htblSave, "", conSchool, tranObj)
            End If

            ' Every header written in this save gets the same set of ticked trials; the entries
            ' are the strings produced by Split.
            For k1 As Integer = 0 To arrayTrial.Length - 1
                htblSave = New Hashtable
                htblSave.Add("FinalSettingId", finalSettingId)
                htblSave.Add("TrialId", arrayTrial(k1))
                finalSettingDetId = getNewUnreservedId("FinalSettingDetId", "USACourseFinalSettingDet", conSchool, tranObj)
                htblSave.Add("FinalSettingDetId", finalSettingDetId)
                saveRecords("USACourseFinalSettingDet", htblSave, "", conSchool, tranObj)

            Next
        Next

    End Sub



#End Region


    ''' <summary>
    ''' For each CourseSubjectAssessmentId of the selection that has saved rows, deletes that
    ''' header's detail rows one by one and then the header itself, all in the caller's transaction.
    ''' The local finalSettingId hides the field of the same name.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        Dim strId As String = ""
        Dim strCourseSubjectAssmntTypeIdCollection As String = ""
        Dim finalSettingId As Long = -1
        Dim savedAssessmentId As Long = -1
        If (cboAssessmentType.SelectedValue <> -99999 AndAlso dtsavedTrials.Rows.Count > 0) Then

            For rw As Integer = 0 To dtSubjectAssessmentType.Rows.Count - 1

                For rws As Integer = 0 To dtsavedTrials.Rows.Count - 1
                    ' dtsavedTrials repeats a header once per detail row, so the same header can
                    ' match more than once.
                    If dtSubjectAssessmentType.Rows(rw)("CourseSubjectAssessmentId") = dtsavedTrials.Rows(rws)("CourseSubjectAssessmentId") Then
                        strQry = "select * from USACourseFinalSettingDet where FinalSettingId = " & dtsavedTrials(rws)("FinalSettingId")
                        dt = New DataTable
                        dt = getDataTable(strQry, conSchool, tranObj)
                        For d As Integer = 0 To dt.Rows.Count - 1
                            deleteRecords("USACourseFinalSettingDet", "FinalSettingDetId=" & dt(d)("FinalSettingDetId"), conSchool, tranObj)
                        Next
                        deleteRecords("USACourseFinalSetting", "FinalSettingId=" & dtsavedTrials(rws)("FinalSettingId"), conSchool, tranObj)
                    End If
                Next
            Next
        End If
    End Sub


    ''' <summary>
    ''' Errors during loading reset the cursor and are reported through errorTrap instead of
    ''' escaping the Load event.
    ''' </summary>
    Private Sub frmFinalAssessmentSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            If MainMenu.mainMenuflagFas Then
                LnklblFinalAssessment.Enabled = False
            Else
                LnklblFinalAssessment.Enabled = True
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub


    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' The handler acts only when the user is on this combo, so changes made in code, such
            ' as rebinding or SelectedValue assignments, don't start the cascade.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboCourse" Then
                If (cboCourse.SelectedValue <> Nothing) Then
                    ' Enabling everything and then reapplying the permissions, in this order,
                    ' keeps Save and Delete tied to isActionAvailable.
                    uEnableControls(True, cboCourse, cboTerm, cboAssessmentType, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
                    btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    ' A new course rebinds the terms and empties subject and assessment type with
                    ' the no-row query, then clears trials and functions so nothing from the
                    ' previous course stays selected.
                    fillTerm()
                    cboSubject.DataSource = Nothing
                    ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                    cboAssessmentType.DataSource = Nothing
                    ucboFillBySort("AssessmentId", "AssessmentName", "USAAssessmentMaster WHERE 1=2 ", cboAssessmentType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                    uTxtClear(txtSumofBEst, txtAvgBest)
                    chklistAssessments.DataSource = Nothing
                    rbtAvg.Checked = False
                    rbtBest.Checked = False
                    rbtSum.Checked = False
                    rbtSumofBest.Checked = False
                    rbtAvgofBest.Checked = False
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    gbxConvertFunction.Enabled = False
                    grpDirectSumOrNot.Visible = False
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" Then
                If cboTerm.SelectedValue <> Nothing Then
                    uEnableControls(True, cboCourse, cboTerm, cboAssessmentType, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
                    btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    ' fillSubject must come first: fillAssessmentType calls getSubjectId, which
                    ' reads the newly bound subject combo.
                    fillSubject()
                    fillAssessmentType()
                    uTxtClear(txtSumofBEst, txtAvgBest)
                    chklistAssessments.DataSource = Nothing
                    rbtAvg.Checked = False
                    rbtBest.Checked = False
                    rbtSum.Checked = False
                    rbtSumofBest.Checked = False
                    rbtAvgofBest.Checked = False
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    gbxConvertFunction.Enabled = False
                    grpDirectSumOrNot.Visible = False
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' Refills assessment types and trials for the new subject. Value -9998 opens the custom panel
    ''' with the stored pick re-ticked; any other value hides the panel and drops the stored custom
    ''' pick.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSubject" Then
                If cboSubject.SelectedValue <> Nothing Then

                    fillAssessmentType()
                    fillAssessment()
                    ' The select-all box is unticked for a concrete subject and for -9999, but
                    ' left alone for -9998 and -99999.
                    If cboSubject.SelectedValue <> -9998 AndAlso cboSubject.SelectedValue <> -99999 Then
                        chkCustomSelectAll.Checked = False
                    End If
                    ctrl = cboSubject
                    If cboSubject.SelectedValue = -9998 Then
                        For i As Integer = 0 To chklistAssessments.Items.Count - 1 'To ensure resetting of all the selected checks
                            chklistAssessments.SetItemChecked(i, False)
                        Next

                        getSubjectId()
                        ' listCheck fills the panel from the subject combo's items and re-ticks
                        ' the ids stored under the Subject key of clscustomarray.
                        listCheck(clscustomarray.Subject, cboSubject)
                        showSelectCustom(cboSubject)
                        ' Records which custom key the panel is editing, so btnCustomOK_Click
                        ' stores the ticks under the same key.
                        cmbString = clscustomarray.Subject
                        cboSubject.Focus()


                    Else
                        ' Blanking arrayId keeps the old custom ticks from coming back the next
                        ' time listCheck runs without a stored row.
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboAssessmentType, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
                        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                        contentDelete(clscustomarray.Subject)
                        cboSubject.Focus()

                    End If
                    uTxtClear(txtSumofBEst, txtAvgBest)
                    rbtAvg.Checked = False
                    rbtBest.Checked = False
                    rbtSum.Checked = False
                    rbtSumofBest.Checked = False
                    rbtAvgofBest.Checked = False
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    gbxConvertFunction.Enabled = False
                    grpDirectSumOrNot.Visible = False
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Rebinds the trials for the chosen assessment type and then restores any saved setup. Each
    ''' CourseSubjectAssessmentId of the selection is paired with the saved rows that share it. For
    ''' all or custom subjects the trials and functions are cleared; for a single subject the saved
    ''' trials are re-ticked and the function reselected, and a later match overwrites an earlier
    ''' one. Editing is locked when a conversion already exists.
    ''' </summary>
    Private Sub cboAssessmentType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessmentType.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessmentType" Then
                If cboAssessmentType.SelectedValue <> Nothing Then
                    uEnableControls(True, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
                    btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    rbtAvg.Checked = False
                    rbtBest.Checked = False
                    rbtSum.Checked = False
                    rbtSumofBest.Checked = False
                    rbtAvgofBest.Checked = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    gbxConvertFunction.Enabled = False

                    grpDirectSumOrNot.Visible = False
                    uTxtClear(txtAvgBest, txtSumofBEst)
                    If cboAssessmentType.SelectedValue <> -99999 Then

                        ' Takes AssessmentType from the first row found; "E" is then used to keep
                        ' the conversion functions off.
                        Dim strassessment As String = "Select DISTINCT AssessmentType from USACourseSubjectAssessment 
                                        inner join USAAssessmentMaster on USACourseSubjectAssessment.AssessmentId =USAAssessmentMaster.AssessmentId 
                                        where USACourseSubjectAssessment.AssessmentId = " & cboAssessmentType.SelectedValue
                        Dim dtassessmentType As DataTable = New DataTable
                        dtassessmentType = getDataTable(strassessment, conSchool, Nothing)
                        If dtassessmentType.Rows.Count > 0 Then
                            assessmenttype = dtassessmentType.Rows(0)("AssessmentType")
                        End If

                        fillAssessment()
                        uTxtClear(txtSumofBEst, txtAvgBest)
                        dtSubjectAssessmentType = getCourseSubjectAssessmentTypeId()
                        dtsavedTrials = getSavedTrials()
                        If dtsavedTrials.Rows.Count > 0 Then
                            ' ToTable(True, column) keeps distinct values only, giving one row per
                            ' saved TrialId.
                            dtCSsavedAssessmentId = dtsavedTrials.DefaultView.ToTable(True, "CourseSubjectAssessmentId")
                            dtsavedFinalTrailId = dtsavedTrials.DefaultView.ToTable(True, "TrialId")
                        End If
                        ' When dtSubjectAssessmentType is Nothing, reading Rows throws and the
                        ' Catch reports it through errorTrap.
                        If dtSubjectAssessmentType.Rows.Count > 0 Then
                            For rw As Integer = 0 To dtSubjectAssessmentType.Rows.Count - 1

                                For rws As Integer = 0 To dtsavedTrials.Rows.Count - 1
                                    If dtSubjectAssessmentType.Rows(rw)("CourseSubjectAssessmentId") = dtsavedTrials.Rows(rws)("CourseSubjectAssessmentId") Then
                                        courseSubAssessmentId = dtsavedTrials.Rows(rws)("CourseSubjectAssessmentId")

                                        ' With several subjects there is no single saved setup to
                                        ' show, so the ticks and functions are cleared and only
                                        ' the lock check below applies.
                                        If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                                            For i As Integer = 0 To chklistAssessments.Items.Count - 1
                                                chklistAssessments.SetItemChecked(i, False)
                                            Next
                                            rbtAvg.Checked = False
                                            rbtBest.Checked = False
                                            rbtSum.Checked = False
                                            rbtSumofBest.Checked = False
                                            rbtAvgofBest.Checked = False
                                            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                            rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                            rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                            rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                            rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                            gbxConvertFunction.Enabled = False
                                            grpDirectSumOrNot.Visible = False
                                            If (isExistFinalSettingsConversion()) Then
                                                uEnableControls(False, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
                                            End If
                                        Else
                                            If dtsavedTrials.Rows.Count > 0 Then 'Check Assessments
                                                For g As Integer = 0 To dtsavedFinalTrailId.Rows.Count - 1
                                                    ' dtsavedTrials covers the whole course and term, so
                                                    ' each trial is re-ticked only if it was saved under
                                                    ' this CourseSubjectAssessmentId. With saved pairs
                                                    ' (20, 5) and (21, 6) and courseSubAssessmentId 20,
                                                    ' only trial 5 is ticked.
                                                    If dtsavedTrials.Select("TrialId = " & dtsavedFinalTrailId.Rows(g)("TrialId") & " And CourseSubjectAssessmentId = " & courseSubAssessmentId).Count > 0 Then
                                                        For a As Integer = 0 To chklistAssessments.Items.Count - 1
                                                            If chklistAssessments.Items(a)("TrialId").ToString = dtsavedFinalTrailId.Rows(g)("TrialId") Then
                                                                chklistAssessments.SetItemChecked(a, True)
                                                            End If
                                                        Next
                                                    End If
                                                Next

                                            End If
                                            If assessmenttype = "E" Then
                                                rbtAvg.Checked = False
                                                rbtBest.Checked = False
                                                rbtSum.Checked = False
                                                rbtSumofBest.Checked = False
                                                rbtAvgofBest.Checked = False
                                                rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                gbxConvertFunction.Enabled = False

                                                grpDirectSumOrNot.Visible = False
                                            Else


                                                ' Maps the stored code back to a function: NULL
                                                ' leaves none selected, "A" and "S" also restore the
                                                ' direct-sum choice from IsDirectSum, and "B" hides
                                                ' that group. The same letters are written by
                                                ' save().
                                                If (IsDBNull(dtsavedTrials.Rows(rws)("AvgBestSum"))) Then
                                                    rbtAvg.Checked = False
                                                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtBest.Checked = False
                                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSum.Checked = False
                                                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    gbxConvertFunction.Enabled = False
                                                    grpDirectSumOrNot.Visible = False
                                                ElseIf (dtsavedTrials.Rows(rws)("AvgBestSum")) = "A" Then
                                                    rbtAvg.Checked = True
                                                    rbtBest.Checked = False

                                                    rbtSum.Checked = False
                                                    rbtSumofBest.Checked = False
                                                    rbtAvgofBest.Checked = False
                                                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    grpDirectSumOrNot.Visible = True
                                                    If (dtsavedTrials.Rows(rws)("IsDirectSum")) = "Y" Then
                                                        rdbDirectSum.Checked = True
                                                    Else
                                                        rdbSumAfterConvertMaxScore.Checked = True
                                                    End If


                                                    gbxConvertFunction.Enabled = True
                                                ElseIf dtsavedTrials.Rows(rws)("AvgBestSum") = "B" Then
                                                    rbtAvg.Checked = False
                                                    rbtBest.Checked = True

                                                    rbtSum.Checked = False
                                                    rbtSumofBest.Checked = False
                                                    rbtAvgofBest.Checked = False
                                                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    grpDirectSumOrNot.Visible = False
                                                    gbxConvertFunction.Enabled = True
                                                ElseIf dtsavedTrials.Rows(rws)("AvgBestSum") = "S" Then
                                                    rbtAvg.Checked = False
                                                    rbtBest.Checked = False

                                                    rbtSum.Checked = True
                                                    rbtSumofBest.Checked = False
                                                    rbtAvgofBest.Checked = False
                                                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    grpDirectSumOrNot.Visible = True
                                                    If (dtsavedTrials.Rows(rws)("IsDirectSum")) = "Y" Then
                                                        rdbDirectSum.Checked = True
                                                    Else
                                                        rdbSumAfterConvertMaxScore.Checked = True
                                                    End If
                                                    gbxConvertFunction.Enabled = True
                                                End If


                                                ' save() writes AvgBestSum NULL for average of best,
                                                ' so a stored AvgBestCount wins here and selects
                                                ' average of best with its count shown in
                                                ' txtAvgBest.
                                                If IsDBNull(dtsavedTrials.Rows(rws)("AvgBestCount")) And IsDBNull(dtsavedTrials.Rows(rws)("AvgBestSum")) Then
                                                    txtAvgBest.Text = ""

                                                    gbxConvertFunction.Enabled = False
                                                    grpDirectSumOrNot.Visible = False
                                                ElseIf Not IsDBNull(dtsavedTrials.Rows(rws)("AvgBestCount")) Then
                                                    txtAvgBest.Text = dtsavedTrials.Rows(rws)("AvgBestCount")

                                                    rbtAvg.Checked = False
                                                    rbtBest.Checked = False

                                                    rbtSum.Checked = False
                                                    rbtSumofBest.Checked = False
                                                    rbtAvgofBest.Checked = True
                                                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                                    txtAvgBest.Enabled = True
                                                    txtSumofBEst.Enabled = False
                                                    grpDirectSumOrNot.Visible = False
                                                    gbxConvertFunction.Enabled = True
                                                End If

                                                ' When all three columns are NULL the function group
                                                ' is disabled; a stored SumBestCount selects sum of
                                                ' best and overrides any choice made just above.
                                                If IsDBNull(dtsavedTrials.Rows(rws)("AvgBestCount")) And IsDBNull(dtsavedTrials.Rows(rws)("SumBestCount")) And IsDBNull(dtsavedTrials.Rows(rws)("AvgBestSum")) Then
                                                    txtSumofBEst.Text = ""

                                                    gbxConvertFunction.Enabled = False
                                                    grpDirectSumOrNot.Visible = False
                                                ElseIf Not IsDBNull(dtsavedTrials.Rows(rws)("SumBestCount")) Then
                                                    txtSumofBEst.Text = dtsavedTrials.Rows(rws)("SumBestCount")

                                                    rbtAvg.Checked = False
                                                    rbtBest.Checked = False
                                                    rbtSum.Checked = False
                                                    rbtSumofBest.Checked = True
                                                    lblSumBest.Visible = True
                                                    rbtAvgofBest.Checked = False

                                                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                                    txtSumofBEst.Enabled = True
                                                    txtAvgBest.Enabled = False
                                                    grpDirectSumOrNot.Visible = False
                                                    gbxConvertFunction.Enabled = True


                                                End If
                                            End If
                                            ' Once a conversion exists, the trials, functions,
                                            ' Save and Delete are disabled so the saved setup can
                                            ' only be viewed.
                                            If (isExistFinalSettingsConversion()) Then
                                                uEnableControls(False, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
                                            End If
                                        End If
                                    End If
                                Next
                            Next

                        Else
                            If assessmenttype = "E" Then
                                rbtAvg.Checked = False
                                rbtBest.Checked = False
                                rbtSum.Checked = False
                                rbtSumofBest.Checked = False
                                rbtAvgofBest.Checked = False
                                rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                gbxConvertFunction.Enabled = False

                                grpDirectSumOrNot.Visible = False

                            End If
                        End If
                    Else


                        ' Assessment type -99999 clears the trials and leaves the functions
                        ' disabled.
                        chklistAssessments.DataSource = Nothing
                        rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)

                        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        gbxConvertFunction.Enabled = False
                        grpDirectSumOrNot.Visible = False
                    End If

                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Loads dtSubjectAssessment and dtsavedTrials and rebuilds arrayTrial before isValidSave,
    ''' because the validation reads arrayTrial.Length and save() needs all three. It then saves in
    ''' one transaction and checks ConsiderPromotion per subject before committing.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim tranObj As OleDbTransaction
        Dim IsTranSaveStarted As Boolean = False
        Dim cmd As OleDbCommand = New OleDbCommand()
        Dim IsSave As Boolean = False

        Try

            ' getCourseSubjectAssessmentId rebuilds both Tags itself, so they match the current
            ' screen.
            dtSubjectAssessment = getCourseSubjectAssessmentId()
            dtsavedTrials = getSavedTrials()
            getTrialId()
            arrayTrial = Split(chklistAssessments.Tag, ",")
            If isValidSave() Then

                Me.Cursor = Cursors.WaitCursor


                ' IsTranSaveStarted marks that a transaction exists, so the Catch rolls back only
                ' a transaction that was actually begun.
                tranObj = conSchool.BeginTransaction
                IsTranSaveStarted = True
                save(tranObj)

                ' For every combo item except -9999 itself, reads the distinct ConsiderPromotion
                ' values of that subject's assessments that now have headers in this course and
                ' term. Exactly two distinct values reset the form and throw, and the Catch rolls
                ' back the whole save.
                If cboSubject.SelectedValue = -9999 Then
                    For j As Integer = 0 To cboSubject.Items.Count - 1
                        If cboSubject.Items(j)(0) <> -9999 Then
                            Dim strSavedPromotionOfAssessment As String =
                                                          " Select DISTINCT USACourseSubjectAssessment.ConsiderPromotion
                                        FROM((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                                        WHERE (((USACoursePart.CourseId)= " & cboCourse.SelectedValue & " ) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue &
                                                        ") AND ((USACourseSubject.CourseSubjectId) = (" & cboSubject.Items(j)(0) & " )))"

                            Dim dtSavedAPromotionOfjSub As DataTable = New DataTable
                            ' The query runs on tranObj so it sees the headers that save() has
                            ' just written but not yet committed.
                            dtSavedAPromotionOfjSub = getDataTable(strSavedPromotionOfAssessment, conSchool, tranObj)
                            If dtSavedAPromotionOfjSub.Rows.Count = 2 Then
                                chklistAssessments.DataSource = Nothing
                                rbtAvg.Checked = False
                                rbtBest.Checked = False
                                rbtSum.Checked = False
                                rbtSumofBest.Checked = False
                                rbtAvgofBest.Checked = False
                                rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                gbxConvertFunction.Enabled = False
                                grpDirectSumOrNot.Visible = False
                                lblAvgBest.Visible = False
                                txtAvgBest.Enabled = False
                                lblSumBest.Visible = False
                                txtSumofBEst.Enabled = False
                                cboAssessmentType.Focus()
                                Throw New Exception("Can not set different Promotion of Assessment Type of corresponding subject ")
                            Else
                                IsSave = True
                            End If
                        End If
                    Next
                ElseIf cboSubject.SelectedValue = -9998 Then
                    ' The custom pick is checked id by id, split from the Tag that getSubjectId
                    ' filled from customCourseId.
                    Dim cusArr As Array = Split(cboSubject.Tag, ",")
                    For j As Integer = 0 To cusArr.Length - 1
                        Dim strSavedPromotionOfAssessment As String =
                                                        " Select DISTINCT USACourseSubjectAssessment.ConsiderPromotion
                                    FROM((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                                    WHERE (((USACoursePart.CourseId)= " & cboCourse.SelectedValue & " ) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue &
                                                    ") AND ((USACourseSubject.CourseSubjectId) = (" & cusArr(j) & " )))"

                        Dim dtSavedAPromotionOfjSub As DataTable = New DataTable
                        dtSavedAPromotionOfjSub = getDataTable(strSavedPromotionOfAssessment, conSchool, tranObj)
                        If dtSavedAPromotionOfjSub.Rows.Count = 2 Then
                            chklistAssessments.DataSource = Nothing
                            rbtAvg.Checked = False
                            rbtBest.Checked = False
                            rbtSum.Checked = False
                            rbtSumofBest.Checked = False
                            rbtAvgofBest.Checked = False
                            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            gbxConvertFunction.Enabled = False
                            grpDirectSumOrNot.Visible = False
                            lblAvgBest.Visible = False
                            txtAvgBest.Enabled = False
                            lblSumBest.Visible = False
                            txtSumofBEst.Enabled = False
                            cboAssessmentType.Focus()
                            Throw New Exception("Can not set different Promotion of Assessment Type of corresponding subject ")
                        Else
                            IsSave = True
                        End If
                    Next
                Else
                    ' Single subject: the same check, run for the selected CourseSubjectId only.
                    If cboSubject.SelectedValue <> -99999 Then

                        Dim strSavedPromotionOfAssessment As String =
                                                        " Select DISTINCT USACourseSubjectAssessment.ConsiderPromotion
                                    FROM((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                                    WHERE (((USACoursePart.CourseId)= " & cboCourse.SelectedValue & " ) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue &
                                                    ") AND ((USACourseSubject.CourseSubjectId) = (" & cboSubject.SelectedValue & " )))"

                        Dim dtSavedAPromotionOfjSub As DataTable = New DataTable
                        dtSavedAPromotionOfjSub = getDataTable(strSavedPromotionOfAssessment, conSchool, tranObj)
                        If dtSavedAPromotionOfjSub.Rows.Count = 2 Then
                            chklistAssessments.DataSource = Nothing
                            rbtAvg.Checked = False
                            rbtBest.Checked = False
                            rbtSum.Checked = False
                            rbtSumofBest.Checked = False
                            rbtAvgofBest.Checked = False
                            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            gbxConvertFunction.Enabled = False
                            grpDirectSumOrNot.Visible = False
                            lblAvgBest.Visible = False
                            txtAvgBest.Enabled = False
                            lblSumBest.Visible = False
                            txtSumofBEst.Enabled = False
                            cboAssessmentType.Focus()
                            Throw New Exception("Can not set different Promotion of Assessment Type of corresponding subject ")
                        Else
                            IsSave = True
                        End If
                    End If
                End If
                ' Commit happens only after a promotion check has passed; clearing the flag
                ' afterwards stops the Catch from rolling back a transaction that has already been
                ' committed.
                If IsSave Then
                    tranObj.Commit()
                    IsTranSaveStarted = False

                    saveRefresh()

                    uMsgI("Saved Successfully")
                    Me.Cursor = Cursors.Default
                End If
            End If
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' tranObj is only assigned once BeginTransaction has run, hence the flag check before
            ' Rollback.
            If IsTranSaveStarted Then
                tranObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            refreshForm()
            cboCourse.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads dtsavedTrials and dtSubjectAssessmentType first, because isValidDelete and delete()
    ''' read them. It asks for confirmation, deletes in one transaction and resets the whole form
    ''' after the commit.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction
        Dim IsTranDeleteStarted As Boolean = False


        Try
            dtsavedTrials = getSavedTrials()
            dtSubjectAssessmentType = getCourseSubjectAssessmentTypeId()
            dtSubjectAssessment = getCourseSubjectAssessmentId()
            If isValidDelete() Then
                If uMsgBoxDelete(cnstFormCaption, cnstFormCaption) Then
                    Me.Cursor = Cursors.WaitCursor
                    tranObj = conSchool.BeginTransaction
                    IsTranDeleteStarted = True
                    delete(tranObj)

                    tranObj.Commit()
                    IsTranDeleteStarted = False
                    refreshForm()
                    cboCourse.Focus()
                    Me.Cursor = Cursors.Default

                End If
            End If
        Catch ex As Exception
            ' Any failure inside delete() undoes every deletion made in this click.
            If IsTranDeleteStarted Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, cnstFormCaption)

        End Try
    End Sub

    ''' <summary>
    ''' Passes course and term to frmFinalAssessmentRpt, sending -9999 when either combo is at
    ''' -99999. It sets fromFinalSettings and shows that form as an MDI child of MainMenu.
    ''' </summary>
    Private Sub LnklblFinalAssessment_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnklblFinalAssessment.LinkClicked
        Try
            If cboCourse.SelectedValue = -99999 Then
                frmFinalAssessmentRpt.cId = -9999
            Else
                frmFinalAssessmentRpt.cId = cboCourse.SelectedValue
            End If
            If cboTerm.SelectedValue = -99999 Then
                frmFinalAssessmentRpt.tId = -9999
            Else
                frmFinalAssessmentRpt.tId = cboTerm.SelectedValue
            End If
            frmFinalAssessmentRpt.fromFinalSettings = True
            frmFinalAssessmentRpt.MdiParent = MainMenu
            frmFinalAssessmentRpt.Show()
            frmFinalAssessmentRpt.BringToFront()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' With at least one trial ticked, rebuilds arrayTrial and picks a default. Assessment type "E"
    ''' gets no function; two or more ticks select best and enable the functions; exactly one tick
    ''' disables them. Ticks 5 and 8 give Tag "5,8", Length 2, so best is selected.
    ''' </summary>
    Private Sub chklistAssessments_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chklistAssessments.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "chklistAssessments" Then
                If Not isTrialNotChecked() 'Change made as logic for uncheckall changed,as it was setting incorrect functions for average after unchecking the trials.
                    getTrialId()
                    arrayTrial = Split(chklistAssessments.Tag, ",")


                    If assessmenttype = "E" Then
                        rbtAvg.Checked = False
                        rbtBest.Checked = False
                        rbtSum.Checked = False
                        rbtSumofBest.Checked = False
                        rbtAvgofBest.Checked = False
                        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        gbxConvertFunction.Enabled = False

                        grpDirectSumOrNot.Visible = False

                    Else
                        ' arrayTrial holds one entry per tick here, because isTrialNotChecked has
                        ' already confirmed at least one tick, so the Tag is not empty.
                        If arrayTrial.Length > 1 Then
                            rbtBest.Checked = True
                            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)

                            rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            gbxConvertFunction.Enabled = True
                            uTxtClear(txtSumofBEst, txtAvgBest)
                            txtAvgBest.Enabled = False
                            txtSumofBEst.Enabled = False
                            lblSumBest.Visible = False
                            lblAvgBest.Visible = False
                            getTrialId()
                            dtsavedTrials = getSavedTrials()

                        Else
                            rbtAvg.Checked = False
                            rbtBest.Checked = False
                            rbtSum.Checked = False
                            rbtSumofBest.Checked = False
                            rbtAvgofBest.Checked = False
                            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            gbxConvertFunction.Enabled = False

                            grpDirectSumOrNot.Visible = False
                            uTxtClear(txtAvgBest, txtSumofBEst)
                            lblAvgBest.Visible = False
                            lblSumBest.Visible = False
                        End If
                    End If
                Else
                    rbtAvg.Checked = False
                    rbtBest.Checked = False
                    rbtSum.Checked = False
                    rbtSumofBest.Checked = False
                    rbtAvgofBest.Checked = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    gbxConvertFunction.Enabled = False

                    grpDirectSumOrNot.Visible = False
                End If

            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus along course, term, subject, assessment type and the trial list; the
    ''' button handlers below continue with Save, Delete, Refresh and Close.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessmentType.Focus()

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessmentType_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessmentType.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                chklistAssessments.Focus()

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnSave_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSave.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnDelete.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_KeyDown(sender As Object, e As KeyEventArgs) Handles btnDelete.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnRefresh.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_KeyDown(sender As Object, e As KeyEventArgs) Handles btnRefresh.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnClose.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Best ignores both counts and save() always writes IsDirectSum "N" for it, so the count boxes
    ''' and the direct-sum group are hidden and both texts cleared.
    ''' </summary>
    Private Sub rbtBest_CheckedChanged_1(sender As Object, e As EventArgs) Handles rbtBest.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "rbtBest" Then
                If rbtBest.Checked Then
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    txtSumofBEst.Enabled = False
                    txtAvgBest.Enabled = False
                    uTxtClear(txtAvgBest, txtSumofBEst)
                    grpDirectSumOrNot.Visible = False

                End If
            End If


        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try


    End Sub

    ''' <summary>
    ''' Enter goes to the function options when they are enabled, otherwise to Save. Space picks the
    ''' function defaults from CheckedItems.Count: none or one ticked turns the functions off, and
    ''' more selects best.
    ''' </summary>
    Private Sub chklistAssessments_KeyDown(sender As Object, e As KeyEventArgs) Handles chklistAssessments.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                If gbxConvertFunction.Enabled = True Then
                    rbtBest.Focus()
                    grpDirectSumOrNot.Visible = False
                Else
                    btnSave.Focus()
                End If

            ElseIf e.KeyValue = Keys.Space Then
                If (chklistAssessments.CheckedItems.Count = 0 Or chklistAssessments.CheckedItems.Count = 1) Then
                    rbtAvg.Checked = False
                    rbtBest.Checked = False
                    rbtSum.Checked = False
                    rbtSumofBest.Checked = False
                    rbtAvgofBest.Checked = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    gbxConvertFunction.Enabled = False
                    grpDirectSumOrNot.Visible = False
                    uTxtClear(txtAvgBest, txtSumofBEst)
                Else
                    rbtAvg.Checked = False
                    rbtBest.Checked = True
                    rbtSum.Checked = False
                    rbtSumofBest.Checked = False
                    rbtAvgofBest.Checked = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    gbxConvertFunction.Enabled = True
                    grpDirectSumOrNot.Visible = False
                    uTxtClear(txtAvgBest, txtSumofBEst)
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtSumofBEst_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSumofBEst.KeyPress
        Try
            ' Key filtering for the count box is left to decimalTextBox.
            decimalTextBox(txtSumofBEst, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtSumofBEst_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSumofBEst.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                rbtAvgofBest.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtAvgBest_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAvgBest.KeyPress
        Try
            decimalTextBox(txtAvgBest, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtAvgBest_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAvgBest.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbtBest_KeyDown_1(sender As Object, e As KeyEventArgs) Handles rbtBest.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Average shows the direct-sum choice and defaults it to rdbSumAfterConvertMaxScore, which
    ''' save() stores as IsDirectSum "N".
    ''' </summary>
    Private Sub rbtAvg_CheckedChanged(sender As Object, e As EventArgs) Handles rbtAvg.CheckedChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "rbtAvg" Then
                If rbtAvg.Checked Then
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    txtSumofBEst.Enabled = False
                    txtAvgBest.Enabled = False
                    uTxtClear(txtAvgBest, txtSumofBEst)

                    grpDirectSumOrNot.Visible = True
                    rdbSumAfterConvertMaxScore.Checked = True


                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Sum behaves like average: the direct-sum group is shown and defaults to
    ''' rdbSumAfterConvertMaxScore, stored as IsDirectSum "N".
    ''' </summary>
    Private Sub rbtSum_CheckedChanged_1(sender As Object, e As EventArgs) Handles rbtSum.CheckedChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "rbtSum" Then
                If rbtSum.Checked Then

                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    lblAvgBest.Visible = False
                    lblSumBest.Visible = False
                    txtSumofBEst.Enabled = False
                    txtAvgBest.Enabled = False
                    uTxtClear(txtAvgBest, txtSumofBEst)
                    grpDirectSumOrNot.Visible = True
                    rdbSumAfterConvertMaxScore.Checked = True
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Sum of best enables only txtSumofBEst and clears the average count. The direct-sum group is
    ''' hidden because save() writes IsDirectSum "N" for this choice.
    ''' </summary>
    Private Sub rbtSumofBest_CheckedChanged_1(sender As Object, e As EventArgs) Handles rbtSumofBest.CheckedChanged

        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "rbtSumofBest" Then
                If rbtSumofBest.Checked Then
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    lblSumBest.Visible = True
                    lblAvgBest.Visible = False
                    txtSumofBEst.Enabled = True
                    txtAvgBest.Enabled = False
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    uTxtClear(txtAvgBest)
                    grpDirectSumOrNot.Visible = False
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of sum of best: txtAvgBest is enabled, txtSumofBEst cleared and the direct-sum group
    ''' hidden.
    ''' </summary>
    Private Sub rbtAvgofBest_CheckedChanged_1(sender As Object, e As EventArgs) Handles rbtAvgofBest.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "rbtAvgofBest" Then

                If rbtAvgofBest.Checked Then
                    rbtAvg.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSum.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtSumofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    txtSumofBEst.Enabled = False
                    txtAvgBest.Enabled = True

                    lblAvgBest.Visible = True
                    lblSumBest.Visible = False

                    uTxtClear(txtSumofBEst)
                    grpDirectSumOrNot.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' Stores the ticked ids under the Subject key, replacing any earlier pick. With no ticks the
    ''' combo returns to -9999 and the stored pick is dropped. Either way the Tag, assessment types
    ''' and trials are then refreshed and the form re-enabled.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            customOKSave()
            If index > 0 Then
                If cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    customAdd(clscustomarray.Subject, strarray)
                End If
            Else

                ' Setting SelectedValue in code does not run the subject handler's body, because
                ' that handler checks that cboSubject is the active control.
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                End If
            End If
            ' getSubjectId must run after customAdd so that a -9998 Tag takes the newly joined
            ' customCourseId.
            getSubjectId()

            fillAssessmentType()

            fillAssessment()
            ctrl.Focus()

            PnlCustom.Visible = False
            uEnableControls(True, cboCourse, cboTerm, cboAssessmentType, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)


        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub
    ''' <summary>
    ''' Closes the panel without storing the ticks; the combo keeps its value unless dsCustom has no
    ''' rows at all, and the assessment types and trials are refilled from the resulting Tag.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        PnlCustom.Visible = False
        uEnableControls(True, cboCourse, cboTerm, cboAssessmentType, chklistAssessments, gbxConvertFunction, btnSave, btnDelete)
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Dim customEntryFound As Integer

        ' customEntryFound becomes 1 when a custom entry for cmbString already exists. With no
        ' custom rows at all, the combo goes back to -9999.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i)(0) = cmbString Then
                    customEntryFound = 1
                End If
            Next

        Else
            cboSubject.SelectedValue = -9999

        End If
        getSubjectId()

        fillAssessmentType()
        fillAssessment()
        ' When no stored pick exists for this key and the combo has no selection, any leftover
        ' Subject rows are removed.
        If customEntryFound = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Subject Then
                If (ctrl.SelectedIndex = -1) Then
                    contentDelete(clscustomarray.Subject)
                End If
            End If

        End If

        chkCustomSelectAll.Checked = False
    End Sub
    ''' <summary>
    ''' With chkLod at 0 the box ticks or unticks every list item; lstCustom_ItemCheck sets chkLod
    ''' to 1 when it only needs to change the box itself. The flag is set back to 0 on every pass.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked Then
                    For l As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(l).Checked = True
                    Next
                Else
                    For l As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(l).Checked = False
                    Next
                End If
            End If

            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's Checked property changes, so the clicked item's new state
    ''' comes from e.NewValue while the other items are read from Checked. Any item left unticked
    ''' unticks the select-all box under the chkLod guard. With three items, two ticked, ticking the
    ''' third reaches the end of the loop and ticks the box.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try


            For l As Integer = 0 To lstCustom.Items.Count - 1
                If l = e.Index Then
                    If e.NewValue Then
                        Continue For
                    Else
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Return
                    End If
                Else
                    If Not lstCustom.Items(l).Checked Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Return
                    End If
                End If
            Next
            ' Here chkLod is 0, so the select-all handler ticks every item, and each one is
            ' already ticked or about to be.
            chkCustomSelectAll.Checked = True
            chkLod = 0

        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub
End Class
