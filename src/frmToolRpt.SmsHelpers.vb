' Fills the filter combo boxes, checks the selections and the ticked students in
' dgvToolMarkEntryRpt, and builds a per-student SMS or e-mail text from a chosen custom format.
' fillScoreSheet writes each ticked student's tool marks into dtSMS, which must list the ticked
' students in grid order. fillSMS then replaces the placeholder codes in ds.Tables(0) with one
' dtSMS row's values and stores the finished text and its length. nextContact and prevContact page
' the preview through dtSMS using firstMember. Mobile numbers are normalised to a 12-digit "91"
' form, and e-mail lines go to a StreamWriter log with the date and time.
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Reporting.WinForms
Imports System.Math
Imports System.ComponentModel

Imports RALLEREL.mdlRALLEREL
Imports RALLEREL.mdlMsgBox
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlCombo
Imports RALLEREL.mdlFunctions
Imports RALLEREL.mdlDatabase
Imports RALLEREL.mdlStart
Imports RALLEREL.mdlToolMarkEntry


Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

#Region "Controls assigning"

    ''' <summary>
    ''' Each combo's DataSource is cleared before it is refilled. Only Course gets real rows here.
    ''' The others use a source ending in WHERE 1=2, which is always false, so each gets its columns
    ''' but no entries.
    ''' </summary>
    Private Sub initCombo(Optional wMsg As String = "")
        cboCourse.DataSource = Nothing

        ' Courses are listed in CourseOrder order, so the list follows the stored sequence rather
        ' than the alphabet.
        ucboFillBySort("CourseID", _
                        "Description", _
                        "Courses", _
                        cboCourse, _
                        conSchool, _
                        False, _
                        False, _
                        True, _
                        False, _
                        False, _
                        "2", _
                        "Asc", "CourseOrder")
        cboAssessment.DataSource = Nothing
        ucboFillBySort("USAAssessmentMaster.AssessmentId", _
                      "AssessmentName", _
                      "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", _
                      cboAssessment, _
                      conSchool, _
                      False, _
                      False, _
                      True, _
                      False, _
                      False, _
                      "2", _
                      "Asc", _
                      "")

        cboSubject.DataSource = Nothing
        ucboFillBySort("USASubjectMaster.SubjectId", _
                      "SubjectName", _
                      "USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", _
                      cboSubject, _
                      conSchool, _
                      False, _
                      False, _
                      True, _
                      False, _
                      False, _
                      "2", _
                      "Asc", _
                      "")

        CboDivison.DataSource = Nothing
        ucboFillBySort("DivisionID", _
                       "Description", _
                       "Divisions where 1=2", _
                       CboDivison, _
                       conSchool, _
                       False, _
                       False, _
                       True, _
                       False, _
                       False, _
                       "2", _
                       "Asc", "SlOrder")

        cboTrial.DataSource = Nothing
        ucboFillBySort("TrialId", _
                        "TrialName", _
                        "USATrialMaster WHERE 1=2", _
                        cboTrial, _
                        conSchool, _
                        False, _
                        False, _
                        True, _
                        False, _
                        False, _
                        "2", _
                        "Asc", "TrialName")

        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", _
                       "USATermMaster.TermName", _
                       "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", _
                       cboTerm, _
                       conSchool, _
                       False, _
                       False, _
                       True, _
                       False, _
                       False, _
                       "2", _
                      "Asc", _
                      "USATermMaster.TermOrder")

        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", _
                       "USAPartMaster.PartName", _
                       "USAPartMaster  WHERE 1=2", _
                       cboPart, _
                       conSchool, _
                       False, _
                       False, _
                       True, _
                       False, _
                       False, _
                       "2", _
                      "Asc", _
                      "USAPartMaster.PartOrder")
    End Sub

    ''' <summary>
    ''' Checks the combos in a fixed order (Course, Division, Part, Assessment type, Term,
    ''' Assessment) and stops at the first one still at -99999. That combo gets focus, the user sees
    ''' a prompt and Select All is unticked. True comes back only when all six have a selection.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgI("Select Course")
            chkSelectAll.Checked = False
            Return False
        ElseIf CboDivison.SelectedValue = -99999 Then
            CboDivison.Select()
            uMsgI("Select Divison")
            chkSelectAll.Checked = False
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            cboPart.Select()
            uMsgI("Select Part")
            chkSelectAll.Checked = False
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            cboAssessment.Select()
            uMsgI("Select Assessment Type")
            chkSelectAll.Checked = False
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgI("Select Term")
            chkSelectAll.Checked = False
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            cboTrial.Select()
            uMsgI("Select Assessment")
            chkSelectAll.Checked = False
            Return False

        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Copies each ticked grid row into dtSelStud: column 3 is the admission number, 2 is the class
    ''' number and 4 is the name. Rows.Add appends an empty row, and i indexes that new row. i
    ''' counts ticked rows only, so it differs from idx whenever a row is skipped.
    ''' </summary>
    Private Sub SelStud()
        studAdmnNo = ""
        Dim wAdmnNoStr As String = String.Empty
        dtSelStud.Rows.Clear()
        Dim i As Integer = 0
        For idx = 0 To dgvToolMarkEntryRpt.Rows.Count - 1
            If dgvToolMarkEntryRpt.Item(0, idx).Value = True Then
                dtSelStud.Rows.Add()
                dtSelStud.Rows(i)("AdmissionNoActual") = dgvToolMarkEntryRpt.Item(3, idx).Value
                dtSelStud.Rows(i)("ClNo") = dgvToolMarkEntryRpt.Item(2, idx).Value ' Class no
                dtSelStud.Rows(i)("Name") = dgvToolMarkEntryRpt.Item(4, idx).Value
                i = i + 1
                If wAdmnNoStr = String.Empty Then
                    wAdmnNoStr = dgvToolMarkEntryRpt.Item(3, idx).Value
                Else
                    wAdmnNoStr += "," & dgvToolMarkEntryRpt.Item(3, idx).Value
                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Checks that dtStud has rows and that at least one grid row is ticked. Each failure shows an
    ''' error, moves focus and unticks Select All.
    ''' </summary>
    Private Function isValidSMSStud() As Boolean
        If dtStud.Rows.Count = 0 Then
            uMsgE("No data found")
            chkSelectAll.Checked = False
            btnView.Focus()
            Return False
        ElseIf Not isValidCheck() Then
            uMsgE("Select Student")
            dgvToolMarkEntryRpt.Focus()
            chkSelectAll.Checked = False
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A cell counts as ticked when its value is True, CheckState.Checked or 1. The loop exits at
    ''' the first tick, so cntSelected ends as 0 or 1; this answers "any ticked?", not "how many".
    ''' </summary>
    Private Function isValidCheck() As Boolean
        Dim cntSelected As Integer
        For idx As Integer = 0 To dgvToolMarkEntryRpt.Rows.Count - 1
            With dgvToolMarkEntryRpt
                With .Item(0, idx)
                    If .Value = True _
                        Or .Value = CheckState.Checked _
                        Or .Value = 1 Then
                        cntSelected = cntSelected + 1
                        Exit For
                    End If
                End With
            End With
        Next
        If cntSelected = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs the same local checks as isValidSMSStud, then the network, the active SMS provider and
    ''' the balance. The first failure ends the chain, so the provider and balance are checked only
    ''' when there is data and a selection. Those three show no message from this method.
    ''' </summary>
    Private Function isValidSMS() As Boolean
        If dtStud.Rows.Count = 0 Then
            uMsgE("No data found")
            btnView.Focus()
            Return False
        ElseIf Not isValidCheck() Then
            uMsgE("Select Student")
            dgvToolMarkEntryRpt.Focus()
            Return False
        ElseIf Not isNetwork() Then
            Return False
        ElseIf Not clsSMSPack.activeProvider() Then
            Return False
        ElseIf Not clsSMSPack.showSMSBalance() Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Resets all composition state: message strings, the selected return id, the content box, the
    ''' read-only flag and the counters. It then reloads the format list.
    ''' </summary>
    Private Sub smsTabRefresh()
        rtxtSMS.Clear()
        cmbFormat.SelectedIndex = -1
        sendSMS = False
        msgStrg = ""
        fStr = ""
        eStr = ""
        startStr = ""
        endStr = ""
        gSelMessageReturnId = -1

        cmbFormat.DataSource = Nothing
        cmbFormat.Items.Clear()
        ' Only formats whose RptName equals this form's Name are listed. Single quotes are doubled
        ' so a name containing ' stays a valid SQL literal.
        ucboFillBySort("FormatId", _
                       "FormatName", _
                       "CustomSMSFormat where RptName = '" & Replace(Name, "'", "''") & "'", _
                       cmbFormat, _
                       conReg, _
                       False, _
                       False, _
                       True, _
                       False, _
                       False, _
                       "2", _
                       "Asc", "")

        rtxtSMSContent.Clear()
        tblFormatSettings.Enabled = True
        rtxtSMS.ReadOnly = False
        rtxtSMS.BackColor = Color.White
        ReDim cntArray(0)
        lblMsgLength.Text = 0
        lblSMSCount.Text = 0
    End Sub

    ''' <summary>
    ''' Clear removes rows only. Adding a column whose name already exists raises
    ''' DuplicateNameException, so the columns can be added once per table. fillSMS reads columns 0
    ''' to 12 by position (AdmissionNo through CourseSubjectId1) as placeholder values, so this
    ''' order must be kept.
    ''' </summary>
    Private Sub dtSMSColAdd()
        dtSMS.Clear()

        dtSMS.Columns.Add("AdmissionNo")
        dtSMS.Columns.Add("AdmissionNoActual")
        dtSMS.Columns.Add("Name")
        dtSMS.Columns.Add("GName")
        dtSMS.Columns.Add("ScoreSheet")
        dtSMS.Columns.Add("SubjectName")

        dtSMS.Columns.Add("Mark")
        dtSMS.Columns.Add("MarkInPer")
        dtSMS.Columns.Add("GradeName")
        dtSMS.Columns.Add("Evaluation")
        dtSMS.Columns.Add("Division")
        dtSMS.Columns.Add("Term")
        dtSMS.Columns.Add("CourseSubjectId1")
        dtSMS.Columns.Add("InValidMobNo")
        dtSMS.Columns.Add("ToolMark")
        dtSMS.Columns.Add("ToolGradeName")
        dtSMS.Columns.Add("MobNo")
        dtSMS.Columns.Add("Email")
        dtSMS.Columns.Add("SMS")
        dtSMS.Columns.Add("MobCount")
        dtSMS.Columns.Add("MsgLen")
        dtSMS.Columns.Add("MsgCount")
    End Sub

    ''' <summary>
    ''' membCnt becomes the number of rows in dtStud.
    ''' </summary>
    Private Sub membCount()
        membCnt = 0

        membCnt = dtStud.Rows.Count

    End Sub

    ''' <summary>
    ''' Order matters here. The text boxes are cleared, the content box is shown or hidden,
    ''' SMScontentChange builds the shared start and end strings, and fillScoreSheet fills the
    ''' ScoreSheet column. Only then is row 0 previewed, because fillSMS reads ScoreSheet (column 4)
    ''' as a placeholder value.
    ''' </summary>
    Private Sub smsformatSelection()
        ReDim cntArray(0)
        rtxtSMS.Clear()
        rtxtSMSContent.Clear()
        If cmbFormat.SelectedValue <> -99999 And cmbFormat.SelectedValue <> Nothing Then
            If Not isIncludeContentInFormat() Then
                rtxtSMSContent.Visible = False
            Else
                rtxtSMSContent.Visible = True
            End If
        End If

        totMsgCnt = 0
        rtxtSMS.BackColor = Color.FromArgb(215, 224, 238)
        ' When the format has detail rows, the preview becomes read-only and strReplace is shown
        ' in the content box in front of it.
        If SMScontentChange(msgStrg, cmbFormat.SelectedValue) Then ' It will change the name of the format into actual name of student
            rtxtSMS.ReadOnly = True
            rtxtSMSContent.Visible = True
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.Text = strReplace

        End If
        fillScoreSheet() ' to pass the score of tools to SMS
        If dtSMS.Rows.Count > 0 Then
            fillSMS(0, dtSMS)
            ' firstMember is the dtSMS row shown in the preview; nextContact and prevContact move
            ' from it.
            firstMember = 0
        End If
        lblSMSCount.Text = msgcount()
        rtxtSMS.ReadOnly = True

    End Sub

    ''' <summary>
    ''' ExecuteScalar returns 1 when the format has a detail row with ContentsId 2. With no row it
    ''' returns Nothing, which converts to 0 in the Byte, so the result is False.
    ''' </summary>
    Private Function isIncludeContentInFormat()
        Dim sqlstr As String
        sqlstr = "Select 1 FROM CustomSMSFormatDet WHERE FormatId=? And ContentsId=2"
        Dim cmd As New OleDbCommand(sqlstr, conReg)
        cmd.Parameters.AddWithValue("@FormatId", cmbFormat.SelectedValue)
        Dim tmpDt As Byte
        tmpDt = cmd.ExecuteScalar

        If tmpDt = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Clears startStr, endStr and strReplace, then calls retriveDatas and isCustFmtDet for the
    ''' format. When isCustFmtDet is true and the sender is set to appear at the bottom, the sender
    ''' code goes at the end of endStr after two carriage returns.
    ''' </summary>
    Private Function SMScontentChange(msgStrg As String, formatId As Long)

        'In this function we handling only the student specific values
        startStr = ""
        endStr = ""
        strReplace = ""

        retriveDatas(formatId)
        If isCustFmtDet(formatId) Then
            If clsDataset.IncludeSender = "1" And clsDataset.senderPosition = "Bottom" Then
                endStr &= vbCr & vbCr & clsDataset.senderCode
            End If

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' c indexes dtSMS and moves on only when a ticked grid row's admission number matches row c.
    ''' This keeps both in step when dtSMS holds the ticked students in grid order. Tool mark
    ''' columns start at countRow, and each course subject adds one parenthesised group.
    ''' </summary>
    Private Sub fillScoreSheet()

        dtCoursesubjectId = fillCourseSubject()
        Dim c = 0
        Dim abSymbol = getParams("USA_ABSENT_CHARACTER", conReg)    ' For checking the code of Absent student
        For idx As Integer = 0 To dgvToolMarkEntryRpt.Rows.Count - 1
            If dgvToolMarkEntryRpt.Item(0, idx).Value = True Then
                If dtSMS.Rows(c)("AdmissionNoActual") = dgvToolMarkEntryRpt(3, idx).Value Then
                    Dim ScoreSheet = ""
                    For k As Integer = 0 To dtCoursesubjectId.Rows.Count - 1
                        ScoreSheet &= "("
                        Dim dt = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg)
                        ' Part 1 shows each mark as "label: mark/max". A blank or absent-symbol
                        ' mark gets no maximum. For example, marks 8 and blank with labels T1 and
                        ' T2 and maximum 10 build "(T1: 8/10, T2: ,", and TrimEnd turns this into
                        ' "(T1: 8/10, T2:)".
                        If cboPart.SelectedValue = gcnstPart1Id Then

                            For rc = 0 To dtTool.Rows.Count - 1
                                ScoreSheet &= maxList(rc) & ": "
                                If dgvToolMarkEntryRpt.Item(countRow + rc, idx).Value = "" Or _
                                    dgvToolMarkEntryRpt.Item(countRow + rc, idx).Value = abSymbol Then
                                    ScoreSheet &= dgvToolMarkEntryRpt.Item(countRow + rc, idx).Value & ","
                                Else
                                    ScoreSheet &= dgvToolMarkEntryRpt.Item(countRow + rc, idx).Value & "/"
                                    ScoreSheet &= maxMarkList(rc) & ", "
                                End If
                            Next
                            ScoreSheet = ScoreSheet.TrimEnd(" "c, ","c)
                            ScoreSheet &= ")"
                        Else
                            ' In entry method M each tool uses three grid columns. The first two
                            ' are shown, and t steps by 3 to reach the next tool. Other methods
                            ' use one column per tool.
                            If entryMethod = "M" Then
                                Dim t = 0
                                For rc = 0 To dtTool.Rows.Count - 1
                                    ScoreSheet &= maxList(rc) & ": "
                                    ScoreSheet &= dgvToolMarkEntryRpt.Item(countRow + t, idx).Value & ", "
                                    ScoreSheet &= dgvToolMarkEntryRpt.Item(countRow + (t + 1), idx).Value & ", "
                                    t = t + 3

                                Next
                                ScoreSheet = ScoreSheet.TrimEnd(" "c, ","c)
                                ScoreSheet &= ")"
                            Else
                                For rc = 0 To dtTool.Rows.Count - 1
                                    ScoreSheet &= maxList(rc) & ": "
                                    ScoreSheet &= dgvToolMarkEntryRpt.Item(countRow + rc, idx).Value & ", "
                                Next
                                ScoreSheet = ScoreSheet.TrimEnd(" "c, ","c)
                                ScoreSheet &= ")"
                            End If
                        End If
                    Next
                    ScoreSheet = ScoreSheet.TrimEnd(",")
                    dtSMS.Rows(c)("ScoreSheet") = ScoreSheet

                    c = c + 1
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Copies columns 0 to 12 of row idx into Code1 of the first thirteen rows of ds.Tables(0), so
    ''' that table needs at least thirteen rows; DBNull becomes a space. Each row's Code text is
    ''' then replaced by its Code1 value in the start and end strings, or removed where Code1 is
    ''' DBNull. The preview is the start string, strReplace and the end string joined by spaces.
    ''' </summary>
    Private Sub fillSMS(idx As Integer, dtmemb As DataTable)

        fStr = startStr
        eStr = endStr

        For cntr = 0 To 12
            If IsDBNull(dtmemb.Rows(idx)(cntr)) Then
                ds.Tables(0).Rows(cntr)("Code1") = " "
            Else
                ds.Tables(0).Rows(cntr)("Code1") = dtmemb.Rows(idx)(cntr)
            End If
        Next

        For fillIdx As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If Not IsDBNull(ds.Tables(0).Rows(fillIdx)("Code1")) Then
                Dim Code = ds.Tables(0).Rows(fillIdx)("Code").ToString
                Dim Code1 = ds.Tables(0).Rows(fillIdx)("Code1").ToString
                fStr = Replace(fStr, ds.Tables(0).Rows(fillIdx)("Code").ToString, ds.Tables(0).Rows(fillIdx)("Code1").ToString)
                eStr = Replace(eStr, ds.Tables(0).Rows(fillIdx)("Code").ToString, ds.Tables(0).Rows(fillIdx)("Code1").ToString)
                Me.rtxtSMS.Text = Trim(fStr & " " & strReplace & " " & eStr)

            Else
                fStr = Replace(fStr, ds.Tables(0).Rows(fillIdx)("Code").ToString, "")
                eStr = Replace(eStr, ds.Tables(0).Rows(fillIdx)("Code").ToString, "")
                Me.rtxtSMS.Text = Trim(fStr & " " & strReplace & " " & eStr)

            End If
        Next fillIdx
        Me.rtxtSMS.Text = Trim(Me.rtxtSMS.Text)

        If Trim(rtxtSMS.Text) = "" Then
            rtxtSMS.Clear()
        End If

        ' MsgLen leaves out the content box's text. For example, a 180-character preview with 60
        ' characters of content stores 120.
        dtmemb.Rows(idx)("SMS") = Trim(rtxtSMS.Text)
        dtmemb.Rows(idx)("MsgLen") = rtxtSMS.Text.Length - rtxtSMSContent.Text.Length

        ' MsgCount is updated only when it already holds a value. It becomes the segment count
        ' times MobCount, so two numbers and a 2-segment text give 4.
        If Not IsDBNull(dtmemb.Rows(idx)("MsgCount")) Then
            dtmemb.Rows(idx)("MsgCount") = msgcount() * dtmemb.Rows(idx)("MobCount")
        End If

        lblSMSCount.Text = msgcount()
    End Sub

    ''' <summary>
    ''' Both lengths are set to 160, so the segment length is always 160. Assigning the quotient to
    ''' the Integer rounds it to the nearest value, ties to even, and a remainder above that adds
    ''' one, so the result is the ceiling. For example, 161 characters gives 1.006, which rounds to
    ''' 1, and the count is 2. 240 characters gives 1.5, which rounds to 2, and the count is 2. An
    ''' empty text gives 0.
    ''' </summary>
    Private Function msgcount()
        Dim smsCount As Integer

        clsSMSPack.segSMSLen = 160
        clsSMSPack.oneSMSLen = 160

        Dim msgSegLen As Integer = clsSMSPack.oneSMSLen
        If Len(rtxtSMS.Text) > clsSMSPack.oneSMSLen Then
            msgSegLen = clsSMSPack.segSMSLen
        End If
        Dim segmentMsg = 0
        Dim result = (Me.rtxtSMS.TextLength) / msgSegLen
        segmentMsg = result
        If result > segmentMsg Then
            smsCount = segmentMsg + 1
        Else
            smsCount = segmentMsg
        End If
        Return smsCount
    End Function

    ''' <summary>
    ''' The loop runs at most once because of Exit For, so this moves the preview to the next row if
    ''' there is one. On the last row nothing changes. totMsgCnt is restored to its value before
    ''' fillSMS.
    ''' </summary>
    Private Sub nextContact()
        Dim cntr As Long
        Dim iCnt As Integer

        cntr = totMsgCnt
        For iCnt = firstMember + 1 To dtSMS.Rows.Count - 1
            firstMember = iCnt
            fillSMS(iCnt, dtSMS)
            totMsgCnt = cntr
            Exit For
        Next

        lblSMSCount.Text = msgcount()
    End Sub

    ''' <summary>
    ''' Mirrors nextContact, moving back one row; at row 0 the loop does not run.
    ''' </summary>
    Private Sub prevContact()
        Dim cntr As Long
        Dim iCnt As Integer

        cntr = totMsgCnt
        For iCnt = firstMember - 1 To 0 Step -1
            firstMember = iCnt
            fillSMS(iCnt, dtSMS)
            totMsgCnt = cntr
            Exit For
        Next

        lblSMSCount.Text = msgcount()
    End Sub

    ''' <summary>
    ''' Returns "" when GMobileno is null and the normalised number when it is valid. An invalid
    ''' number comes back as the raw value with a "$" prefix, which contentFill uses to flag it.
    ''' Rows(0) requires the student to exist.
    ''' </summary>
    Public Function getSMSMobileNo(AdmissionNo As Long) As String
        Dim dt As DataTable
        Dim msgMobileNo As String

        dt = getDataTable("Select GMobileno From Students WHERE AdmissionNo = " & AdmissionNo, conSchool)
        If Not IsDBNull(dt.Rows(0)("GMobileno")) Then
            msgMobileNo = getCorrectedMobileNo(dt.Rows(0)("GMobileno"))
            If msgMobileNo = -1 Then
                msgMobileNo = "$" & dt.Rows(0)("GMobileno")
            Else
                msgMobileNo = msgMobileNo
            End If
        Else
            msgMobileNo = ""
        End If
        Return msgMobileNo
    End Function

    ''' <summary>
    ''' Keeps only the text before the first comma, or the first semicolon if there is no comma, and
    ''' only when at least ten characters come before it; otherwise the result is "-1". It then
    ''' accepts three forms. Eleven characters starting with 0 lose the 0 and gain "91". Ten
    ''' characters gain "91". Twelve characters starting with "91" are kept. Anything else,
    ''' including a "00" prefix, returns "-1".
    ''' </summary>
    Public Function getCorrectedMobileNo(MobileNo As String) As String
        'Change to match SMS format 
        'remove all string to make only numeric SMS code
        Dim msgMobileNo As String

        If Len(MobileNo) < 10 Then
            msgMobileNo = -1
        ElseIf InStr(1, MobileNo, ",", vbBinaryCompare) > 0 Then
            If InStr(1, MobileNo, ",", vbBinaryCompare) < 11 Then
                msgMobileNo = -1
            Else
                msgMobileNo = Mid(MobileNo, 1, InStr(1, MobileNo, ",", vbBinaryCompare) - 1)
                msgMobileNo = Trim(msgMobileNo)
            End If
        ElseIf InStr(1, MobileNo, ";", vbBinaryCompare) > 0 Then
            If InStr(1, MobileNo, ";", vbBinaryCompare) < 11 Then
                msgMobileNo = -1
            Else
                msgMobileNo = Mid(MobileNo, 1, InStr(1, MobileNo, ";", vbBinaryCompare) - 1)
                msgMobileNo = Trim(msgMobileNo)
            End If
        Else
            msgMobileNo = Trim(MobileNo)
        End If

        ' A "-1" from the first step is two characters long and falls through to the final branch,
        ' so it stays "-1".
        If Strings.Left(msgMobileNo, 2) = "00" Then
            msgMobileNo = -1
        ElseIf Strings.Left(msgMobileNo, 1) = "0" And Len(msgMobileNo) = 11 Then 'assume indian numbers START
            msgMobileNo = "91" & Mid(msgMobileNo, 2)
        ElseIf Len(msgMobileNo) = 10 Then
            msgMobileNo = "91" & msgMobileNo
        ElseIf Strings.Left(msgMobileNo, 2) = "91" And Len(msgMobileNo) = 12 Then 'assume indian numbers END
            msgMobileNo = msgMobileNo
        Else
            msgMobileNo = -1
        End If

        Return msgMobileNo
    End Function

    ''' <summary>
    ''' For each dtSMS row, a flagged number sets MobNo to -1 and puts the raw number in
    ''' InValidMobNo. A missing number leaves both columns untouched. The message text is built for
    ''' the row in every case.
    ''' </summary>
    Private Sub contentFill()
        For idx As Integer = 0 To dtSMS.Rows.Count - 1
            Dim smsMoblieNo As String
            smsMoblieNo = getSMSMobileNo(dtSMS.Rows(idx)("AdmissionNo"))
            If smsMoblieNo <> "" Then
                If smsMoblieNo(0) = "$" Then
                    dtSMS.Rows(idx)("MobNo") = -1
                    dtSMS.Rows(idx)("InValidMobNo") = smsMoblieNo.TrimStart(CChar("$"))
                Else
                    dtSMS.Rows(idx)("MobNo") = smsMoblieNo
                End If
            End If
            fillSMS(idx, dtSMS)
        Next
    End Sub

    ''' <summary>
    ''' Pads strMsg to maxLen with strFill: after it when strPos is "Right", otherwise before it.
    ''' For example, ("Send", 15, " ", "Right") gives "Send" followed by 11 spaces. StrDup raises
    ''' ArgumentException for a negative count, so maxLen must be at least the text length.
    ''' </summary>
    Private Function SetToLength(ByVal strMsg As String, ByVal maxLen As Integer, ByVal strFill As String, ByVal strPos As String) As String

        If strPos = "Right" Then
            strMsg = strMsg & StrDup(maxLen - strMsg.Length, strFill)
        Else
            strMsg = StrDup(maxLen - strMsg.Length, strFill) & strMsg
        End If
        SetToLength = strMsg
    End Function

    ''' <summary>
    ''' The text for each row is rebuilt first, so rtxtSMS holds that row's message when it is
    ''' logged. A null or invalid address sets mailFlag; this method never clears it, so it records
    ''' that at least one row had no valid address. Only rows with a valid address are written to w,
    ''' with status "Send".
    ''' </summary>
    Private Sub contentFillEmail()
        For idx As Integer = 0 To dtSMS.Rows.Count - 1

            fillSMS(idx, dtSMS)

            Dim EmailSending As String
            Dim ValidEmail As Boolean

            If Not IsDBNull(dtSMS.Rows(idx)("Email")) Then
                ValidEmail = checkValidEmail(dtSMS.Rows(idx)("Email"))
            Else
                ValidEmail = False
            End If

            If ValidEmail = False Then
                mailFlag = True
            End If

            If ValidEmail Then
                EmailSending = "Send"
                setTextTOFileEmail(w, dtSMS.Rows(idx)("Email"), dtSMS.Rows(idx)("Name"), EmailSending, Me.rtxtSMS.Text)
            End If

        Next
    End Sub

    Private Sub setTextTOFileEmail(ByVal w As StreamWriter, ByVal email As String, ByVal strname As String, ByVal strmsgStatus As String, ByVal strmsg As String)

        Dim str As String   '------- Completes and creates a string for writing in the log file
        Dim strfill As String

        strfill = " "

        ' Builds one line from the address plus 10 spaces, the name plus 5 spaces, the status
        ' padded to 15 characters, and the message plus 10 spaces.
        str = SetToLength(email, Len(email) + 10, strfill, "Right") & SetToLength(strname, Len(strname) + 5, strfill, "Right") & SetToLength(strmsgStatus, 15, strfill, "Right") & SetToLength(strmsg, Len(strmsg) + 10, strfill, "Right")   '------- adds the full line of text, including the student name and the message into a variable
        saveSMSFile(str, w)   '------- Logs writes to the file

    End Sub

    Private Sub saveSMSFile(ByVal strMsg As String, ByVal w As StreamWriter)  '----------This function writes the log for that student into the file

        LogWriteSMS(strMsg, w)

    End Sub

    ''' <summary>
    ''' Each entry starts with a line break before the date (padded to 12) and the time (padded to
    ''' 10). A short date longer than 12 characters would make SetToLength throw. The flush after
    ''' each entry puts every entry written so far into the file.
    ''' </summary>
    Public Sub LogWriteSMS(ByVal logMessage As String, ByVal w As TextWriter)

        w.Write(vbCrLf)
        Dim s As String   '---------- Creates variable 's' for date, and stores today's date.
        s = DateTime.Now.ToShortDateString
        Dim str As String   '---------- Variable for the time
        str = DateTime.Now.ToShortTimeString

        logMessage = SetToLength(s, 12, " ", "Right") & SetToLength(str, 10, " ", "Right") & logMessage ' ---------- Completes and creates a string for writing in the log file

        w.WriteLine("{0}", logMessage)
        w.Flush()

    End Sub

#End Region

End Class
