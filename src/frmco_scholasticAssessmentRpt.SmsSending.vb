' Builds the per-student SMS text for the scholastic assessment report and checks that the
' filters, student selection and recipients are ready before sending. SMScontentChange clears
' startStr, endStr and strReplace, then has retriveDatas split the stored custom format into the
' text before and after its ContentsId 2 row. fillScoreSheet writes a subject-wise score summary
' into dtSMS. contentFill resolves each guardian mobile number and calls fillSMS, which swaps
' placeholder codes for row values and stores the text, length and segment count back in dtSMS. So
' SMScontentChange must run before fillSMS, and nextContact and prevContact move the firstMember
' cursor through the same preview.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmco_scholasticAssessmentRpt
    Inherits System.Windows.Forms.Form

#Region "SMS SENDING"





    ''' <summary>
    ''' Checks the filter combos in a fixed order; the first one whose SelectedValue is -99999 is
    ''' treated as unselected, gets focus and a prompt, and the function returns False.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgI("Select Course")
            Return False
        ElseIf CboDivison.SelectedValue = -99999 Then
            CboDivison.Select()
            uMsgI("Select Divison")
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            cboPart.Select()
            uMsgI("Select Part")
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            cboAssessment.Select()
            uMsgI("Select Assessment Type")
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgI("Select Term")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Scans the checkbox column (column 0) and stops at the first checked row, so count ends as 0
    ''' or 1. The value is tested against True, CheckState.Checked and 1 to cover the different
    ''' forms the cell value can take.
    ''' </summary>
    Private Function isValidCheck() As Boolean
        'checked verify function
        Dim count As Integer
        For i = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
            With dgvTrialMarkEntryRpt(0, i)
                If .Value = True Or .Value = CheckState.Checked Or .Value = 1 Then
                    count += 1
                    Exit For
                End If
            End With
        Next
        If count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The first two failures show a message and move focus, assigning the result instead of
    ''' returning. The network, provider and balance checks return False directly, and they run only
    ''' after the data and selection checks pass.
    ''' </summary>
    Private Function isValidSMS() As Boolean
        If dt.Rows.Count = 0 Then
            uMsgE("No data found")
            isValidSMS = False
            btnView.Focus()
        ElseIf Not isValidCheck() Then
            uMsgE("Select Student")
            isValidSMS = False
            dgvTrialMarkEntryRpt.Focus()
        ElseIf Not isNetwork() Then
            Return False
        ElseIf Not clsSMSPack.activeProvider Then
            Return False
        ElseIf Not clsSMSPack.showSMSBalance() Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same data and selection checks as isValidSMS, without the network, provider or balance
    ''' checks.
    ''' </summary>
    Private Function isValidSMSStud() As Boolean
        If dt.Rows.Count = 0 Then
            uMsgE("No data found")
            isValidSMSStud = False
            btnView.Focus()
        ElseIf Not isValidCheck() Then
            uMsgE("Select Student")
            isValidSMSStud = False
            dgvTrialMarkEntryRpt.Focus()
        Else
            Return True
        End If
    End Function

    Private Sub membCount()
        membCnt = 0
        membCnt = dt.Rows.Count
    End Sub

    ''' <summary>
    ''' True when the format chosen in cmbFormat has a ContentsId 2 row. If no row matches,
    ''' ExecuteScalar gives Nothing, CByte turns it into 0, and the result is False.
    ''' </summary>
    Private Function isIncludeContentInFormat()
        Dim sql As String = "SELECT 1 FROM CustomSMSFormatDet WHERE FormatId=? AND ContentsId=2"
        Dim sqlCommand As New OleDbCommand(sql, conReg)
        sqlCommand.Parameters.AddWithValue("?", cmbFormat.SelectedValue)
        If CByte(sqlCommand.ExecuteScalar) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Maps ContentsId 9 to 29 to the placeholder token that fillSMS later replaces. Any other id
    ''' falls through and returns Nothing. The Name token carries a trailing space.
    ''' </summary>
    Private Function SmsShowFormat(ByVal contentsId As Integer) As String
        If contentsId = 10 Then 'name
            Return "{Name} "
        ElseIf contentsId = 9 Then 'Guardian
            Return "{GName}"
        ElseIf contentsId = 11 Then 'Scoresheet
            Return "{ScoreSheet}"
        ElseIf contentsId = 12 Then 'Permanent Address
            Return "{PermanentAddress}"
        ElseIf contentsId = 13 Then 'Present Address
            Return "{PresentAddress}"
        ElseIf contentsId = 14 Then 'Area
            Return "{Area}"
        ElseIf contentsId = 15 Then 'District
            Return "{District}"
        ElseIf contentsId = 16 Then 'DOB
            Return "{DOB}"
        ElseIf contentsId = 17 Then 'office address
            Return "{OffAddress}"
        ElseIf contentsId = 18 Then 'Designation
            Return "{Designation}"
        ElseIf contentsId = 19 Then 'Qualification
            Return "{Qualification}"
        ElseIf contentsId = 20 Then 'BloodGroup
            Return "{BloodGroup}"
        ElseIf contentsId = 21 Then 'MobileNo
            Return "{MobileNo}"
        ElseIf contentsId = 22 Then 'PhoneNo
            Return "{PhoneNo}"
        ElseIf contentsId = 23 Then 'Office PhoneNo
            Return "{OffPhNo}"
        ElseIf contentsId = 24 Then 'Religion
            Return "{Religion}"
        ElseIf contentsId = 25 Then 'Caste
            Return "{Caste}"
        ElseIf contentsId = 26 Then 'Email
            Return "{Email}"
        ElseIf contentsId = 27 Then 'Occupation
            Return "{Occupation}"
        ElseIf contentsId = 28 Then 'MemberType
            Return "{MemberType}"
        ElseIf contentsId = 29 Then 'Date of joining
            Return "{Date of joining}"
        End If
    End Function


    ''' <summary>
    ''' Rows are read in SlOrder. The ContentsId 2 row's Contents becomes strReplace, rows before it
    ''' append to startStr and rows after it append to endStr. Ids below 9 add their literal
    ''' Contents and ids above 8 add a placeholder, each preceded by a space. Example: rows
    ''' (1,"Dear"),(10),(2,"Your marks"),(11) give startStr " Dear {Name} ", strReplace "Your marks"
    ''' and endStr " {ScoreSheet}".
    ''' </summary>
    Public Function retriveDatas(ByVal formatId As Long)
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim ds As New DataSet
        Dim sql As String
        sql = "SELECT * FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " ORDER BY SlOrder"
        cmd = New OleDbCommand(sql, conReg)
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        ' Stays 0 until the ContentsId 2 row is met, which routes later rows to endStr. If there
        ' are several such rows, the last one sets strReplace.
        Dim flag As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            If ds.Tables(0).Rows(i).Item("ContentsId") = 2 Then
                strReplace = ds.Tables(0).Rows(i).Item("Contents")
                flag = 1
            Else
                If flag = 0 Then
                    If ds.Tables(0).Rows(i).Item("ContentsId") < 9 Then
                        startStr = startStr & " " & ds.Tables(0).Rows(i).Item("Contents")
                    End If
                    If ds.Tables(0).Rows(i).Item("ContentsId") > 8 Then
                        startStr = startStr & " " & SmsShowFormat(ds.Tables(0).Rows(i).Item("ContentsId"))
                    End If
                Else
                    If ds.Tables(0).Rows(i).Item("ContentsId") < 9 Then
                        endStr = endStr & " " & ds.Tables(0).Rows(i).Item("Contents")
                    End If
                    If ds.Tables(0).Rows(i).Item("ContentsId") > 8 Then
                        endStr = endStr & " " & SmsShowFormat(ds.Tables(0).Rows(i).Item("ContentsId"))
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Same existence test as isIncludeContentInFormat, but for the given formatId rather than the
    ''' combo's selection.
    ''' </summary>
    Private Function isCustFmtDet(ByVal formatId As Integer)
        Dim sql As String = "SELECT 1 FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " AND ContentsId=2"
        Dim sqlCommand As New OleDbCommand(sql, conReg)
        If CByte(sqlCommand.ExecuteScalar) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The three shared strings are reset first because retriveDatas only appends to them. They are
    ''' rebuilt even when False is returned. True means the format has a ContentsId 2 row.
    ''' </summary>
    Private Function SMScontentChange(ByVal msgStrg As String, ByVal formatId As Long)
        startStr = ""
        endStr = ""
        strReplace = ""
        retriveDatas(formatId)
        If isCustFmtDet(formatId) = True Then
            ' When the sender goes at the bottom, it is placed after two carriage returns at the
            ' end of endStr.
            If clsDataset.IncludeSender = "1" And clsDataset.senderPosition = "Bottom" Then
                endStr = endStr & vbCr & vbCr & clsDataset.senderCode
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' count indexes dtSMS and advances only on checked grid rows whose AdmissionNo (grid column 5)
    ''' matches. This means dtSMS must list the checked students in grid order. The result looks
    ''' like "(Sub.,Score,Gr.)(Maths,45/50,A),(…)".
    ''' </summary>
    Private Sub fillScoreSheet()
        Dim count As Integer = 0
        For i = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
            ' AndAlso skips reading dtSMS.Rows(count) for unchecked rows.
            If dgvTrialMarkEntryRpt(0, i).Value = True AndAlso dtSMS.Rows(count).Item("AdmissionNo") = dgvTrialMarkEntryRpt(5, i).Value Then
                Dim CourseSheet As String
                Dim gradept As Object
                CourseSheet = ""
                CourseSheet = "(Sub.,"
                ' The header depends on the two checkboxes. With only chkScore checked, the trim
                ' below turns "(Sub.,Score," into "(Sub.,Score)".
                If chkScore.Checked = True Then
                    CourseSheet = CourseSheet & "Score,"
                End If
                If chkGradeForSms.Checked = True Then
                    CourseSheet = CourseSheet & "Gr."
                End If
                CourseSheet = CourseSheet.TrimEnd(",")
                CourseSheet = CourseSheet & ")"
                For j = 0 To dtCoursesubjectId.Rows.Count - 1
                    CourseSheet = CourseSheet & "("
                    CourseSheet = CourseSheet & Information3List.Item(j) & ","
                    ' The subject cells follow the SHOW_SCORESHEET form setting, not the
                    ' checkboxes: "S" adds the score and "G" adds the grade. The setting is read
                    ' again for every subject.
                    Dim scoreSheetSetting As Object = mdlGeneral.getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg, Nothing)
                    If scoreSheetSetting.Contains("S") = True Then
                        ' hashTable gives the grid column of the subject's score. The grade sits
                        ' in the next column, hence the +1 below.
                        CourseSheet = CourseSheet & dgvTrialMarkEntryRpt.Item(hashTable(dtCoursesubjectId.Rows(j).Item("CourseSubjectTrialId")), i).Value
                        gradept = dgvTrialMarkEntryRpt.Item(hashTable(dtCoursesubjectId.Rows(j).Item("CourseSubjectTrialId")), i).Value
                        ' "/GradePoint," is added only when the score cell is not DBNull. Example:
                        ' a score of 45 with GradePoint 50 gives "45/50,".
                        If IsDBNull(dgvTrialMarkEntryRpt.Item(hashTable(dtCoursesubjectId.Rows(j).Item("CourseSubjectTrialId")), i).Value) = False Then
                            CourseSheet = CourseSheet & "/" & dtCoursesubjectId.Rows(j).Item("GradePoint") & ","
                        End If
                    End If
                    If scoreSheetSetting.Contains("G") = True Then
                        CourseSheet = CourseSheet & dgvTrialMarkEntryRpt.Item(hashTable(dtCoursesubjectId.Rows.Item(j).Item("CourseSubjectTrialId")) + 1, i).Value & ","
                    End If
                    ' Removes the comma left by the last item so each subject closes as
                    ' "(Maths,45/50,A)".
                    CourseSheet = CourseSheet.TrimEnd(",")
                    CourseSheet = CourseSheet & "),"
                Next
                CourseSheet = CourseSheet.TrimEnd(",")
                dtSMS.Rows(count).Item("ScoreSheet") = CourseSheet
                count = count + 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' The first five columns of the dtmemb row go into Code1 of the first five rows of
    ''' ds.Tables(0), so those columns must follow the same order as the Code rows. DBNull values
    ''' become a single space.
    ''' </summary>
    Private Sub fillSMS(ByVal idx As Integer, ByVal dtmemb As DataTable)
        fStr = startStr
        eStr = endStr
        Dim j As Integer
        'filling the table cells with corresponding values
        For j = 0 To 4
            If IsDBNull(dtmemb.Rows(idx)(j)) = True Then
                ds.Tables(0).Rows(j).Item("Code1") = " "
            Else
                ds.Tables(0).Rows(j).Item("Code1") = dtmemb.Rows(idx)(j)
            End If
        Next

        ' Each Code token in fStr and eStr is replaced by its Code1 value, or removed when Code1
        ' is DBNull. The message is startStr's part, then strReplace, then endStr's part.
        For j = 0 To ds.Tables(0).Rows.Count - 1
            If IsDBNull(ds.Tables(0).Rows(j).Item("Code1")) = False Then
                ds.Tables(0).Rows(j).Item("Code").ToString()
                ds.Tables(0).Rows(j).Item("Code1").ToString()
                fStr = Replace(fStr, ds.Tables(0).Rows(j).Item("Code").ToString(), ds.Tables(0).Rows(j).Item("Code1").ToString())
                eStr = Replace(eStr, ds.Tables(0).Rows(j).Item("Code").ToString(), ds.Tables(0).Rows(j).Item("Code1").ToString())
                rtxtSMS.Text = Trim(fStr & " " & strReplace & " " & eStr)
            Else
                fStr = Replace(fStr, ds.Tables(0).Rows(j).Item("Code").ToString(), "")
                eStr = Replace(eStr, ds.Tables(0).Rows(j).Item("Code").ToString(), "")
                rtxtSMS.Text = Trim(fStr & " " & strReplace & " " & eStr)
            End If
        Next

        rtxtSMS.Text = Trim(rtxtSMS.Text)
        If Trim(rtxtSMS.Text) = "" Then
            rtxtSMS.Clear()
        End If

        'contents filling in table
        dtmemb.Rows(idx).Item("SMS") = Trim(rtxtSMS.Text)
        ' MsgLen counts the characters beyond the length of the rtxtSMSContent text.
        dtmemb.Rows(idx).Item("MsgLen") = rtxtSMS.Text.Length - rtxtSMSContent.Text.Length
        ' MsgCount is refreshed only when it already holds a value. It becomes the number of
        ' segments times the number of mobiles for that row.
        If IsDBNull(dtmemb.Rows(idx).Item("MsgCount")) = False Then
            dtmemb.Rows(idx).Item("MsgCount") = msgcount() * dtmemb.Rows(idx).Item("MobCount")
        End If
        lblSMSCount.Text = msgcount()
    End Sub

    ''' <summary>
    ''' Both lengths are set to 160, so maxLen is always 160 and the result is the ceiling of
    ''' length/160. Example: 161 characters gives 1.00625, CInt rounds it to 1, the quotient exceeds
    ''' 1, so the result is 2. When CInt rounds up, as with 250 (1.5625 to 2), tot is already the
    ''' ceiling.
    ''' </summary>
    Private Function msgcount()
        clsSMSPack.segSMSLen = 160
        clsSMSPack.oneSMSLen = 160
        Dim maxLen As Integer = clsSMSPack.oneSMSLen
        If Len(rtxtSMS.Text) > clsSMSPack.oneSMSLen Then
            maxLen = clsSMSPack.segSMSLen
        End If

        Dim tot As Integer = 0
        Dim quotient As Double = rtxtSMS.TextLength / maxLen
        tot = CInt(quotient)
        If quotient > tot Then
            Return tot + 1
        Else
            Return tot
        End If
    End Function

    ''' <summary>
    ''' The loop body runs at most once and moves firstMember to the next row. On the last row
    ''' nothing changes except the label. totMsgCnt is restored to its value from before the refill.
    ''' </summary>
    Private Sub nextContact()
        Dim temp As Long
        temp = totMsgCnt
        For i = firstMember + 1 To dtSMS.Rows.Count - 1
            firstMember = i
            fillSMS(i, dtSMS)
            totMsgCnt = temp
            Exit For
        Next
        lblSMSCount.Text = msgcount()
    End Sub

    ''' <summary>
    ''' Mirror of nextContact. At row 0 the loop does not run.
    ''' </summary>
    Private Sub prevContact()
        Dim temp As Long
        temp = totMsgCnt
        For i = firstMember - 1 To 0 Step -1
            firstMember = i
            fillSMS(i, dtSMS)
            totMsgCnt = temp
            Exit For
        Next
        lblSMSCount.Text = msgcount()
    End Sub

    ''' <summary>
    ''' Reads Rows(0) directly, so the admission number must match a student. Returns the normalised
    ''' guardian number, "$" plus the raw value when normalisation yields -1, or "" when GMobileno
    ''' is null.
    ''' </summary>
    Function getSMSMobileNo(ByVal AdmissionNo As Long) As String

        Dim dt As DataTable
        dt = getDataTable("SELECT GMobileno From Students WHERE AdmissionNo = " & AdmissionNo, conSchool, Nothing)
        If IsDBNull(dt.Rows(0).Item("GMobileno")) = False Then
            getSMSMobileNo = getCorrectedMobileNo(dt.Rows(0).Item("GMobileno"))
            If CDbl(getSMSMobileNo) = -1 Then
                getSMSMobileNo = "$" & dt.Rows(0).Item("GMobileno")
            Else
                getSMSMobileNo = getSMSMobileNo
            End If
        Else
            getSMSMobileNo = ""
        End If
    End Function


    ''' <summary>
    ''' Returns "-1" (the number converted to a string) for anything it cannot normalise. Otherwise
    ''' it returns a 12-digit value starting with 91.
    ''' </summary>
    Function getCorrectedMobileNo(ByVal MobileNo As String) As String
        'Retruns a valid Mobile nO to send SMS

        'Minimum length
        If Len(MobileNo) < 10 Then
            getCorrectedMobileNo = -1
            Exit Function
        End If
        'First get the first mobile no if more than one
        If InStr(1, MobileNo, ",") > 0 Then
            ' InStr is 1-based, so a separator before position 11 means fewer than 10 characters
            ' precede it. Only the first number in a comma list is kept, and semicolons are used
            ' only when there is no comma.
            If InStr(1, MobileNo, ",") < 11 Then
                getCorrectedMobileNo = -1
                Exit Function
            Else
                getCorrectedMobileNo = Mid(MobileNo, 1, InStr(1, MobileNo, ",") - 1)
                getCorrectedMobileNo = Trim(getCorrectedMobileNo)
            End If
        ElseIf InStr(1, MobileNo, ";") > 0 Then
            If InStr(1, MobileNo, ";") < 11 Then
                getCorrectedMobileNo = -1
                Exit Function
            Else
                getCorrectedMobileNo = Mid(MobileNo, 1, InStr(1, MobileNo, ";") - 1)
                getCorrectedMobileNo = Trim(getCorrectedMobileNo)
            End If
        Else
            getCorrectedMobileNo = Trim(MobileNo)
        End If

        ' If length is 11 remove the preceding 0 only if the mobileno starts with zero.
        ' If length is 10 then pre fix 91 to it.
        ' Also if Mobile no starts with 00[doesnt add 91 to it]
        If Microsoft.VisualBasic.Left(getCorrectedMobileNo, 2) = "00" Then
            getCorrectedMobileNo = -1
        ElseIf Microsoft.VisualBasic.Left(getCorrectedMobileNo, 1) = "0" And Len(getCorrectedMobileNo) = 11 Then
            getCorrectedMobileNo = "91" & Mid(getCorrectedMobileNo, 2)
        ElseIf Len(getCorrectedMobileNo) = 10 Then
            getCorrectedMobileNo = "91" & getCorrectedMobileNo
        ElseIf Microsoft.VisualBasic.Left(getCorrectedMobileNo, 2) = "91" And Len(getCorrectedMobileNo) = 12 Then
            getCorrectedMobileNo = getCorrectedMobileNo
        Else
            getCorrectedMobileNo = -1
        End If

    End Function


    ''' <summary>
    ''' A "$" prefix from getSMSMobileNo marks a number that could not be normalised. MobNo is then
    ''' set to -1 and the raw text goes to InValidMobNo. An empty result leaves MobNo as it was.
    ''' Since fillSMS rewrites rtxtSMS each time, the box shows the last row afterwards.
    ''' </summary>
    Private Sub contentFill()
        For iCnt = 0 To dtSMS.Rows.Count - 1
            Dim mob As String = getSMSMobileNo(dtSMS.Rows(iCnt).Item("AdmissionNo"))
            If mob <> "" Then
                If mob(0) = "$" Then 'if mobile number has been mislabelled as a phone number
                    dtSMS.Rows(iCnt).Item("MobNo") = -1
                    dtSMS.Rows(iCnt).Item("InValidMobNo") = mob.TrimStart("$")
                Else
                    dtSMS.Rows(iCnt).Item("MobNo") = mob
                End If
            End If
            fillSMS(iCnt, dtSMS)
        Next
    End Sub

    ''' <summary>
    ''' Pads on the right when strPos is "Right" and on the left for any other value. Example: ("7",
    ''' 2, "0", "Left") gives "07". strMsg must not be longer than maxLen, because StrDup rejects a
    ''' negative count.
    ''' </summary>
    Private Function SetToLength(strMsg As String, maxLen As Integer, strFill As String, strPos As String) As String
        If strPos = "Right" Then
            strMsg = strMsg & StrDup(maxLen - strMsg.Length, strFill)
        Else
            strMsg = StrDup(maxLen - strMsg.Length, strFill) & strMsg
        End If
        Return strMsg
    End Function

    ''' <summary>
    ''' Creates the LogSMS folder under the startup path if it is missing. Each log is named
    ''' year_MM_DD_hh_mm_ss.txt with each part padded to two digits, so every second gets its own
    ''' file. AppendText creates or appends, and the caller owns the returned writer and must close
    ''' it.
    ''' </summary>
    Private Function OpenLogFile() As StreamWriter
        Dim sFile As String = Application.StartupPath

        sFile = sFile & "\LogSMS"

        'Create Directory if it doesn't exist
        If Not Directory.Exists(sFile) Then
            Directory.CreateDirectory(sFile)
        End If
        Dim sDay, sMonth, sYear As String
        Dim sHour, sMin, sSec As String
        Dim sDate As String
        sDay = DateTime.Now.Date.Day
        sMonth = DateTime.Now.Date.Month
        sYear = DateTime.Now.Date.Year
        sHour = DateTime.Now.Hour
        sMin = DateTime.Now.Minute
        sSec = DateTime.Now.Second

        sDate = sYear & "_" & Me.SetToLength(sMonth, 2, "0", "Left") & "_" & Me.SetToLength(sDay, 2, "0", "Left") & "_" & Me.SetToLength(sHour, 2, "0", "Left") & "_" & Me.SetToLength(sMin, 2, "0", "Left") & "_" & Me.SetToLength(sSec, 2, "0", "Left")
        Return File.AppendText(sFile & "\" & sDate & ".txt")
    End Function

    Private Function OpenLogFile(logType As String) As StreamWriter
        ' logType is joined directly onto the startup path, so it must start with a separator.
        ' Passing "\LogSMS" gives the same folder as the parameterless overload.
        Dim sFile As String = Application.StartupPath & logType

        'Create Directory if it doesn't exist
        If Not Directory.Exists(sFile) Then
            Directory.CreateDirectory(sFile)
        End If
        Dim sDay, sMonth, sYear As String
        Dim sHour, sMin, sSec As String
        Dim sDate As String
        sDay = DateTime.Now.Date.Day
        sMonth = DateTime.Now.Date.Month
        sYear = DateTime.Now.Date.Year
        sHour = DateTime.Now.Hour
        sMin = DateTime.Now.Minute
        sSec = DateTime.Now.Second

        sDate = sYear & "_" & Me.SetToLength(sMonth, 2, "0", "Left") & "_" & Me.SetToLength(sDay, 2, "0", "Left") & "_" & Me.SetToLength(sHour, 2, "0", "Left") & "_" & Me.SetToLength(sMin, 2, "0", "Left") & "_" & Me.SetToLength(sSec, 2, "0", "Left")
        Return File.AppendText(sFile & "\" & sDate & ".txt")
    End Function
#End Region
End Class
