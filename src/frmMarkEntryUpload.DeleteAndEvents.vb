Imports System.IO
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    Dim w As StreamWriter

    Dim strpath, FileName As String

    ''' <summary>
    ''' Deletes USAUploadMark rows for the selected division, course subject, term and trial,
    ''' narrowed further by the form fields. TempTool, when given, is put as written inside SQL "IN
    ''' (...)", so it must be a comma-separated list of tool ids such as "3,7". An omitted TempTool
    ''' is Nothing, and VB's "=" treats Nothing as equal to "", so omitted and empty both take the
    ''' first branch.
    ''' </summary>
    Private Sub deleteUpldMrk(Optional ByVal TempTool As String = Nothing)
        If TempTool = "" Then
            ' Without a tool list, a nonzero SubSubjectId takes priority and optSubId is only
            ' consulted when SubSubjectId is 0.
            If (SubSubjectId = 0) Then

                ' With optSubId 0 there is no SubjectId or SubSubjectId filter, so every uploaded
                ' mark of the course subject for this term and trial is removed.
                If (optSubId = 0) Then
                    'Delete all Assessment, all Tool, all Criteria and all SubSubject, all optsubject, all Subject for the course 
                    deleteRecords("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue, conSchool, Nothing)
                Else
                    'Delete all Assessment, all Tool, all criteria for optsubject and subsubject for the selected courseSubject 
                    deleteRecords("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & "  AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue, conSchool, Nothing)
                End If

            Else
                'Delete all Assessment , all tool,criteria for all subsubject for the courseSubject
                deleteRecords("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & "  AND SubSubjectId=" & SubSubjectId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue, conSchool, Nothing)
            End If
        Else
            ' With a tool list, SubSubjectId is not consulted at all; only optSubId decides
            ' whether a SubjectId filter is added.
            If (optSubId = 0) Then


                'Delete Assessment ,all Tool, all criteria for all subsubject for the selected course subject(not in opt sub, not in sub sub in the third month ) 
                If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " And USAUploadMark.ToolId IN " & "(" & TempTool & ")", Nothing) Then


                    ' At most one of the two deletes in this If/ElseIf runs. For TempTool "3,7",
                    ' if any row with ToolId 3 or 7 exists, only those rows go and rows with a
                    ' null ToolId are kept.
                    deleteRecords("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " And USAUploadMark.ToolId IN " & "(" & TempTool & ")" & " AND TrialId=" & cboTrial.SelectedValue, conSchool, Nothing)

                ElseIf isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " And ToolId IS Null ", Nothing) Then

                    ' Reached only when no row matches the tool list. Rows uploaded without a tool
                    ' are removed instead.
                    deleteRecords("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " And ToolId IS Null AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue, conSchool, Nothing)

                End If
            Else
                'Delete assessment ,tool ,criteria for opt sub not for subsubject for the selected course subject
                If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " And USAUploadMark.ToolId IN " & "(" & TempTool & ") ", Nothing) Then

                    ' Same rule as the course-level branch, limited to the option subject's
                    ' SubjectId: tool rows first, otherwise null-tool rows.
                    deleteRecords("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & "  AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " And USAUploadMark.ToolId IN " & "(" & TempTool & ")" & " AND TrialId=" & cboTrial.SelectedValue, conSchool, Nothing)
                ElseIf isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " And ToolId IS Null ", Nothing) Then
                    deleteRecords("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & "  AND SubjectId=" & optSubId & " And ToolId IS Null AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue, conSchool, Nothing)
                End If


            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the names of the uploaded workbooks for the current selection and sends one cancel
    ''' request per workbook through toWeb. The name fields read below are used only after these
    ''' lookups run, so the calls must stay first.
    ''' </summary>
    Private Sub deleteUploadedFiles()
        getSubName()
        getTermName()
        getAssessmentName()
        getDivName()
        getUser(Nothing)
        chkOptSub()

        ' These fields persist on the form, so clearing them when no option or sub-subject is
        ' selected keeps a name from an earlier selection from choosing the wrong branch further
        ' down.
        If optSubId > 0 Then
            getOptSubName()
        Else
            optsubname = Nothing
        End If

        If SubSubjectId > 0 Then
            getSubSubjectName()
        Else
            subSubjectName = Nothing
        End If

        ' In VB, "<> Nothing" on a string is also False for "", so empty names skip the
        ' replacement. "&" is swapped for "And" because the file name is placed inside a string
        ' that uses "&" to separate parameters; for example "Maths & Stats/II" becomes "Maths And
        ' Stats-II".
        If subName <> Nothing Then
            subName = subName.Replace("&", "And")
            subName = subName.Replace("/", "-")
        End If

        If optsubname <> Nothing Then
            optsubname = optsubname.Replace("&", "And")
            optsubname = optsubname.Replace("/", "-")
        End If

        If subSubjectName <> Nothing Then
            subSubjectName = subSubjectName.Replace("&", "And")
            subSubjectName = subSubjectName.Replace("/", "-")
        End If

        If assessmentName <> Nothing Then
            assessmentName = assessmentName.Replace("&", "And")
            assessmentName = assessmentName.Replace("/", "-")
        End If

        ' An option subject wins over a sub-subject. It sends three requests, EntryType 1 to 3,
        ' for the Assessment, Tool and Criteria workbooks. With divName "VA", optsubname "French",
        ' termName "T1" and assessmentName "FA1" the first file is
        ' "VA_French_T1_FA1_Assessment.xlsx".
        If optsubname <> Nothing Then
            toWeb("Mark Entry Upload Cancel", "&EntryType=1" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_Assessment" & ".xlsx" & "&rand=55", "")
            toWeb("Mark Entry Upload Cancel", "&EntryType=2" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_Tool" & ".xlsx" & "&rand=55", "")
            toWeb("Mark Entry Upload Cancel", "&EntryType=3" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_Criteria" & ".xlsx" & "&rand=55", "")
        ElseIf subSubjectName <> Nothing Then
            ' A sub-subject sends only EntryType 4 and 5. The name puts the sub-subject in
            ' brackets after the subject and ends with the values of subSubject and
            ' subSubjectTool.
            toWeb("Mark Entry Upload Cancel", "&EntryType=4" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubject & ".xlsx" & "&rand=55", "")
            toWeb("Mark Entry Upload Cancel", "&EntryType=5" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_" & subSubjectTool & ".xlsx" & "&rand=55", "")
        Else
            ' With neither option nor sub-subject, the same three workbook types are named after
            ' the subject itself.
            toWeb("Mark Entry Upload Cancel", "&EntryType=1" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_Assessment" & ".xlsx" & "&rand=55", "")
            toWeb("Mark Entry Upload Cancel", "&EntryType=2" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_Tool" & ".xlsx" & "&rand=55", "")
            toWeb("Mark Entry Upload Cancel", "&EntryType=3" & "&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_Criteria" & ".xlsx" & "&rand=55", "")
        End If

    End Sub

    ''' <summary>
    ''' Opens the log file for appending and stores the writer in w, which sendMsg uses and then
    ''' closes. This must be called again before each sendMsg.
    ''' </summary>
    Private Function OpenLogFile() As StreamWriter
        ' Mono's folder calls take "\" as part of a name; its file streams (MONO_IOMAP) read it as a separator.
        strpath = "C:\LORRATRA\LogRALLERELRemovedUploadedFiles".Replace("\"c, Path.DirectorySeparatorChar)

        If Not Directory.Exists(strpath) Then
            Directory.CreateDirectory(strpath)
        End If

        ' Each part is read from Date.Now separately and stored as text, then zero-padded below.
        ' For month 3, day 5, hour 9, minute 4 and second 7 the name ends "_03_05_09_04_07".
        Dim strDay As String = Date.Now.Date.Day
        Dim strMonth As String = Date.Now.Date.Month
        Dim strYear As String = Date.Now.Date.Year
        Dim strHour As String = Date.Now.Hour
        Dim strMin As String = Date.Now.Minute
        Dim strSec As String = Date.Now.Second

        Dim logFileName As String = strYear _
        & "_" & SetToLength(strMonth, 2, "0", "Left") _
        & "_" & SetToLength(strDay, 2, "0", "Left") _
        & "_" & SetToLength(strHour, 2, "0", "Left") _
        & "_" & SetToLength(strMin, 2, "0", "Left") _
        & "_" & SetToLength(strSec, 2, "0", "Left")

        ' AppendText creates the file if it is missing. Names only go down to the second, so two
        ' opens within the same second append to one file.
        w = File.AppendText(strpath & "\" & logFileName & ".txt")


        ' FileName keeps the full path of the log most recently opened.
        Me.FileName = strpath & "\" & logFileName & ".txt"
        Return w

    End Function

    ''' <summary>
    ''' Writes one data row under the heading from sendMsg. The widths 25, 28, 20, 20 and 30 match
    ''' the heading's columns. SetToLength never cuts text, so a longer value pushes the later
    ''' columns to the right.
    ''' </summary>
    Private Sub setTextTOFile(ByVal user As String, ByVal course As String, ByVal part As String, ByVal term As String, ByVal assessment As String)
        Dim strMsg As String
        Dim fillStr As String = " "
        Dim strPos As String = "Right"
        strMsg = SetToLength(user, 25, fillStr, strPos) &
                SetToLength(course, 28, fillStr, strPos) &
                SetToLength(part, 20, fillStr, strPos) &
                SetToLength(term, 20, fillStr, strPos) &
                 SetToLength(assessment, 30, fillStr, strPos)

        saveFile(strMsg, w)
    End Sub

    ''' <summary>
    ''' Starts with a line break and then writes the message line. Flush pushes the text into the
    ''' file at once instead of waiting for Close.
    ''' </summary>
    Public Sub LogWrite(ByVal logMessage As String, ByVal w As TextWriter)
        w.Write(vbCrLf)
        w.WriteLine("{0}", logMessage)
        ' Update the underlying file.
        w.Flush()
    End Sub

    Private Sub saveFile(ByVal strMsg As String, ByVal w As StreamWriter)
        LogWrite(strMsg, w)
    End Sub

    ''' <summary>
    ''' Does the same as LogWrite; it is kept separate for heading lines.
    ''' </summary>
    Public Sub LogWriteHeading(ByVal logMessage As String, ByVal w As TextWriter)
        w.Write(vbCrLf)
        w.WriteLine("{0}", logMessage)
        w.Flush()
    End Sub

    ''' <summary>
    ''' Pads strMsg to maxLen using the first character of strFill. "Right" pads after the text, and
    ''' any other value pads before it. ("7", 2, "0", "Left") gives "07" and ("Ann", 5, " ",
    ''' "Right") gives "Ann  ". Math.Max keeps the repeat count from going negative, so longer text
    ''' is returned as it is. A null strMsg fails on .Length.
    ''' </summary>
    Private Function SetToLength(ByVal strMsg As String, ByVal maxLen As Integer, ByVal strFill As String, ByVal strPos As String) As String
        If strPos = "Right" Then
            strMsg = strMsg & StrDup(Math.Max(0, maxLen - strMsg.Length), strFill)
        Else
            strMsg = StrDup(Math.Max(0, maxLen - strMsg.Length), strFill) & strMsg
        End If
        Return strMsg
    End Function

    ''' <summary>
    ''' Writes the heading, a dashed rule and one row to w. The Finally block closes w even when a
    ''' write fails, so any later write needs a fresh OpenLogFile.
    ''' </summary>
    Private Sub sendMsg(ByVal user As String, ByVal course As String, ByVal part As String, ByVal term As String, ByVal assessment As String)
        Dim strMsg As String
        Try
        ' Column widths here are 25, 28, 20, 20 and 30 characters, matching setTextTOFile.
        strMsg = "User                     Course                      Part                Term                Assessment                    "
        LogWriteHeading(strMsg, w)

        strMsg = "-------------------------------------------------------------------------------------------------------------------------"

        LogWriteHeading(strMsg, w)
        setTextTOFile(user, course, part, term, assessment)

        Finally
            w.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is restored on both the normal path and the error path.
    ''' </summary>
    Private Sub frmMarkEntryUpload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor

            init()
            Me.cboUser.Select()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Timer1 on the main menu is turned off for the whole upload and turned back on in both the
    ''' normal and the error path. Each gate must pass in order: validation, network, getDetails,
    ''' then the datewise lock check.
    ''' </summary>
    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        Try

            MainMenu.Timer1.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' The counters are reset before every attempt, so a run never starts from an earlier
            ' run's totals.
            uploadCount = 0
            upload = 0

            If isValidUpload() Then
                If isNetwork() Then 'Added on 061014

                    'Added on 210917 for internet connectivety
                    If getDetails() Then         '160824
                        If DatewiseLckIsDone() Then          'Added on 280924
                            getSubjects(Nothing)
                        Else
                            uMsgE("Datewise locking of subject or sub subject is already done")
                        End If

                    Else
                        ' TrmLockStatus is read only after getDetails returns False and picks
                        ' which reason is shown to the user.
                        If TrmLockStatus = 1 Then
                            uMsgE("Mark entry locking already done")
                        Else
                            uMsgE("Subjects are not allotted to users")

                        End If

                    End If
                    ' The checkbox choice is saved whenever the network check passes, even when no
                    ' upload took place.
                    If chkAvoidStudents.Checked Then
                        setFormOptions("Avoid_Terminated_Students_Upload", "Check", "frmMarkEntryUpload")
                    Else
                        setFormOptions("Avoid_Terminated_Students_Upload", "UnCheck", "frmMarkEntryUpload")
                    End If
                    'End -210917

                End If
            End If


            Me.Cursor = Cursors.Default

            MainMenu.Timer1.Enabled = True

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MainMenu.Timer1.Enabled = True
            errorTrap(ex.Message, "Item")
            ' On error the progress bar and its labels are hidden, because the upload may have
            ' stopped partway.
            pgbUpldMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same gates as upload and adds a confirmation prompt. After a confirmed cancel,
    ''' isKeyAll is reset and isEnableRemove is called again.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            If isValidCancel() Then

                If isNetwork() Then 'Added on 061014
                    'Added on 210917 for internet connectivety
                    If getDetails() Then   '160824
                        If DatewiseLckIsDone() Then          'Added on 280924
                            If confirmationMsg() Then
                                CancelUploading()
                                isKeyAll = False
                                isEnableRemove()
                            End If
                        Else
                            uMsgE("Datewise locking of subject or sub subject is already done")

                        End If
                    Else
                        If TrmLockStatus = 1 Then
                            uMsgE("Mark entry locking already done")
                        Else
                            uMsgE("Subjects are not allotted to users")

                        End If
                    End If

                    'End -210917


                End If
                ' Focus returns to cboUser whenever validation passed, whatever the network or
                ' lock checks decided.
                Me.cboUser.Select()
            End If
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Close runs before Focus and the cursor reset; any error along the way goes to errorTrap.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.cboUser.Focus()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when cboUser itself has focus, so selection changes made while other controls are
    ''' filled do not set off a chain of refills. Dependent combos are refilled only while cboPart
    ''' has no selection.
    ''' </summary>
    Private Sub cboUser_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUser.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboUser" Then
                    If cboUser.SelectedValue <> Nothing Then
                        If cboPart.SelectedValue = Nothing Then
                            fillCourse()
                            fillPart()
                            fillAssessment()
                            fillTerm()
                            fillTrial()
                        End If
                        isEnableRemove()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' A course change refills part, assessment, term and trial in that order, since each list
    ''' depends on the ones before it.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then

                        fillPart()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Refills the lists below part and then gives focus back to cboPart.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPart" Then
                    If cboPart.SelectedValue <> Nothing Then

                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        cboPart.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' A new assessment only runs existTerm; the term and trial lists are not refilled here.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        existTerm()
                        cboAssessment.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' existTrial runs only when the change came from the user on cboTerm with a value selected.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then

                    If cboTerm.SelectedValue <> Nothing Then

                        existTrial()  'Added On 160824: cboTrial.enable feature added so user can select trial

                        cboTerm.Focus()
                    End If

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> Nothing Then

                        cboTrial.Focus()

                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' KeyData must match exactly: Escape turns isKeyAll off, and Ctrl+Shift+F2 together turns it
    ''' on. Adding another modifier such as Alt matches neither case.
    ''' </summary>
    Private Sub frmMarkEntryUpload_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            Select Case e.KeyData
                Case Keys.Escape
                    isKeyAll = False
                    isEnableRemove()
                Case Keys.Shift Or Keys.Control Or Keys.F2
                    isKeyAll = True
                    isEnableRemove()
            End Select

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub


    Private Sub cboUser_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUser.KeyDown
        Try
            ' Key value 13 is Enter, which moves focus from the user combo to the course combo.
            If e.KeyValue = 13 Then

                cboCourse.Focus()

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            ' Enter on the course combo moves focus on to the part combo.
            If e.KeyValue = 13 Then

                cboPart.Focus()

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
