' Builds per-student score-sheet text and SMS messages for the tabulation report, then sends them
' and logs each outcome. fillScoreSheet reads distinct rows from dtRpt and writes a bracketed
' summary into each dtSMS row's ScoreSheet column. contentFill looks up and normalises each
' student's mobile number, then calls fillSMS, which fills the start and end templates from that
' row and stores the message text, its length and its segment count. nextContact and prevContact
' move firstMember by one row and render it in rtxtSMS. sendMsg walks dtSMS, checks each number,
' sends until msgSend reaches the pack balance, and writes every outcome through the shared writer
' w.
Imports VB = Microsoft.VisualBasic

Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

    Private Sub fillScoreSheet()
        Dim dt1 As New DataTable
        ' ToTable(True, ...) keeps only rows that are distinct across all ten listed columns, so
        ' identical report rows are dropped before per-student filtering.
        dt1 = dtRpt.DefaultView.ToTable(True, "AdmissionNo", "AdmissionNoActual", "CourseSubjectId", "SubjectName", "ShortName", "Score", "TotalMaxMark", "Perc", "Rank", "TotalScore")

        ' i advances in step with n, so both always point at the same dtSMS row.
        Dim i As Integer = 0
        Dim s As String = ""
        For n As Integer = 0 To dtSMS.Rows.Count - 1
            s = ""
            ' Three check-box combinations are handled. With Studentswise checked and Subjectwise
            ' unchecked, no branch runs and ScoreSheet is set to an empty string.
            If chkSubjectwise.Checked = True And ChkStudentswise.Checked = False Then
                s = "[(Subject - "
                If chkScore.Checked = True Then s += "Score, "
                If ChkPerentage.Checked = True Then s += "Perc., "
                If chkRank.Checked = True Then
                    s += "Rank"
                    If rbnCourse.Checked = True Then
                        s += "(Coursewise), "
                    End If
                    If rbnDivision.Checked = True Then
                        s += "(Divisionwise), "
                    End If
                End If
                ' The trims clean the header's trailing separators. With no boxes checked,
                ' "[(Subject - " becomes "[(Subject" and then "[(Subject)]". With Score and
                ' course-wise Rank checked, the result is "[(Subject - Score, Rank(Coursewise))]".
                s = s.TrimEnd(" ")
                s = s.TrimEnd("-")
                s = s.TrimEnd(" ")
                s = s.TrimEnd(",")
                s += ")]"
                ' AdmissionNo goes into the filter without quotes, so it must be numeric.
                ' CourseSubjectId1 must hold a comma-separated id list for the IN clause.
                Dim dr1() As DataRow = dt1.Select("AdmissionNo = " & dtSMS.Rows(n)("AdmissionNo") & " AND CourseSubjectId IN (" & dtSMS.Rows(n)("CourseSubjectId1") & ")")
                For Each drw As DataRow In dr1
                    s += "["
                    s &= drw("ShortName")
                    If Not IsDBNull(drw("Score")) Then
                        s += "- "
                        ' The subject entries follow the SHOW_SCORESHEET setting (S = score/max, P
                        ' = percentage, G = rank), not the check boxes used for the header. The
                        ' two can therefore differ.
                        Dim showScoreSheet = getFormSettings(Name, "SHOW_SCORESHEET", conReg, Nothing)
                        If showScoreSheet.Contains("S") = True Then
                            s = s & drw("Score") & "/" & drw("TotalMaxMark") & ", "
                        End If
                        If showScoreSheet.Contains("P") = True Then
                            s = s & drw("Perc") & ", "
                        End If
                        If showScoreSheet.Contains("G") = True Then
                            s = s & drw("Rank") & ", "
                        End If
                    End If
                    ' For example, "[Eng- 45/50, 90, " trims to "[Eng- 45/50, 90" and becomes
                    ' "[Eng- 45/50, 90],". A null score, or a setting with none of S/P/G, leaves
                    ' "[Eng],".
                    s = s.TrimEnd(" ")
                    s = s.TrimEnd("-")
                    s = s.TrimEnd(" ")
                    s = s.TrimEnd(",")
                    s += "],"
                Next
                ' Drops the comma after the last subject entry.
                s = s.TrimEnd(" ")
                s = s.TrimEnd(",")

            ElseIf chkSubjectwise.Checked = False And ChkStudentswise.Checked = False Then

                ' Whole-student mode. The header gets "Subject" only when the subject combo's
                ' value is not -9999, and scores are shown against TotalScore instead of
                ' TotalMaxMark.
                s = "["
                If Not cboSubject.SelectedValue = -9999 Then s += "Subject, "
                If chkScore.Checked = True Then s += "Score, "
                If ChkPerentage.Checked = True Then s += "Perc., "
                If chkRank.Checked = True Then
                    s += "Rank"
                    If rbnCourse.Checked = True Then
                        s += "(Coursewise), "
                    End If
                    If rbnDivision.Checked = True Then
                        s += "(Divisionwise), "
                    End If
                End If
                s = s.TrimEnd(" ")
                s = s.TrimEnd(",")
                s += "]"

                Dim dr1() As DataRow = dt1.Select("AdmissionNo = " & dtSMS.Rows(n)("AdmissionNo"))
                For Each drw As DataRow In dr1
                    ' Rows with a null score add an entry only when a subject is selected, and
                    ' that entry holds just the subject's text. Otherwise the row adds nothing.
                    If Not IsDBNull(drw("Score")) Then
                        s += "["
                        If Not cboSubject.SelectedValue = -9999 Then
                            s += cboSubject.Text
                            s += ","
                        End If
                        Dim showScoreSheet = getFormSettings(Name, "SHOW_SCORESHEET", conReg, Nothing)
                        If showScoreSheet.Contains("S") = True Then
                            s = s & drw("Score") & "/" & drw("TotalScore") & ", "
                        End If
                        If showScoreSheet.Contains("P") = True Then
                            s = s & drw("Perc") & ", "
                        End If
                        If showScoreSheet.Contains("G") = True Then
                            s = s & drw("Rank") & ", "
                        End If

                        s = s.TrimEnd(" ")
                        s = s.TrimEnd(",")
                        s += "],"
                    ElseIf Not cboSubject.SelectedValue = -9999 Then
                        s = s & "[" & cboSubject.Text
                        s += "],"
                    End If
                Next

                s = s.TrimEnd(" ")
                s = s.TrimEnd(",")
            ElseIf chkSubjectwise.Checked = True And ChkStudentswise.Checked = True Then

                ' Combined mode wraps every subject in parentheses inside a single bracket, e.g.
                ' "[(Eng - 45/50),(Mat - 40/50)]" after the closing bracket is added below.
                s = "[(Subject - "
                If chkScore.Checked = True Then s += "Score, "
                If ChkPerentage.Checked = True Then s += "Perc., "
                If chkRank.Checked = True Then
                    s += "Rank"
                    If rbnCourse.Checked = True Then
                        s += "(Coursewise), "
                    End If
                    If rbnDivision.Checked = True Then
                        s += "(Divisionwise), "
                    End If
                End If
                s = s.TrimEnd(" ")
                s = s.TrimEnd("-")
                s = s.TrimEnd(" ")
                s = s.TrimEnd(",")
                s += ")]"

                Dim dr1() As DataRow = dt1.Select("AdmissionNo = " & dtSMS.Rows(n)("AdmissionNo"))
                s += "["
                For Each drw As DataRow In dr1

                    s += "("

                    s &= drw("ShortName")
                    If Not IsDBNull(drw("Score")) Then
                        s += " - "
                        Dim showScoreSheet = getFormSettings(Name, "SHOW_SCORESHEET", conReg, Nothing)
                        If showScoreSheet.Contains("S") = True Then
                            s = s & drw("Score") & "/" & drw("TotalMaxMark") & ", "
                        End If
                        If showScoreSheet.Contains("P") = True Then
                            s = s & drw("Perc") & ", "
                        End If
                        If showScoreSheet.Contains("G") = True Then
                            s = s & drw("Rank") & ", "
                        End If
                    End If
                    s = s.TrimEnd(" ")
                    s = s.TrimEnd("-")
                    s = s.TrimEnd(" ")
                    s = s.TrimEnd(",")
                    s += "),"

                Next
                s = s.TrimEnd(" ")
                s = s.TrimEnd(",")
                s += "]"
            End If
            ' Overwrites ScoreSheet on every pass, so rerunning the method rebuilds all rows from
            ' the current check boxes.
            dtSMS.Rows(i)("ScoreSheet") = s
            i = i + 1
        Next
    End Sub

    Private Sub fillSMS(ByVal idx As Integer, ByVal dtmemb As DataTable)
        ' Resets the working templates from startStr/endStr on every call, so substitutions from
        ' the previous row do not carry over.
        fStr = startStr
        eStr = endStr
        ' Copies the first seven columns of the row, in column order, into Code1 of ds.Tables(0)
        ' rows 0 to 6. This requires that table to have at least seven rows. Nulls become a single
        ' space, so these seven rows are never null afterwards.
        For i As Integer = 0 To 6
            If IsDBNull(dtmemb.Rows(idx)(i)) Then
                ds.Tables(0).Rows(i)("Code1") = " "
            Else
                ds.Tables(0).Rows(i)("Code1") = dtmemb.Rows(idx)(i)
            End If
        Next

        ' Each Code placeholder is replaced by its Code1 value in both templates. Only rows past
        ' index 6 can still have a null Code1, and their placeholders are removed instead. rtxtSMS
        ' is rebuilt on each pass as start + strReplace + end, so the last pass decides the text.
        For k As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If Not IsDBNull(ds.Tables(0).Rows(k)("Code1")) = True Then
                Dim s1, s2 As String
                s1 = ds.Tables(0).Rows(k)("Code").ToString
                s2 = ds.Tables(0).Rows(k)("Code1").ToString
                fStr = Replace(fStr, ds.Tables(0).Rows(k)("Code").ToString, ds.Tables(0).Rows(k)("Code1").ToString)
                eStr = Replace(eStr, ds.Tables(0).Rows(k)("Code").ToString, ds.Tables(0).Rows(k)("Code1").ToString)
                rtxtSMS.Text = Trim(fStr + " " + strReplace + " " + eStr)
            Else
                fStr = Replace(fStr, ds.Tables(0).Rows(k)("Code").ToString, "")
                eStr = Replace(eStr, ds.Tables(0).Rows(k)("Code").ToString, "")
                rtxtSMS.Text = Trim(fStr + " " + strReplace + " " + eStr)
            End If
        Next

        rtxtSMS.Text = Trim(rtxtSMS.Text)
        ' Text that is all whitespace clears the box, so the stored SMS and the segment count
        ' reflect an empty message.
        If Trim(rtxtSMS.Text) = "" Then rtxtSMS.Clear()
        dtmemb.Rows(idx)("SMS") = Trim(rtxtSMS.Text)
        ' MsgLen records how much longer the full message is than the text in rtxtSMSContent.
        dtmemb.Rows(idx)("MsgLen") = rtxtSMS.Text.Length - rtxtSMSContent.Text.Length

        ' MsgCount is updated only when it already holds a value. It becomes segments times
        ' MobCount.
        If Not IsDBNull(dtmemb.Rows(idx)("MsgCount")) Then
            dtmemb.Rows(idx)("MsgCount") = msgcount() * dtmemb.Rows(idx)("MobCount")
        End If
        lblSMSCount.Text = msgcount()
    End Sub

    Private Function msgcount() As Object
        ' Both lengths are set to 160, so oneLen is always 160 and the function returns the
        ' ceiling of TextLength / 160. An empty box gives 0.
        clsSMSPack.segSMSLen = 160
        clsSMSPack.oneSMSLen = 160
        Dim oneLen As Integer = clsSMSPack.oneSMSLen
        If Len(rtxtSMS.Text) > clsSMSPack.oneSMSLen Then
            oneLen = clsSMSPack.segSMSLen
        End If
        Dim cntL As Integer = 0
        Dim Block As Double = rtxtSMS.TextLength / oneLen
        ' Assigning the Double to an Integer rounds it, and the check below turns this into a
        ' ceiling. For 250 chars, Block 1.5625 rounds to 2 and 2 is returned. For 400 chars, Block
        ' 2.5 rounds to 2, Block > 2, and 3 is returned.
        cntL = Block
        If Block > cntL Then
            Return cntL + 1
        Else
            Return cntL
        End If
    End Function

    Private Sub nextContact()
        ' The loop body runs at most once, so firstMember moves forward by one row. On the last
        ' row it stays put. totMsgCnt is saved and restored so any change during the render is
        ' discarded.
        Dim tmpTotMsgCnt As Long = totMsgCnt
        For i As Integer = firstMember + 1 To dtSMS.Rows.Count - 1
            firstMember = i
            fillSMS(i, dtSMS)
            totMsgCnt = tmpTotMsgCnt
            Exit For
        Next
        lblSMSCount.Text = msgcount()
    End Sub

    Private Sub prevContact()
        Dim tmpTotMsgCnt As Long = totMsgCnt
        ' Mirror of nextContact. It steps back one row and does nothing at row 0.
        For i As Integer = firstMember - 1 To 0 Step -1
            firstMember = i
            fillSMS(i, dtSMS)
            totMsgCnt = tmpTotMsgCnt
            Exit For
        Next
        lblSMSCount.Text = msgcount()
    End Sub

    Public Function getSMSMobileNo(ByVal AdmissionNo As Long) As String
        ' The function reads Rows(0) directly, so the student must exist. An unusable number comes
        ' back as "$" plus the raw value so callers can tell it apart.
        Dim dt As DataTable = getDataTable("Select GMobileno From Students WHERE AdmissionNo = " & AdmissionNo, conSchool, Nothing)
        If Not IsDBNull(dt.Rows(0)("GMobileno")) Then
            getSMSMobileNo = getCorrectedMobileNo(dt.Rows(0)("GMobileno"))
            If getSMSMobileNo = "-1" Then getSMSMobileNo = "$" & dt.Rows(0)("GMobileno") Else getSMSMobileNo = getSMSMobileNo
        Else
            getSMSMobileNo = ""
        End If
    End Function

    ''' <summary>
    ''' Returns a 12-digit number beginning with 91, or "-1" (the Integer -1 converted to String)
    ''' when the input can't be normalised.
    ''' </summary>
    Public Function getCorrectedMobileNo(ByVal MobileNo As String) As String
        If Len(MobileNo) < 10 Then
            getCorrectedMobileNo = -1
        ElseIf InStr(1, MobileNo, ",") > 0 Then
            If InStr(1, MobileNo, ",") < 11 Then
                getCorrectedMobileNo = -1
            Else
                getCorrectedMobileNo = Mid(MobileNo, 1, InStr(1, MobileNo, ",") - 1)
                getCorrectedMobileNo = Trim(getCorrectedMobileNo)
            End If
        ElseIf InStr(1, MobileNo, ";") > 0 Then
            If InStr(1, MobileNo, ";") < 11 Then
                getCorrectedMobileNo = -1
            Else
                getCorrectedMobileNo = Mid(MobileNo, 1, InStr(1, MobileNo, ";") - 1)
                getCorrectedMobileNo = Trim(getCorrectedMobileNo)
            End If
        Else
            getCorrectedMobileNo = Trim(MobileNo)
        End If
        ' Normalisation: "09876543210" (11 chars with a leading 0) becomes "919876543210",
        ' "9876543210" becomes "919876543210", and a 12-char value starting with 91 is kept. A
        ' leading "00" or any other length gives "-1".
        If VB.Left(getCorrectedMobileNo, 2) = "00" Then
            getCorrectedMobileNo = -1
        ElseIf VB.Left(getCorrectedMobileNo, 1) = "0" And Len(getCorrectedMobileNo) = 11 Then
            getCorrectedMobileNo = "91" & Mid(getCorrectedMobileNo, 2)
        ElseIf Len(getCorrectedMobileNo) = 10 Then
            getCorrectedMobileNo = "91" & getCorrectedMobileNo
        ElseIf VB.Left(getCorrectedMobileNo, 2) = "91" And Len(getCorrectedMobileNo) = 12 Then
            getCorrectedMobileNo = getCorrectedMobileNo
        Else
            getCorrectedMobileNo = -1
        End If
    End Function

    Private Sub contentFill()
        For n As Integer = 0 To dtSMS.Rows.Count - 1
            Dim strMobNo As String = getSMSMobileNo(CLng(dtSMS.Rows(n)("AdmissionNo")))
            ' An empty result leaves MobNo untouched. A "$" result stores -1 in MobNo and keeps
            ' the raw number in InValidMobNo for the log written by sendMsg.
            If Not strMobNo = "" Then
                If strMobNo(0) = "$" Then
                    dtSMS.Rows(n)("MobNo") = -1L
                    dtSMS.Rows(n)("InValidMobNo") = strMobNo.TrimStart("$")
                Else
                    dtSMS.Rows(n)("MobNo") = strMobNo
                End If
            End If
            fillSMS(n, dtSMS)
        Next
    End Sub

    ''' <summary>
    ''' Pads on the right only for "Right" and on the left otherwise. StrDup throws if maxLen is
    ''' shorter than the string, so callers here pass values of at most two characters.
    ''' </summary>
    Private Function SetToLength(ByVal strMsg As String, ByVal maxLen As Integer, ByVal strFill As String, ByVal strPos As String) As String
        If strPos = "Right" Then
            Dim i As Integer = strMsg.Length()
            strMsg = strMsg & StrDup(maxLen - i, strFill)
            SetToLength = strMsg
        Else
            Dim i As Integer = strMsg.Length()
            strMsg = StrDup(maxLen - i, strFill) & strMsg
            SetToLength = strMsg
        End If
    End Function

    Private Function OpenLogFile() As IO.StreamWriter
        Dim str2 As String
        Dim str3 As String
        Dim str4 As String
        Dim str5 As String
        Dim str6 As String
        Dim str7 As String
        Dim str8 As String
        ' The file is named year_MM_dd_HH_mm_ss.txt, e.g. a month of 5 padded to "05". AppendText
        ' adds to an existing file opened within the same second. The caller must close the
        ' returned writer.
        Dim path As String = Application.StartupPath
        path += "\LogSMS"
        If Not IO.Directory.Exists(path) Then IO.Directory.CreateDirectory(path)
        str2 = Date.Now.Date.Day
        str3 = Date.Now.Date.Month
        str4 = Date.Now.Date.Year
        str5 = Date.Now.Hour
        str6 = Date.Now.Minute
        str7 = Date.Now.Second
        str8 = str4 & "_" & SetToLength(str3, 2, "0", "Left") & "_" & SetToLength(str2, 2, "0", "Left") & "_" & SetToLength(str5, 2, "0", "Left") & "_" & SetToLength(str6, 2, "0", "Left") & "_" & SetToLength(str7, 2, "0", "Left")
        Return IO.File.AppendText(path & "\" & str8 & ".txt")
    End Function
    Private Function OpenLogFile(ByVal logType As String) As IO.StreamWriter
        Dim str2 As String
        Dim str3 As String
        Dim str4 As String
        Dim str5 As String
        Dim str6 As String
        Dim str7 As String
        Dim str8 As String
        ' logType is appended to StartupPath with no separator, so it must start with its own path
        ' separator to form a subfolder.
        Dim path As String = Application.StartupPath + logType
        If Not IO.Directory.Exists(path) Then IO.Directory.CreateDirectory(path)
        str2 = Date.Now.Date.Day
        str3 = Date.Now.Date.Month
        str4 = Date.Now.Date.Year
        str5 = Date.Now.Hour
        str6 = Date.Now.Minute
        str7 = Date.Now.Second
        str8 = str4 & "_" & SetToLength(str3, 2, "0", "Left") & "_" & SetToLength(str2, 2, "0", "Left") & "_" & SetToLength(str5, 2, "0", "Left") & "_" & SetToLength(str6, 2, "0", "Left") & "_" & SetToLength(str7, 2, "0", "Left")
        Return IO.File.AppendText(path & "\" & str8 & ".txt")
    End Function

    Private Sub sendMsg()
        Dim bln As Boolean
        Dim status As String = ""
        SendSmsCount = 0
        TotalSmsCount = 0
        ' Nothing is sent or logged unless sendSMS is set. SendSmsCount and TotalSmsCount are
        ' reset before the check.
        If sendSMS = True Then

            For i As Integer = 0 To dtSMS.Rows.Count - 1
                ' When includeCode is "Y", numbers are checked with the country-code validator,
                ' otherwise with the plain one. A null MobNo counts as invalid. mobFlag is only
                ' ever set to True here and never cleared.
                If clsSMSPack.includeCode = "Y" Then
                    If Not IsDBNull(dtSMS.Rows(i)("MobNo")) Then
                        bln = checkMobileCodeValid(dtSMS.Rows(i)("MobNo"))
                    Else
                        bln = False
                    End If
                    If bln = False Then
                        mobFlag = True
                    End If
                Else
                    If Not IsDBNull(dtSMS.Rows(i)("MobNo")) Then
                        bln = checkMobileValid(dtSMS.Rows(i)("MobNo"))
                    Else
                        bln = False
                    End If
                    If bln = False Then mobFlag = True
                End If

                ' msgSend is not reset in this method and grows by each row's MsgCount before that
                ' row is sent. Sending stops at the first valid row found once msgSend has reached
                ' smsBal. TotalSmsCount counts that row even though it is not sent.
                If bln = True And Not IsDBNull(dtSMS.Rows(i)("SMS")) Then
                    TotalSmsCount += 1
                    If msgSend >= clsSMSPack.smsBal Then
                        Exit For
                    Else
                        msgSend += dtSMS.Rows(i)("MsgCount")
                        If clsSMSPack.sendSMSGeneral(dtSMS.Rows(i)("MobNo"), dtSMS.Rows(i)("SMS"), "") = True Then
                            status = "Send"
                            SendSmsCount += 1
                        Else
                            status = "Not send"
                        End If
                        ' Every attempt, whether it succeeds or fails, is written through w, which
                        ' must already be open.
                        setTextTOFile(w, dtSMS.Rows(i)("MobNo"), dtSMS.Rows(i)("Name"), status, dtSMS.Rows(i)("SMS"))
                    End If
                ElseIf bln = False And Not IsDBNull(dtSMS.Rows(i)("MobNo")) Then
                    status = "Invalid Mobile No"
                    setTextTOFile(w, dtSMS.Rows(i)("InValidMobNo"), dtSMS.Rows(i)("Name"), status, dtSMS.Rows(i)("SMS"))
                Else
                    bln = False
                    status = "Invalid Mobile No"
                    setTextTOFile(w, IIf(Not IsDBNull(dtSMS.Rows(i)("MobNo")), dtSMS.Rows(i)("MobNo"), ""), dtSMS.Rows(i)("Name"), status, dtSMS.Rows(i)("SMS"))
                End If
            Next
        End If

    End Sub

End Class
