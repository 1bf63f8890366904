' Lets a user pick a course, division, term, periodic assessment and subject, then builds a
' periodic assessment report and shows it in a local report viewer. Choosing a course refills the
' division, subject, term and assessment lists from the school database. It also sets
' newTabulation, which decides which of two radio sets chooses the grade layout. Choosing a term
' refills the assessments, and most changes hide the report on screen. A panel of checkable
' subjects keeps a custom choice as a row of dsCustom, which getSubjectId turns into the id list
' held in cboSubject.Tag. The View button validates the selection and calls viewReport, which
' nests several queries on those ids, binds the result to the report and then saves the chosen
' options through SaveFormSettings.
Imports Microsoft.Reporting.WinForms

Public Class frmPeriodicalAssessmentRpt
    Private Const cxCheckBox As Byte = 0
    Private Const cxTrailEnryId As Byte = 1
    Private Const cxClassNo As Byte = 2
    Private Const cxAdmissionNo As Byte = 3
    Private Const cxName As Byte = 4
    Private Const cxAdmissionNoPrimary As Byte = 5
    Private Const cxGuardianName As Byte = 6
    Dim smsOption As String
    Dim ShowHeaders As Boolean
    Dim Information3List As New List(Of String)
    Dim HeaderList As New List(Of String)
    ''' <summary>
    ''' Public selection strings. refreshForm empties them all, except StrAssessement, which it sets
    ''' to "NO" rather than to an empty string.
    ''' </summary>
    Public StrDivision As String = ""
    Public StrCourse As String = ""
    Public StrAssessement As String = ""
    Public StrPart As String = ""
    Public StrSubject As String = ""
    Public StrTerm As String = ""
    Public StrTrail As String = ""
    ''' <summary>
    ''' StrAdmissionNo and StrGrade start as "NO". refreshForm does not reset them.
    ''' </summary>
    Public StrAdmissionNo As String = "NO"
    Public StrGrade As String = "NO"
    ''' <summary>
    ''' Last report data. viewReport fills it first with the joined mark rows, then replaces it with
    ''' those rows left-joined to every student of the course and division, and binds that second
    ''' table to the report.
    ''' </summary>
    Public dt As DataTable
    ''' <summary>
    ''' hashTable and dtCoursesubjectId are both cleared at the start of each viewReport run, so
    ''' nothing carries over between reports.
    ''' </summary>
    Dim hashTable As New Hashtable
    Dim dtCoursesubjectId As New DataTable
    ''' <summary>
    ''' Folder of the report definition, set on Load and again before each View. viewReport appends
    ''' the rdlc file name to it directly, so it must end with a separator.
    ''' </summary>
    Dim reportPath As String
    ''' <summary>
    ''' Preselection values a caller sets before showing the form. They are read only when otherForm
    ''' is True, in the Load handler, which selects course, term, assessment and then subject in
    ''' that order.
    ''' </summary>
    Public cId As Long
    Public tId As Long
    Public pId As Long
    Public sId As Long
    Public otherForm As Boolean
    ''' <summary>
    ''' Its Subject value is the Name key of the custom-subject row in dsCustom and the value stored
    ''' in cmbString while the panel is open.
    ''' </summary>
    Private clscustomarray As New clsCustomArray
    ''' <summary>
    ''' Guard flag. lstCustom_ItemCheck sets it to 1 while it unticks chkCustomSelectAll, so the
    ''' select-all handler skips unticking every list item; the handler then puts it back to 0.
    ''' </summary>
    Private chkLod As Integer
    ''' <summary>
    ''' Number of ticked items that customOKSave placed at the front of strarray; customAdd joins
    ''' exactly this many values.
    ''' </summary>
    Private index As Integer
    ''' <summary>
    ''' Integer ids of ticked list items. It starts with 51 slots, and customOKSave grows it when
    ''' the list holds more items than that.
    ''' </summary>
    Private strarray(50) As Integer
    ''' <summary>
    ''' Name key of the custom choice being edited in the panel. OK and Cancel compare it with
    ''' clscustomarray.Subject before touching dsCustom.
    ''' </summary>
    Private cmbString As String
    ''' <summary>
    ''' Holds one table, created by customok, with Name, Condition and Id columns. Each row is a
    ''' saved custom choice, and its Id column is a comma-separated id list.
    ''' </summary>
    Dim dsCustom As New DataSet
    ''' <summary>
    ''' Combo that opened the custom panel. The OK and Cancel handlers return focus to it, and OK
    ''' resets it to -9999 when nothing was ticked.
    ''' </summary>
    Private ctrl As ComboBox
    ''' <summary>
    ''' Ids split from a saved custom row; listCheck uses them to re-tick list items when the panel
    ''' reopens.
    ''' </summary>
    Dim arrayId As Array
    Dim courseId As String
    ''' <summary>
    ''' Comma-joined ids built by customAdd. getSubjectId copies it into cboSubject.Tag when the
    ''' subject combo holds -9998.
    ''' </summary>
    Dim customCourseId As String
    Dim showInReport As String
    Dim flag As Boolean = False
    ''' <summary>
    ''' Set by newTabulationUsedCourses for the current course. It chooses which radio pair is
    ''' shown, which settings keys are read and saved, and it is passed to the report as
    ''' strNewTabulation.
    ''' </summary>
    Dim newTabulation As Boolean = False
    ''' <summary>
    ''' Order matters: customok creates dsCustom.Tables(0) before refreshForm calls contentDelete on
    ''' it, and listLoad sets up the list columns that listCheck fills later.
    ''' </summary>
    Private Sub init()
        initForm()
        customok()
        listLoad()
        refreshForm()
    End Sub

    ''' <summary>
    ''' Puts the three old-scheme layout radios back to unchecked and disabled, with a regular
    ''' 10-point font.
    ''' </summary>
    Private Sub clearAllCheck()
        rbAllAnd.Checked = False
        rbPTor.Checked = False
        rbAllOR.Checked = False
        rbAllAnd.Enabled = False
        rbPTor.Enabled = False
        rbAllOR.Enabled = False
        rbAllAnd.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        rbPTor.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        rbAllOR.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' Reads the PromotionBased flag of the chosen assessment. "Y" enables and ticks chkbSeparate
    ''' and makes rbAllOR the enabled default; any other value turns the separate option and all
    ''' three radios off. If no row matches, Rows(0) throws, and the calling Load handler's Try
    ''' reports it.
    ''' </summary>
    Private Sub isPromotionBased(ByVal PeriodicAssessmentId)
        If getDataTable("SELECT PromotionBased FROM USAPeriodicAssessment Where PeriodicAssessmentId=" & PeriodicAssessmentId, conSchool).Rows(0).Item("PromotionBased") = "Y" Then
            chkbSeparate.Enabled = True
            ' When this changes the check state, chkbSeperate_CheckedChanged runs first and loads
            ' the saved radio choices; the lines below then force rbAllOR on.
            chkbSeparate.Checked = True
            If chkbSeparate.Checked = True Then
                rbAllOR.Enabled = True
                rbAllOR.Checked = True
                rbPTor.Enabled = True
                rbAllAnd.Enabled = True
            Else
                rbAllOR.Enabled = False
                rbPTor.Enabled = False
                rbAllAnd.Enabled = False
            End If
        Else
            chkbSeparate.Checked = False
            chkbSeparate.Enabled = False
            rbAllOR.Enabled = False
            rbPTor.Enabled = False
            rbAllAnd.Enabled = False
        End If

    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Builds the custom-selection table that contentDelete, customAdd, listCheck and
    ''' btnCustomCancel_Click address as Tables(0). It must run before refreshForm, which deletes
    ''' rows from that table.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub

    ''' <summary>
    ''' Sets up the custom list. The "Id" column has width 0, so each item keeps its id in
    ''' SubItems(1) out of sight and shows the name from SubItems(2); the header row is hidden.
    ''' </summary>
    Private Sub listLoad()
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
    ''' Reloads the custom list from the combo's rows, then re-ticks the items whose ids were saved
    ''' under Name in dsCustom, so reopening the panel shows the previous choice.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            ' Copying starts at combo index 2, so the first two combo entries never appear in the
            ' list. Column 0 of each row becomes the hidden id and column 1 the shown name.
            For i = 2 To cbo.Items.Count - 1
                Dim li As New ListViewItem
                li.SubItems.Add((cbo.Items(i))(0))
                li.SubItems.Add((cbo.Items(i))(1))
                lstCustom.Items.Add(li)
            Next
        Else
            For i = 2 To cbo.Items.Count - 1
                Dim li As New ListViewItem
                li.SubItems.Add((cbo.Items(i))(0))
                li.SubItems.Add((cbo.Items(i))(1))
                lstCustom.Items.Add(li)
            Next
        End If
        ' If several rows carry the same Name, the last one found supplies arrayId.
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next
        If Not IsNothing(arrayId) Then
            ' Example: a saved Id of "12,15" splits into {"12","15"}, and the items whose hidden
            ' id text is 12 or 15 become ticked.
            For j = 0 To arrayId.Length - 1
                For i = 0 To lstCustom.Items.Count - 1
                    If arrayId(j) = lstCustom.Items(i).SubItems(1).Text Then
                        lstCustom.Items(i).Checked = True
                    End If
                Next

            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves a custom choice as a new dsCustom row. It joins the first index values into
    ''' customCourseId and builds Condition as "Name IN(ids) ". Example: index 2 with value {4, 9,
    ''' 0, ...} gives Id "4,9" and Condition "&lt;Name&gt; IN(4,9) ". Callers run contentDelete
    ''' first and call this only when index &gt; 0; otherwise the loop would not run and
    ''' customCourseId would keep its old value.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value As Integer())
        Dim cond As String
        Dim sId As Integer
        Dim i As Integer
        ' AcceptChanges commits rows already marked deleted, so Rows.Count below equals the
        ' position the appended row will take.
        dsCustom.AcceptChanges()
        For i = 0 To index - 1
            If i = 0 Then
                customCourseId = value(i)
            Else
                customCourseId = customCourseId & "," & value(i)
            End If
        Next
        cond = Name & " IN(" & customCourseId & ") "
        sId = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(sId)("Name") = Name
        dsCustom.Tables(0).Rows(sId)("Condition") = cond
        dsCustom.Tables(0).Rows(sId)("Id") = customCourseId
    End Sub

    ''' <summary>
    ''' Opens the custom panel just under the combo. The combo's Left and Top are relative to
    ''' grpbxPeriodicalAssessment, so that group box's offset is added. The other inputs are
    ''' disabled until OK or Cancel re-enables them, so the course and term cannot change while the
    ''' list is open.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        PnlCustom.Visible = True
        uEnableControls(False, cboCourse, cboDivison, cboTerm, cboPeriodicalAssessment, chkAdmission, GroupBox1, btnView)
        PnlCustom.Focus()
        PnlCustom.Location = New Point(cbo.Left + grpbxPeriodicalAssessment.Left, cbo.Top + cbo.Height + grpbxPeriodicalAssessment.Top)
        PnlCustom.BringToFront()
    End Sub

    ''' <summary>
    ''' Removes the saved custom rows whose Name matches. AcceptChanges then commits the deletions
    ''' so later row counts and indexes skip them.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                dsCustom.Tables(0).Rows(i).Delete()
            End If
        Next
        dsCustom.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Collects the ids of the checked list items into strarray and their count into index, both of
    ''' which customAdd reads. strarray is grown to a slot for every list item.
    ''' </summary>
    Private Sub customOKSave()
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        ' Example: list ids 3, 7 and 8 with 3 and 8 ticked give strarray {3, 8, 0, ...} and index
        ' 2. The id text is converted to Integer on assignment.
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked Then
                strarray(index) = lstCustom.Items(i).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the form to a blank state. Combos are refilled with empty lists, the report and
    ''' custom panel are hidden, the saved custom subject row is dropped, and the admission-number
    ''' box is restored from its saved setting.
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
        rptviewerPeridicalAssessment.Visible = False
        cboCourse.Focus()
        PnlCustom.Visible = False
        contentDelete(clscustomarray.Subject)

        ' A saved value of 1 ticks the admission-number box; saveForm_Settings writes this key
        ' after each shown report.
        If getFormSettings(Me.Name, "SHOW-ADMNNO-PERIODICALREPORT", conReg) = 1 Then
            chkAdmission.Checked = True
        Else
            chkAdmission.Checked = False
        End If
        rbAllOR.Checked = True
        chkbSeparate.Checked = False
        chkbSeparate.Enabled = False
        ' Shows the old-scheme radios and hides the new pair, whatever newTabulation was.
        ' newTabulationUsedCourses switches them again when a course is picked.
        uEnableControls(False, rbAllAnd, rbAllOR, rbPTor)
        uVisibleControls(False, rbPPTand, rbPPTor)
        uVisibleControls(True, rbAllAnd, rbAllOR, rbPTor)
        rbAllAnd.Checked = False
        rbAllOR.Checked = False
        rbPTor.Checked = False
    End Sub

    ''' <summary>
    ''' Subjects come from USACourseSubject for the course's gcnstPart1Id part, valued by
    ''' CourseSubjectId, the same id viewReport filters Q4.CourseSubjectId by. With course -99999
    ''' the "WHERE 1=2" source gives no rows.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject,
                        conSchool, , , True, , , "2")
        Else
            ucboFillBySort("CourseSubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & gcnstPart1Id & " AND CourseId=" & cboCourse.SelectedValue, cboSubject,
                        conSchool, True, True, , , , "2")
        End If
    End Sub

    ''' <summary>
    ''' Stores the admission-number choice as 1 or 0, then either the new-scheme or the old-scheme
    ''' separate and radio keys, depending on newTabulation. periodicAssContainsPtNbSe,
    ''' periodicAssContainsPpt_Ma_Pf_Se and chkbSeperate_CheckedChanged read these keys back. Any
    ''' exception is reported instead of raised.
    ''' </summary>
    Private Sub saveForm_Settings()
        Try
            If chkAdmission.Checked Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-PERIODICALREPORT", 1, conReg)
            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-PERIODICALREPORT", 0, conReg)
            End If
            If newTabulation Then
                SaveFormSettings(Me.Name, "ChkSeparateNew", chkbSeparate.Checked, conReg)
                SaveFormSettings(Me.Name, "PPT/MA+PF+SE", rbPPTand.Checked, conReg)
                SaveFormSettings(Me.Name, "PPT+MA+PF+SE", rbPPTor.Checked, conReg)
            Else
                SaveFormSettings(Me.Name, "ChkSeparateOld", chkbSeparate.Checked, conReg)
                SaveFormSettings(Me.Name, "PT/NB/SE", rbAllOR.Checked, conReg)
                SaveFormSettings(Me.Name, "PT/NB+SE", rbPTor.Checked, conReg)
                SaveFormSettings(Me.Name, "PT+NB+SE", rbAllAnd.Checked, conReg)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the report in stages. strTemp picks the final-mark rows in the layout the radios
    ''' choose. strPeidicalAssessment lists every configured trial for each student of the division,
    ''' with trial marks. StrSql joins the two per student, subject and assessment. A last query
    ''' left-joins all students of the course and division, and the result is bound to the rdlc
    ''' report.
    ''' </summary>
    Private Sub viewReport()
        '-----------------------------------------------------------------
        'declare dataset
        Dim datasource1 As New Microsoft.Reporting.WinForms.ReportDataSource
        'declare dataset variable to retrieve from daataset
        Dim field(50) As String
        Dim shwInReport As String = ""
        Dim numDataSets As Integer
        Dim pAssId As String
        Dim pType As String = ""
        Dim pTerms As New List(Of Double)
        Dim pMark As Double
        Dim pTerm As New List(Of Integer)
        Dim showAdn As String = "NO"
        Dim subjectId As String = ""
        Dim StrSql As String
        Dim charAbsent As String
        Dim strPeidicalAssessment As String = ""
        Dim strTemp As String
        Dim RptCaption As String
        Dim RptCaption2 As String = ""

        Dim shwAdn As New DataTable
        ' getSubjectId must run before the queries below, because the "all" and custom subject
        ' cases read the id list from cboSubject.Tag.
        dtCoursesubjectId.Clear()
        hashTable.Clear()
        getSubjectId()

        ' This character replaces a trial mark when the student's attendance is "A" (see
        ' strPeidicalAssessment).
        charAbsent = getParams("USA_ABSENT_CHARACTER", conReg)
        ShowHeaders = False
        If chkAdmission.Checked = True Then
            showAdn = "YES"
        Else
            showAdn = "NO"
        End If
        '--------------------------------------
        If cboPeriodicalAssessment.SelectedValue <> -9999 Then
            StrSql = "AND Q1.PAId=" & cboPeriodicalAssessment.SelectedValue & " AND Q2.PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue
        End If
        ' With separate grades ticked, pType picks one of three final-mark queries. The PT_OR
        ' query carries PT, internal, PT+internal and total grade names. ALL_AND carries only the
        ' total grade. ALL_OR carries the per-assessment grade and SeparateGradeName. Columns a
        ' variant lacks are filled with empty strings, so all three expose the names StrSql
        ' selects from Q5.
        If chkbSeparate.Checked Then
            If rbPTor.Checked Or rbPPTand.Checked Then
                pType = "PT_OR"
                ' The total grade is inner-joined, so final-mark rows without a TotalGradeId drop
                ' out. The PT and PT+internal grades are left-joined, and the internal grade is
                ' reached by a RIGHT JOIN, so a missing grade id leaves the name empty instead of
                ' dropping the row.
                strTemp = "SELECT USAPeriodicAssessmentFinal.CourseSubjectId AS CStudId, USAGradeMaster_3.GradeName AS PTGrade, USAGradeMaster_2.GradeName AS InternalGrade, " &
                        "USAGradeMaster_1.GradeName AS PTInternalGrade, USAGradeMaster.GradeName AS TotalGrade, USAPeriodicAssessmentFinal.TermId AS TId, " &
                        "USAPeriodicAssessmentFinal.PeriodicAssessmentId AS PAId, USAPeriodicAssessment.PeriodicAssessment, """" AS Grade, """" AS SeparateGradeName, " &
                        "USAPeriodicAssessmentFinalMark.AdmissionNo AS TrailAdmissionNo, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMark),"""",USAPeriodicAssessmentFinalMark.TotalMark)) AS TotalMark, " &
                        "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMarkInPer),"""",USAPeriodicAssessmentFinalMark.TotalMarkInPer)) AS TotalMarkInPer, " &
                        "CStr(IIf(IsNull(PTMark),"""",PTMark)) AS PTMark1, CStr(IIf(IsNull(PTMarkInPer),"""",PTMarkInPer)) AS PTMarkInPer1, USAPeriodicAssessmentFinalMark.PTGradeId, " &
                        "CStr(IIf(IsNull(InternalMark),"""",InternalMark)) AS InternalMark1, CStr(IIf(IsNull(InternalMarkInPer),"""",InternalMarkInPer)) AS InternalMarkInPer1, " &
                        "CStr(IIf(IsNull(InternalMaxMark),"""",InternalMaxMark)) AS InternalMaxMark1, USAPeriodicAssessmentFinalMark.InternalGradeId, " &
                        "USAPeriodicAssessmentFinalMark.PTInternalGradeId, CStr(IIf(IsNull(TotalMaxMark),"""",TotalMaxMark)) AS TotalMaxMark1, USAPeriodicAssessmentFinalMark.TotalGradeId, " &
                        "USAPeriodicAssessmentFinalMarkDet.AssessmentId AS AssessId, USAAssessmentMaster.AssessmentShort, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.Mark),"""",USAPeriodicAssessmentFinalMarkDet.Mark)) AS Mark, " &
                        "CStr(IIf(IsNull(PTMaxMark),"""",PTMaxMark)) AS PTMaxMark1, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.MarkInPer),"""",USAPeriodicAssessmentFinalMarkDet.MarkInPer)) AS MarkInPer, " &
                        "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.MaxMark),"""",USAPeriodicAssessmentFinalMarkDet.MaxMark)) AS MaxMark, USACourseSubjectAssessment.AssessmentOrder
                                 FROM (((USAPeriodicAssessment INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USAPeriodicAssessment.PeriodicAssessmentId = USAPeriodicAssessmentFinal.PeriodicAssessmentId) INNER JOIN (USAGradeMaster AS USAGradeMaster_2 RIGHT JOIN (((USAGradeMaster INNER JOIN USAPeriodicAssessmentFinalMark ON USAGradeMaster.GradeId = USAPeriodicAssessmentFinalMark.TotalGradeId) LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAPeriodicAssessmentFinalMark.PTInternalGradeId = USAGradeMaster_1.GradeId) LEFT JOIN USAGradeMaster AS USAGradeMaster_3 ON USAPeriodicAssessmentFinalMark.PTGradeId = USAGradeMaster_3.GradeId) ON USAGradeMaster_2.GradeId = USAPeriodicAssessmentFinalMark.InternalGradeId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN (USAAssessmentMaster INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAAssessmentMaster.AssessmentId = USAPeriodicAssessmentFinalMarkDet.AssessmentId) ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USACourseSubjectAssessment ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)
                                 WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & cboPeriodicalAssessment.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))
                                 ORDER BY USACourseSubjectAssessment.AssessmentOrder"
            ElseIf rbAllAnd.Checked Or rbPPTor.Checked Then
                ' Chosen by rbAllAnd in the old scheme or rbPPTor in the new one. Only the total
                ' grade name is real; the other grade and internal columns are empty strings.
                pType = "ALL_AND"
                strTemp = "SELECT USAPeriodicAssessmentFinal.CourseSubjectId AS CStudId, USAGradeMaster.GradeName AS TotalGrade, USAPeriodicAssessmentFinal.TermId AS TId, USAPeriodicAssessmentFinal.PeriodicAssessmentId AS PAId, " &
                        "USAPeriodicAssessment.PeriodicAssessment, """" AS Grade, """" AS SeparateGradeName, """" AS PTGrade, """" AS PTInternalGrade, " &
                        """"" AS InternalGrade, """" AS InternalMarkInPer1, """" AS InternalMark1, """" AS InternalMaxMark1, """" AS PTMarkInPer1, USAPeriodicAssessmentFinalMark.AdmissionNo AS TrailAdmissionNo, " &
                        "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMark),"""",USAPeriodicAssessmentFinalMark.TotalMark)) AS TotalMark, " &
                        "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMarkInPer),"""",USAPeriodicAssessmentFinalMark.TotalMarkInPer)) AS TotalMarkInPer, " &
                        "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMaxMark),"""",USAPeriodicAssessmentFinalMark.TotalMaxMark)) AS TotalMaxMark1, USAPeriodicAssessmentFinalMark.TotalGradeId, " &
                        "USAPeriodicAssessmentFinalMarkDet.AssessmentId AS AssessId, USAAssessmentMaster.AssessmentShort, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.Mark),"""",USAPeriodicAssessmentFinalMarkDet.Mark)) AS Mark, " &
                        "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.MarkInPer),"""",USAPeriodicAssessmentFinalMarkDet.MarkInPer)) AS MarkInPer, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.MaxMark),"""",USAPeriodicAssessmentFinalMarkDet.MaxMark)) AS MaxMark, USACourseSubjectAssessment.AssessmentOrder
                            FROM (((USAPeriodicAssessment INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USAPeriodicAssessment.PeriodicAssessmentId = USAPeriodicAssessmentFinal.PeriodicAssessmentId) INNER JOIN (USAGradeMaster INNER JOIN USAPeriodicAssessmentFinalMark ON USAGradeMaster.GradeId = USAPeriodicAssessmentFinalMark.TotalGradeId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN (USAAssessmentMaster INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAAssessmentMaster.AssessmentId = USAPeriodicAssessmentFinalMarkDet.AssessmentId) ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USACourseSubjectAssessment ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)
                            WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicAssessment.PeriodicAssessmentId)=" & cboPeriodicalAssessment.SelectedValue & "))
                            ORDER BY USACourseSubjectAssessment.AssessmentOrder"
            Else

                ' Reached when separate is ticked but neither rule above matches, which covers
                ' rbAllOR.
                pType = "ALL_OR"
                ' The RIGHT JOIN from USAGradeMaster onto the detail rows keeps each assessment
                ' mark even when it has no GradeId. SeparateGradeId is left-joined for the same
                ' reason.
                strTemp = "SELECT USAPeriodicAssessmentFinal.CourseSubjectId AS CStudId, USAGradeMaster.GradeName AS Grade, USAPeriodicAssessmentFinal.TermId AS TId, " &
                                "USAGradeMaster_1.GradeName AS SeparateGradeName, USAPeriodicAssessmentFinal.PeriodicAssessmentId AS PAId, USAPeriodicAssessment.PeriodicAssessment, USAPeriodicAssessmentFinalMark.AdmissionNo AS TrailAdmissionNo, " &
                                "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMark),"""",USAPeriodicAssessmentFinalMark.TotalMark)) AS TotalMark, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMaxMark),"""",USAPeriodicAssessmentFinalMark.TotalMaxMark)) AS TotalMaxMark1, " &
                                "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMarkInPer),"""",USAPeriodicAssessmentFinalMark.TotalMarkInPer)) AS TotalMarkInPer, USAPeriodicAssessmentFinalMark.TotalGradeId, USAPeriodicAssessmentFinalMarkDet.AssessmentId AS AssessId, " &
                                "USAAssessmentMaster.AssessmentShort, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.Mark),"""",USAPeriodicAssessmentFinalMarkDet.Mark)) AS Mark, " &
                                "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.MarkInPer),"""",USAPeriodicAssessmentFinalMarkDet.MarkInPer)) AS MarkInPer, " &
                                "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.MaxMark),"""",USAPeriodicAssessmentFinalMarkDet.MaxMark)) AS MaxMark, """" AS PTGrade, """" AS PTInternalGrade, """" AS InternalGrade, " &
                                """"" AS TotalGrade, """" AS InternalMark1, """" AS InternalMarkInPer1, """" AS InternalMaxMark1, """" AS PTMarkInPer1, USACourseSubjectAssessment.AssessmentOrder
                                    FROM (((USAPeriodicAssessment INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USAPeriodicAssessment.PeriodicAssessmentId = USAPeriodicAssessmentFinal.PeriodicAssessmentId) INNER JOIN (USAPeriodicAssessmentFinalMark LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAPeriodicAssessmentFinalMark.SeparateGradeId = USAGradeMaster_1.GradeId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN (USAAssessmentMaster INNER JOIN (USAGradeMaster RIGHT JOIN USAPeriodicAssessmentFinalMarkDet ON USAGradeMaster.GradeId = USAPeriodicAssessmentFinalMarkDet.GradeId) ON USAAssessmentMaster.AssessmentId = USAPeriodicAssessmentFinalMarkDet.AssessmentId) ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USACourseSubjectAssessment ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)
                                    WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & cboPeriodicalAssessment.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))
                                    ORDER BY USACourseSubjectAssessment.AssessmentOrder"
            End If
        Else
            ' Only this path sets shwInReport to "YES"; pType stays empty, and both values reach
            ' the report as parameters.
            shwInReport = "YES"
            ' Same columns and joins as the ALL_AND query; the two cases differ only in pType and
            ' shwInReport.
            strTemp = "SELECT USAPeriodicAssessmentFinal.CourseSubjectId AS CStudId, USAGradeMaster.GradeName AS TotalGrade, " &
                        "USAPeriodicAssessmentFinal.TermId AS TId, USAPeriodicAssessmentFinal.PeriodicAssessmentId AS PAId, USAPeriodicAssessment.PeriodicAssessment, " &
                        """"" AS Grade, """" AS SeparateGradeName, """" AS PTGrade, """" AS PTInternalGrade, """" AS InternalGrade, """" AS InternalMarkInPer1, " &
                        """"" AS InternalMaxMark1, """" AS PTMarkInPer1, """" AS InternalMark1, USAPeriodicAssessmentFinalMark.AdmissionNo AS TrailAdmissionNo, " &
                        "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMark),"""", " &
                        "USAPeriodicAssessmentFinalMark.TotalMark)) AS TotalMark, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMarkInPer), " &
                        """"",USAPeriodicAssessmentFinalMark.TotalMarkInPer)) AS TotalMarkInPer, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMark.TotalMaxMark)," &
                        """"", " &
                        "USAPeriodicAssessmentFinalMark.TotalMaxMark)) AS TotalMaxMark1, USAPeriodicAssessmentFinalMark.TotalGradeId, " &
                        "USAPeriodicAssessmentFinalMarkDet.AssessmentId AS AssessId, USAAssessmentMaster.AssessmentShort, " &
                        "CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.Mark),"""", " &
                        "USAPeriodicAssessmentFinalMarkDet.Mark)) AS Mark, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.MarkInPer),"""", " &
                        "USAPeriodicAssessmentFinalMarkDet.MarkInPer)) AS MarkInPer, CStr(IIf(IsNull(USAPeriodicAssessmentFinalMarkDet.MaxMark)," &
                        """"", " &
                        "USAPeriodicAssessmentFinalMarkDet.MaxMark)) AS MaxMark,USACourseSubjectAssessment.AssessmentOrder
                                FROM (((USAPeriodicAssessment INNER JOIN ((USACoursePart " &
                        "INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                        "INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) " &
                        "ON USAPeriodicAssessment.PeriodicAssessmentId = USAPeriodicAssessmentFinal.PeriodicAssessmentId) " &
                        "INNER JOIN (USAGradeMaster INNER JOIN USAPeriodicAssessmentFinalMark ON USAGradeMaster.GradeId = " &
                        "USAPeriodicAssessmentFinalMark.TotalGradeId) ON USAPeriodicAssessmentFinal.PAFinalId = " &
                        "USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN (USAAssessmentMaster " &
                        "INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAAssessmentMaster.AssessmentId = " &
                        "USAPeriodicAssessmentFinalMarkDet.AssessmentId) ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = " &
                        "USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) " &
                        "INNER JOIN USACourseSubjectAssessment ON (USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " &
                        "AND (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)
                                WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") " &
                        "AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicAssessment.PeriodicAssessmentId)=" & cboPeriodicalAssessment.SelectedValue & "))
                                ORDER BY USACourseSubjectAssessment.AssessmentOrder"
        End If
        ' Q1 lists each trial configured for the course, assessment, term and part, with subject,
        ' maximum mark and ConvertFunction. Joining it to the division's students gives one row
        ' per student and trial. B holds the entered trial marks for the term; the LEFT JOIN keeps
        ' students with no entry, whose TrialMark is Null. When B.Attendance is "A", the quoted
        ' charAbsent replaces the mark.
        strPeidicalAssessment = "SELECT A.*, " &
                                "IIf(B.Attendance=""A""," & mdlGeneral.strSQL(charAbsent) & ",B.TrialMark)As TrialMark " &
                                "FROM (SELECT Students.AdmissionNo, Q1.CourseSubjectTrialId, Q1.SubjectName,Q1.TrialId, Q1.TrialName, " &
                                "Q1.MaxMark, Q1.ConvertFunction, Q1.CourseSubjectId, Q1.AssessmentId,Q1.PeriodicAssessmentId
                        FROM (SELECT USACourseSubjectTrial.CourseSubjectTrialId, USACoursePeriodicAssessment.CourseId, " &
                                "USASubjectMaster.SubjectName,USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, " &
                                "USACourseSubjectTrial.MaxMark, USACoursePeriodicAssessmentDet.ConvertFunction, USACourseSubjectAssessment.CourseSubjectId, " &
                                "USACoursePeriodicAssessment.AssessmentId,USACoursePeriodicAssessment.PeriodicAssessmentId
                        FROM USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN " &
                                "(((((USACoursePeriodicAssessment INNER JOIN USACoursePart ON USACoursePeriodicAssessment.CourseId = " &
                                "USACoursePart.CourseId) INNER JOIN USACourseSubjectTrial ON USACoursePeriodicAssessment.TermId = " &
                                "USACourseSubjectTrial.TermId) INNER JOIN USACourseSubjectAssessment ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                                "USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACoursePeriodicAssessment.AssessmentId = " &
                                "USACourseSubjectAssessment.AssessmentId)) INNER JOIN USACoursePeriodicAssessmentDet ON (USACoursePeriodicAssessment.CoursePeriodicId = " &
                                "USACoursePeriodicAssessmentDet.CoursePeriodicId) AND (USACourseSubjectTrial.TrialId = " &
                                "USACoursePeriodicAssessmentDet.TrialId)) INNER JOIN USACourseSubject ON (USACourseSubject.CourseSubjectId = " &
                                "USACourseSubjectAssessment.CourseSubjectId) AND (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)) ON USASubjectMaster.SubjectId = " &
                                "USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACoursePeriodicAssessmentDet.TrialId
                        WHERE (((USACoursePeriodicAssessment.CourseId)= " & cboCourse.SelectedValue & ") AND " &
                                "((USACoursePeriodicAssessment.PeriodicAssessmentId)= " & cboPeriodicalAssessment.SelectedValue & ") AND " &
                                "((USACoursePeriodicAssessment.TermId)=" & cboTerm.SelectedValue & ") AND " &
                                "((USACoursePart.PartId)= " & gcnstPart1Id & ")) )  " &
                                "AS Q1 INNER JOIN Students ON Q1.CourseId = Students.CourseId
                        WHERE (((Students.DivisionId)=" & cboDivison.SelectedValue & "))
                        ) AS A " &
                         "LEFT JOIN ( SELECT USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntryDet.AdmissionNo,CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, USATrialMarkEntryDet.Attendance
                        FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                        WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))) " &
                        "AS B ON A.CourseSubjectTrialId = B.CourseSubjectTrialId AND A.AdmissionNo = B.AdmissionNo"

        ' For -9999 and -9998 the subject filter is the IN list from cboSubject.Tag, so a Tag of
        ' "5,8,11" gives "Q4.CourseSubjectId in (5,8,11 )". Any other value filters on the single
        ' selected CourseSubjectId.
        If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
            ' Because the WHERE clause tests Q5.TId, Q4 rows that found no final-mark row in Q5
            ' are dropped here. The student join below brings those students back without marks.
            StrSql = "SELECt Q4.AdmissionNo, Q4.SubjectName,Q4.TrialId, Q4.TrialName, Q4.MaxMark As TrialMaxMark, Q4.ConvertFunction, Q4.CourseSubjectId, Q4.AssessmentId,Q4.TrialMark,
                            Q5.Grade, Q5.SeparateGradeName,Q5.AssessId,Q4.PeriodicAssessmentId, Q5.PeriodicAssessment,Q5.TotalMaxMark1,Q5.TotalMark,Q5.TotalMarkInPer, Q5.TotalGradeId, Q5.AssessmentShort, Q5.Mark, Q5.MarkInPer, Q5.MaxMark ,Q5.TId,Q5.PTGrade,Q5.PTInternalGrade,Q5.InternalGrade,Q5.TotalGrade,Q5.TotalMarkInPer,Q5.InternalMark1,Q5.InternalMarkInPer1,Q5.InternalMaxMark1,Q5.PTMarkInPer1,Q5.MarkInPer,Q5.Mark,Q5.AssessmentOrder from ( " & strPeidicalAssessment & ") As Q4 Left Join(" & strTemp & " )AS Q5 ON  Q4.ADMISSIONNO = Q5.TrailAdmissionNo AND Q4.CourseSubjectId = Q5.CStudId   AND Q4.AssessmentId = Q5.AssessId
                            WHERE Q4.CourseSubjectId in (" & cboSubject.Tag & " ) AND Q5.TId=" & cboTerm.SelectedValue & "AND Q4.PeriodicAssessmentId = " & cboPeriodicalAssessment.SelectedValue & " ORDER BY Q5.AssessmentOrder"
        Else
            StrSql = "SELECt Q4.AdmissionNo, Q4.SubjectName,Q4.TrialId, Q4.TrialName, Q4.MaxMark As TrialMaxMark, Q4.ConvertFunction, Q4.CourseSubjectId, Q4.AssessmentId,Q4.TrialMark,
                            Q5.Grade, Q5.SeparateGradeName,Q5.AssessId,Q4.PeriodicAssessmentId, Q5.PeriodicAssessment,Q5.TotalMaxMark1,Q5.TotalMark,Q5.TotalMarkInPer, Q5.TotalGradeId, Q5.AssessmentShort, Q5.Mark, Q5.MarkInPer, Q5.MaxMark ,Q5.TId,Q5.PTGrade,Q5.PTInternalGrade,Q5.InternalGrade,Q5.TotalGrade,Q5.TotalMarkInPer,Q5.InternalMark1,Q5.InternalMarkInPer1,Q5.InternalMaxMark1,Q5.PTMarkInPer1,Q5.MarkInPer,Q5.Mark,Q5.AssessmentOrder from ( " & strPeidicalAssessment & ") As Q4 Left Join(" & strTemp & " )AS Q5 ON  Q4.ADMISSIONNO = Q5.TrailAdmissionNo AND Q4.CourseSubjectId = Q5.CStudId   AND Q4.AssessmentId = Q5.AssessId
                            WHERE Q4.CourseSubjectId=" & cboSubject.SelectedValue & " AND Q5.TId=" & cboTerm.SelectedValue & "AND Q4.PeriodicAssessmentId = " & cboPeriodicalAssessment.SelectedValue & " ORDER BY Q5.AssessmentOrder"
        End If

        ' When this first query returns nothing, the message is shown and no student-level query
        ' runs.
        dt = getDataTable(StrSql, conSchool)
        If dt.Rows.Count > 0 Then
            ' P1 is every student of the course and division; P2 is the mark query above. The LEFT
            ' JOIN keeps students with no marks, and the aliases CStudId, PAssessmentId and
            ' PPeriodicAssessmentId are the column names of the table bound below.
            StrSql = "SELECT P1.AdmissionNo As SAdmissionNo,P1.ClassNo, P1.Name, P1.AdmissionNoActual," &
                     "P2.AdmissionNo, P2.SubjectName,
                        P2.TrialId, P2.TrialName, P2.TrialMaxMark, P2.ConvertFunction, P2.CourseSubjectId As CStudId, " &
                        "P2.AssessmentId,P2.TrialMark,
                        P2.Grade, P2.SeparateGradeName,P2.AssessId as PAssessmentId,P2.PeriodicAssessmentId As PPeriodicAssessmentId, " &
                        "P2.PeriodicAssessment,
                        P2.TotalMaxMark1,P2.TotalMark,P2.TotalMarkInPer, P2.TotalGradeId, P2.AssessmentShort, P2.Mark, P2.MarkInPer, " &
                        "P2.MaxMark As MaxMark,P2.TId,
                        P2.PTGrade,P2.PTInternalGrade,P2.InternalGrade,P2.TotalGrade,P2.InternalMark1,P2.InternalMarkInPer1,P2.InternalMaxMark1," &
                        "P2.PTMarkInPer1,P2.MarkInPer,P2.Mark,P2.AssessmentOrder
                        FROM " &
                        "(SELECT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.AdmissionNoActual FROM Students WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID)=" & cboDivison.SelectedValue & "))) " &
                        "P1 LEFT JOIN (" & StrSql & ") P2 ON P1.AdmissionNo=P2.AdmissionNo ORDER BY P2.AssessmentOrder"
            dt = getDataTable(StrSql, conSchool)
            If dt.Rows.Count > 0 Then
                rptviewerPeridicalAssessment.Visible = True
                ' A local report matches data sources by name, so this name has to equal the
                ' dataset name in the rdlc file.
                datasource1.Name = "dsPeriodicalAssessmentRpt"
                datasource1.Value = dt
                ' Clearing first stops a data source from an earlier View staying attached next to
                ' the new one.
                rptviewerPeridicalAssessment.LocalReport.DataSources.Clear()
                rptviewerPeridicalAssessment.LocalReport.ReportPath = reportPath & "rdlcPeriodicalAsssessment.rdlc"
                rptviewerPeridicalAssessment.LocalReport.DataSources.Add(datasource1)
                ' RptCaption2 stays empty unless the assessment combo's value differs from -9999.
                RptCaption = "Division   : " & cboDivison.Text & "    Term : " & cboTerm.Text
                If cboPeriodicalAssessment.SelectedValue <> -9999 Then
                    RptCaption2 = "Periodic Assessment : " & cboPeriodicalAssessment.Text
                End If
                ' SetParameters needs each name to be a parameter defined in the rdlc, and throws
                ' otherwise.
                Dim strSch As ReportParameter = New ReportParameter("strSchool", gSchoolFirstName & " " & gSchoolSecondName)
                Dim strplace As ReportParameter = New ReportParameter("strPlace", gSchoolPlace)
                Dim strCaption1 As ReportParameter = New ReportParameter("strDivision", RptCaption)

                Dim strAssessment As ReportParameter = New ReportParameter("strPeriodicAssessmnt", RptCaption2)
                Dim strSeparate As ReportParameter = New ReportParameter("strseparate", shwInReport)
                Dim strParaRadioOption As ReportParameter = New ReportParameter("strParaRadioOption", pType)
                Dim strShowAdn As ReportParameter = New ReportParameter("strAdmissionNo", showAdn)
                Dim strRadioOption As ReportParameter = New ReportParameter("strRbOption", pType)
                ' The Boolean becomes the text "True" or "False" when passed as the parameter
                ' value.
                Dim strNewTabulation As ReportParameter = New ReportParameter("strNewTabulation", newTabulation)
                rptviewerPeridicalAssessment.LocalReport.SetParameters(New ReportParameter() {strSch, strCaption1, strShowAdn, strAssessment, strplace, strSeparate, strRadioOption, strNewTabulation})
                rptviewerPeridicalAssessment.RefreshReport()
                rptviewerPeridicalAssessment.Visible = True
                ' Settings are saved only after a report is shown, so a run with no data leaves
                ' the previously saved choices unchanged.
                saveForm_Settings()
            Else
                uMsgE("No Data for Specified Condition")
                rptviewerPeridicalAssessment.Visible = False
            End If
        Else
            uMsgE("No Data for Specified Condition")
            rptviewerPeridicalAssessment.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Lists the divisions of the chosen course in SlOrder. Without a course the "where 1=2" source
    ''' leaves the list with no divisions.
    ''' </summary>
    Private Sub fillDivision()
        cboDivison.DataSource = Nothing
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue,
                       cboDivison, conSchool, , , True, , , "2", "Asc", "SlOrder")
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2",
                       cboDivison, conSchool, , , True, , , "2", "Asc", "SlOrder")
        End If

    End Sub

    ''' <summary>
    ''' Offers only the terms that have trials configured for some subject assessment of the course,
    ''' ordered by TermOrder. DISTINCT collapses the one row per trial into one row per term.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName",
                  "USACoursePart INNER JOIN (USACourseSubject INNER JOIN " &
                  "(USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON " &
                  "USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                  "USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                  "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm,
                  conSchool, , , True, , , "2", "Asc", "USATermMaster.TermOrder")
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName",
                           "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = " &
                           "USACourseSubjectTrial.TermId Where 1=2", cboTerm,
                  conSchool, , , True, , , "2", "Asc", "USATermMaster.TermOrder")

        End If
    End Sub

    ''' <summary>
    ''' Needs both a course and a term. USACoursePeriodicAssessment holds one row per assessment of
    ''' a periodic assessment (see periodicAssContainsPtNbSe), so DISTINCT lists each periodic
    ''' assessment once.
    ''' </summary>
    Private Sub fillPeriodicalAssessment()
        cboPeriodicalAssessment.DataSource = Nothing
        cboPeriodicalAssessment.Items.Clear()
        Dim StrSql As String
        If cboTerm.SelectedValue = -99999 Or cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("PeriodicAssessmentId", "PeriodicAssessment",
                       "USAPeriodicAssessment WHERE 1=2",
                       cboPeriodicalAssessment, conSchool, , , True, , , "2")
        Else
            StrSql = " USACoursePeriodicAssessment INNER JOIN USAPeriodicAssessment " &
                         "On USACoursePeriodicAssessment.PeriodicAssessmentId = " &
                         "USAPeriodicAssessment.PeriodicAssessmentId  WHERE " &
                         "USACoursePeriodicAssessment.CourseId =" & cboCourse.SelectedValue & " And USACoursePeriodicAssessment.TermId =" & cboTerm.SelectedValue
            ucboFillBySort("DISTINCT USAPeriodicAssessment.PeriodicAssessmentId", "PeriodicAssessment", StrSql,
                       cboPeriodicalAssessment, conSchool, , , True, , , "2")
        End If
    End Sub

    ''' <summary>
    ''' Binds every combo to a source with "1=2", so each starts with no data rows. DataSource is
    ''' set to Nothing first so the fill can bind again.
    ''' </summary>
    Private Sub initCombo(Optional wMsg As String = "")

        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool,
                   , , True, , , "2", "Asc", "CourseOrder")

        cboDivison.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivison, conSchool,
                   , , True, , , "2", "Asc", "SlOrder")

        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", "USATermMaster.TermName",
            "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = " &
            "USACourseSubjectTrial.TermId Where 1=2", cboTerm,
            conSchool, , , True, , , "2", "Asc", "USATermMaster.TermOrder")

        cboPeriodicalAssessment.DataSource = Nothing
        ucboFillBySort("USAPeriodicAssessment.PeriodicAssessmentId", "PeriodicAssessment",
                   "USAPeriodicAssessment where 1=2",
                   cboPeriodicalAssessment, conSchool, , , True, , , "2")

        cboSubject.DataSource = Nothing
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject,
                       conSchool, , , True, , , "2")

    End Sub

    ''' <summary>
    ''' Checks the combos in screen order, focuses the first one still at -99999 and names it in a
    ''' message. Only a full selection lets btnView_Click build the report.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgI("Select Course")
            Return False
        ElseIf cboDivison.SelectedValue = -99999 Then
            cboDivison.Select()
            uMsgI("Select Divison")
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgI("Select Term")
            Return False
        ElseIf cboPeriodicalAssessment.SelectedValue = -99999 Then
            cboPeriodicalAssessment.Select()
            uMsgI("Select Periodic Assessment Group")
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            cboSubject.Select()
            uMsgI("Select Subject")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Called from the Load path after the preselected assessment is set. A real assessment defers
    ''' to isPromotionBased; otherwise separate grades are ticked and rbAllOR becomes the enabled
    ''' default.
    ''' </summary>
    Private Sub peridicalAssessmentChange()
        If cboPeriodicalAssessment.SelectedValue <> -99999 And cboPeriodicalAssessment.SelectedValue <> Nothing Then
            isPromotionBased(cboPeriodicalAssessment.SelectedValue)
        Else
            chkbSeparate.Checked = True
            chkbSeparate.Enabled = True
            If chkbSeparate.Checked = True Then
                rbAllOR.Enabled = True
                rbAllOR.Checked = True
                rbPTor.Enabled = True
                rbAllAnd.Enabled = True
            Else
                rbAllOR.Enabled = False
                rbPTor.Enabled = False
                rbAllAnd.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills cboSubject.Tag with the subject ids viewReport filters by. For -9999 it joins the Id
    ''' column of each combo row from index 2, for example 5, 8, 11 giving "5,8,11". For -9998 it
    ''' takes the custom list from customCourseId, and otherwise the single selected value.
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            For i = 2 To cboSubject.Items.Count - 1
                If i = 2 Then
                    Dim rowView1 As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    cboSubject.Tag = rowView1("Id").ToString()
                Else
                    Dim rowView1 As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    cboSubject.Tag += "," & rowView1("Id").ToString()
                End If
            Next
        ElseIf cboSubject.SelectedValue = -9998 Then
            cboSubject.Tag = customCourseId
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' A course with a USATabulationMethod row for gls2019AcademicYr uses the new scheme.
    ''' ExecuteScalar returns Nothing when the query finds no row.
    ''' </summary>
    Private Sub newTabulationUsedCourses()
        Dim StrSql As String
        StrSql = "SELECT 1 FROM USATabulationMethod WHERE TabulationYear=" & mdlGeneral.strSQL(gls2019AcademicYr) & " And CourseId=" & cboCourse.SelectedValue
        If New OleDb.OleDbCommand(StrSql, conSchool).ExecuteScalar() IsNot Nothing Then
            newTabulation = True
        Else
            newTabulation = False
        End If
        ' Shows the radio pair for the scheme, hides the other set, and leaves the shown radios
        ' disabled and unchecked until an assessment is chosen.
        If newTabulation Then
            uVisibleControls(True, rbPPTand, rbPPTor)
            uVisibleControls(False, rbPTor, rbAllAnd, rbAllOR)
            uEnableControls(False, rbPPTand, rbPPTor)
            rbPPTand.Checked = False
            rbPPTor.Checked = False
        Else
            uVisibleControls(False, rbPPTand, rbPPTor)
            uVisibleControls(True, rbPTor, rbAllAnd, rbAllOR)
            uEnableControls(False, rbPTor, rbAllAnd, rbAllOR)
            rbPTor.Checked = False
            rbAllAnd.Checked = False
            rbAllOR.Checked = False
        End If
        ' When this changes the check state, chkbSeperate_CheckedChanged runs and clears the
        ' radios of the current scheme.
        chkbSeparate.Checked = False
    End Sub

    ''' <summary>
    ''' Enables separate grades only when the course, term and assessment have rows for all three of
    ''' gcnstPeriodicalTestId, gcnstNoteBookSubmissionId and gcnstSubjectEnrichmentActivityId. It
    ''' then restores the last saved separate and radio choices, falling back to rbPTor when none
    ''' was saved as checked.
    ''' </summary>
    Private Sub periodicAssContainsPtNbSe()
        Dim dt As New DataTable
        Dim ptRows() As DataRow
        Dim nbRows() As DataRow
        Dim seRows() As DataRow
        Dim bothPresent As Boolean = False
        dt = getDataTable("SELECT * FROM USACoursePeriodicAssessment WHERE CourseId=" & cboCourse.SelectedValue & " AND TermId=" &
                          cboTerm.SelectedValue & " AND PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " ", conSchool)
        If dt.Rows.Count > 0 Then
            ptRows = dt.Select("AssessmentId=" & gcnstPeriodicalTestId)
            nbRows = dt.Select("AssessmentId=" & gcnstNoteBookSubmissionId)
            seRows = dt.Select("AssessmentId=" & gcnstSubjectEnrichmentActivityId)
            If (ptRows.Length > 0 And nbRows.Length > 0 And seRows.Length > 0) Then
                bothPresent = True
            End If
        End If
        If bothPresent = False Then
            chkbSeparate.Enabled = False
            chkbSeparate.Checked = False
            rbAllOR.Checked = False
            rbAllAnd.Checked = False
            rbPTor.Checked = False
        Else
            chkbSeparate.Enabled = True
            ' A change of state here runs chkbSeperate_CheckedChanged, which loads the same radio
            ' settings; the lines below then load them again and enable the radios.
            chkbSeparate.Checked = CBool(getFormSettings(Me.Name, "ChkSeparateOld", conReg))
            If chkbSeparate.Checked Then
                rbAllOR.Checked = CBool(getFormSettings(Me.Name, "PT/NB/SE", conReg))
                rbAllAnd.Checked = CBool(getFormSettings(Me.Name, "PT+NB+SE", conReg))
                rbPTor.Checked = CBool(getFormSettings(Me.Name, "PT/NB+SE", conReg))
                uEnableControls(True, rbAllOR, rbAllAnd, rbPTor)
                If rbAllOR.Checked = False And rbAllAnd.Checked = False And rbPTor.Checked = False Then
                    rbPTor.Checked = True
                End If
            Else
                uEnableControls(False, rbAllOR, rbAllAnd, rbPTor)
            End If
        End If
    End Sub

    ''' <summary>
    ''' New-scheme version of periodicAssContainsPtNbSe. It needs rows for the four ids
    ''' gcnstPenPaperTestId, gcnstMultipleAssessmentId, gcnstSubjectEnrichmentActivityId and
    ''' gcnstPortfolioId, restores the ChkSeparateNew and PPT radio settings, and falls back to
    ''' rbPPTor.
    ''' </summary>
    Private Sub periodicAssContainsPpt_Ma_Pf_Se()
        Dim dt As New DataTable
        Dim pttRows() As DataRow
        Dim maRows() As DataRow
        Dim pfRows() As DataRow
        Dim seRows() As DataRow
        Dim bothPresent As Boolean = False
        dt = getDataTable("SELECT * FROM USACoursePeriodicAssessment WHERE CourseId=" & cboCourse.SelectedValue & " AND TermId=" &
                          cboTerm.SelectedValue & " AND PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " ", conSchool)
        If dt.Rows.Count > 0 Then
            pttRows = dt.Select("AssessmentId=" & gcnstPenPaperTestId)
            maRows = dt.Select("AssessmentId=" & gcnstMultipleAssessmentId)
            seRows = dt.Select("AssessmentId=" & gcnstSubjectEnrichmentActivityId)
            pfRows = dt.Select("AssessmentId=" & gcnstPortfolioId)
            If (pttRows.Length > 0 And maRows.Length > 0 And seRows.Length > 0 And pfRows.Length > 0) Then
                bothPresent = True
            End If
        End If
        If bothPresent = False Then
            chkbSeparate.Enabled = False
            chkbSeparate.Checked = False
        Else
            chkbSeparate.Enabled = True
            chkbSeparate.Checked = CBool(getFormSettings(Me.Name, "ChkSeparateNew", conReg))
            If chkbSeparate.Checked Then
                rbPPTand.Enabled = True
                rbPPTor.Enabled = True
                rbPPTand.Checked = CBool(getFormSettings(Me.Name, "PPT/MA+PF+SE", conReg))
                rbPPTor.Checked = CBool(getFormSettings(Me.Name, "PPT+MA+PF+SE", conReg))
                If rbPPTand.Checked = False And rbPPTor.Checked = False Then
                    rbPPTor.Checked = True
                End If
            Else
                rbPPTand.Enabled = False
                rbPPTor.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' After init, a caller's preselection is applied in dependency order. Each fill reads the
    ''' selection before it: fillTerm uses the course, fillPeriodicalAssessment the term, and
    ''' fillSubject the course. Errors go to errorTrap, and the viewers are refreshed either way.
    ''' </summary>
    Private Sub frmPeriodicalAssessmentRpt_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            init()
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"

            If otherForm = True Then
                cboCourse.SelectedValue = CInt(cId)
                fillDivision()
                fillTerm()
                cboTerm.SelectedValue = CInt(tId)
                fillPeriodicalAssessment()
                cboPeriodicalAssessment.SelectedValue = CInt(pId)
                peridicalAssessmentChange()
                fillSubject()
                ' An sId of -9999 leaves the subject combo as fillSubject left it.
                If (sId <> -9999) Then
                    cboSubject.SelectedValue = CInt(sId)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
        rvToolRpt.RefreshReport()
        rptviewerPeridicalAssessment.RefreshReport()
    End Sub

    ''' <summary>
    ''' The cascade runs only while cboCourse is the active control, so changes raised while another
    ''' control has focus are ignored. The shown report is hidden because it no longer matches the
    ''' selection.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                    fillDivision()
                    fillSubject()
                    fillTerm()
                    fillPeriodicalAssessment()
                    rptviewerPeridicalAssessment.Visible = False
                    ' Runs after the lists are refilled and sets newTabulation and the visible
                    ' radio set for the new course, which the assessment handler relies on.
                    newTabulationUsedCourses()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivison_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDivison.SelectedIndexChanged
        Try
            rptviewerPeridicalAssessment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' When cboPart is active, refills terms and assessments and hides rvToolRpt.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As System.EventArgs)
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPart" Then
                    fillTerm()
                    fillPeriodicalAssessment()
                    rvToolRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            cboSubject.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Validation comes first because viewReport puts the combo values straight into its SQL text.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If Not isValidView() Then
                Exit Sub
            End If

            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"
            viewReport()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is reset on both the normal and the error path.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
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

    ''' <summary>
    ''' Enter (key value 13) moves focus along course, division, term, assessment, subject,
    ''' admission number, separate grades and finally the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboDivison.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub cboDivison_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboDivison.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboPeriodicalAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPeriodicalAssessment_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboPeriodicalAssessment.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Ticking restores the saved radio choice for the current scheme and enables that set, falling
    ''' back to rbPPTor or rbPTor when none was saved as checked. Unticking disables and clears that
    ''' set. Either way the shown report is hidden.
    ''' </summary>
    Private Sub chkbSeperate_CheckedChanged(sender As Object, e As EventArgs) Handles chkbSeparate.CheckedChanged
        Try
            If chkbSeparate.Checked = True Then
                If newTabulation Then
                    rbPPTand.Enabled = True
                    rbPPTor.Enabled = True
                    rbPPTand.Checked = CBool(getFormSettings(Me.Name, "PPT/MA+PF+SE", conReg))
                    rbPPTor.Checked = CBool(getFormSettings(Me.Name, "PPT+MA+PF+SE", conReg))
                    If rbPPTand.Checked = False And rbPPTor.Checked = False Then
                        rbPPTor.Checked = True
                    End If
                Else
                    rbAllOR.Checked = CBool(getFormSettings(Me.Name, "PT/NB/SE", conReg))
                    rbAllAnd.Checked = CBool(getFormSettings(Me.Name, "PT+NB+SE", conReg))
                    rbPTor.Checked = CBool(getFormSettings(Me.Name, "PT/NB+SE", conReg))
                    uEnableControls(True, rbAllOR, rbAllAnd, rbPTor)
                    If rbAllOR.Checked = False And rbAllAnd.Checked = False And rbPTor.Checked = False Then
                        rbPTor.Checked = True
                    End If

                End If
            Else
                If newTabulation Then
                    rbPPTand.Enabled = False
                    rbPPTor.Enabled = False
                    rbPPTor.Checked = False
                    rbPPTand.Checked = False
                Else
                    rbAllOR.Checked = False
                    rbAllOR.Enabled = False
                    rbAllAnd.Enabled = False
                    rbPTor.Enabled = False
                    rbAllAnd.Checked = False
                    rbPTor.Checked = False
                End If
            End If
            rptviewerPeridicalAssessment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Only a user change of the assessment runs this. newTabulation, set when the course was
    ''' picked, chooses which set of required assessment ids is checked.
    ''' </summary>
    Private Sub cboPeriodicalAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPeriodicalAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPeriodicalAssessment" Then
                    rptviewerPeridicalAssessment.Visible = False
                    If newTabulation Then
                        periodicAssContainsPpt_Ma_Pf_Se()
                    Else
                        periodicAssContainsPtNbSe()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' These radio handlers only hide the report, so the viewer never shows a layout other than the
    ''' selected one; View must be pressed again.
    ''' </summary>
    Private Sub rbAllOR_CheckedChanged(sender As Object, e As EventArgs) Handles rbAllOR.CheckedChanged
        Try
            rptviewerPeridicalAssessment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbPTor_CheckedChanged(sender As Object, e As EventArgs) Handles rbPTor.CheckedChanged
        Try
            rptviewerPeridicalAssessment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbAllAnd_CheckedChanged(sender As Object, e As EventArgs) Handles rbAllAnd.CheckedChanged
        Try
            rptviewerPeridicalAssessment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A user change of term refills the assessment list, which depends on both course and term.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    rptviewerPeridicalAssessment.Visible = False
                    fillPeriodicalAssessment()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Selecting -9998 opens the custom panel with the previously saved subjects ticked. Any other
    ''' subject closes the panel, re-enables the inputs and drops the saved custom row, so a later
    ''' -9998 starts empty.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        rptviewerPeridicalAssessment.Visible = False
                        ctrl = cboSubject

                        If cboSubject.SelectedValue = -9998 Then
                            ' Refreshes cboSubject.Tag from the saved custom ids before the list
                            ' is rebuilt.
                            getSubjectId()
                            listCheck(clscustomarray.Subject, cboSubject)
                            showSelectCustom(cboSubject)
                            cmbString = clscustomarray.Subject
                            cboSubject.Focus()
                        Else
                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If
                            PnlCustom.Visible = False
                            uEnableControls(True, cboCourse, cboDivison, cboTerm, cboPeriodicalAssessment, chkAdmission, GroupBox1, btnView)
                            contentDelete(clscustomarray.Subject)
                            cboSubject.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = 13 Then
                chkAdmission.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkbSeparate_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles chkbSeparate.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The admission-number choice takes effect on the next View, so the current report is hidden.
    ''' </summary>
    Private Sub chkAdmission_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdmission.CheckedChanged
        Try
            rptviewerPeridicalAssessment.Visible = False
            btnView.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkAdmission_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles chkAdmission.KeyDown
        Try
            If e.KeyValue = 13 Then
                chkbSeparate.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as btnCustomOK_Click_1.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs)
        Try
            customOKSave()
            If index > 0 Then
                If cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    customAdd(clscustomarray.Subject, strarray)
                    getSubjectId()
                End If
            Else
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    getSubjectId()
                End If
            End If
            ctrl.Focus()
            PnlCustom.Visible = False
            uEnableControls(True, cboCourse, cboDivison, cboTerm, cboPeriodicalAssessment, chkAdmission, GroupBox1, btnView)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the panel and re-enables the inputs. With no saved custom rows at all, the subject
    ''' combo goes back to -9999. When no row matches cmbString and the combo has no selection, the
    ''' subject row is dropped. The select-all box is unticked for the next opening.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        PnlCustom.Visible = False
        uEnableControls(True, cboCourse, cboDivison, cboTerm, cboPeriodicalAssessment, chkAdmission, GroupBox1, btnView)
        Dim subcheck As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    subcheck = 1
                End If
            Next
        Else
            cboSubject.SelectedValue = -9999
        End If

        If subcheck = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Subject Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Subject)
                End If
            End If
        End If
        chkCustomSelectAll.Checked = False
    End Sub

    Private Sub rbPPTand_CheckedChanged(sender As Object, e As EventArgs) Handles rbPPTand.CheckedChanged
        rptviewerPeridicalAssessment.Visible = False
    End Sub

    Private Sub rbPPTor_CheckedChanged(sender As Object, e As EventArgs) Handles rbPPTor.CheckedChanged
        rptviewerPeridicalAssessment.Visible = False
    End Sub

    ''' <summary>
    ''' Applies the select-all state to every list item, unless chkLod is 1 because
    ''' lstCustom_ItemCheck is only syncing the box. chkLod is put back to 0 either way.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged_1(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' With ticked items, the saved custom subject row is replaced and cboSubject.Tag rebuilt. With
    ''' none, the combo goes back to -9999 and the saved row is dropped, so no empty custom list
    ''' remains.
    ''' </summary>
    Private Sub btnCustomOK_Click_1(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            customOKSave()
            If index > 0 Then
                If cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    customAdd(clscustomarray.Subject, strarray)
                    getSubjectId()
                End If
            Else
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    getSubjectId()
                End If
            End If
            ctrl.Focus()
            PnlCustom.Visible = False
            uEnableControls(True, cboCourse, cboDivison, cboTerm, cboPeriodicalAssessment, chkAdmission, GroupBox1, btnView)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's Checked changes, so the changing item is judged by
    ''' e.NewValue (0 is unchecked) and the others by Checked. Any item left unticked clears
    ''' select-all under the chkLod guard. Example: three items, two ticked, and the user ticks the
    ''' third, so the loop finds none unticked and falls through.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs)
        Try
            Dim i As Integer
            For i = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue <> 0 Then
                        Continue For
                    Else
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If lstCustom.Items(i).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next
            ' Runs the select-all handler with chkLod at 0, which ticks every item.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
