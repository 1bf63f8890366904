' Builds a per-student SMS for the trial mark entry report. SMScontentChange clears startStr,
' endStr and strReplace, then retriveDatas splits the chosen format's rows around its ContentsId 2
' row. The part before becomes startStr, that row's text becomes strReplace, and the rest becomes
' endStr, with literal words and {…} placeholders. dtSMSColAdd and dsColAdd create the dtSMS and
' ds tables, and fillScoreSheet writes each ticked student's marks into dtSMS. fillSMS then
' replaces the placeholders for one dtSMS row and shows the message in rtxtSMS, and nextContact
' and prevContact move firstMember to step through the rows. The templates must be built and
' ScoreSheet filled before fillSMS runs, because fillSMS only reads them.
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms
Imports eSS
Imports Newtonsoft.Json
Imports System.Web
Partial Public Class frmTrialMarkEntryRpt
    Inherits Form





    ''' <summary>
    ''' Returns the course-subject trials of the chosen term, trial and assessment that have mark
    ''' entry rows. When cboSubject is -9999, every subject in the combo is used. Selected values
    ''' are joined into the SQL text rather than passed as parameters.
    ''' </summary>
    Private Function fillMarkEntryDoneCourseSubj() As DataTable
        Dim whereClause As String = " 1 = 1"
        Dim strClause As String = ""
        If cboSubject.SelectedValue <> -9999 Then
            whereClause += " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        Else
            ' Item 0 is skipped, and a comma follows every Id but the last. For items 1..3 with
            ' Ids 5, 7 and 9, this gives "IN (5,7,9)".
            For i As Integer = 1 To cboSubject.Items.Count - 1
                Dim drvRow As DataRowView = CType(cboSubject.Items(i), DataRowView)
                If i <> cboSubject.Items.Count - 1 Then
                    strClause = strClause & drvRow("Id") & ","
                Else
                    strClause = strClause & drvRow("Id")
                End If
            Next
            whereClause += " AND USACourseSubject.CourseSubjectId IN (" + strClause + ")"
        End If


        Return getDataTable("SELECT USACourseSubject.CourseSubjectId,USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectTrial.MaxMark
        FROM (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " +
                            "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " +
                            "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId" +
                            " where " + whereClause + " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue &
                            " Order by USACourseSubject.SlOrder,USASubjectMaster.SubjectName", conSchool)

    End Function
    ''' <summary>
    ''' Returns True once any grid row has column 0 ticked, whether the value is True,
    ''' CheckState.Checked or 1. Exit For stops at the first hit, so chkCnt is never more than 1.
    ''' </summary>
    Private Function isValidCheck() As Boolean
        Dim i, chkCnt As Integer
        Dim chkCell As DataGridViewCell
        chkCnt = 0
        For i = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1

            chkCell = dgvTrialMarkEntryRpt(0, i)
            If chkCell.Value = True Or chkCell.Value = CheckState.Checked Or chkCell.Value = 1 Then
                chkCnt = chkCnt + 1
                Exit For
            End If
            chkCell = Nothing
        Next
        If chkCnt = 0 Then
            isValidCheck = False
        Else
            isValidCheck = True
        End If
    End Function

    ''' <summary>
    ''' Checks run in this order and stop at the first failure: there is data, then a student is
    ''' ticked, then the network, the active provider and the SMS balance. Only the first two show a
    ''' message and move focus here.
    ''' </summary>
    Private Function isValidSMS() As Boolean
        If dt.Rows.Count = 0 Then
            uMsgE("No data found")
            isValidSMS = False
            btnView.Focus()
            Exit Function
        End If
        If Not isValidCheck() Then
            uMsgE("Select Student")
            isValidSMS = False
            dgvTrialMarkEntryRpt.Focus()
            Exit Function
        End If
        If Not isNetwork() Then
            Return False
        End If
        If Not clsSMSPack.activeProvider Then
            Return False
        End If
        If Not clsSMSPack.showSMSBalance() Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same data and selection checks as isValidSMS, but without the network, provider and balance
    ''' checks.
    ''' </summary>
    Private Function isValidSMSStud() As Boolean
        If dt.Rows.Count = 0 Then
            uMsgE("No data found")
            isValidSMSStud = False
            btnView.Focus()
            Exit Function
        End If
        If Not isValidCheck() Then
            uMsgE("Select Student")
            isValidSMSStud = False
            dgvTrialMarkEntryRpt.Focus()
            Exit Function
        End If

        Return True
    End Function

    Private Sub membCount()
        membCnt = 0
        membCnt = dt.Rows.Count

    End Sub

    ''' <summary>
    ''' Uses a parameter to ask whether the format in cmbFormat has a ContentsId 2 row. When there
    ''' is no row, ExecuteScalar gives Nothing, CByte turns it into 0, and the result is False.
    ''' </summary>
    Private Function isIncludeContentInFormat()
        Dim strSQL As String = "Select 1 FROM CustomSMSFormatDet WHERE FormatId=? And ContentsId=2"
        Dim cmd As New OleDbCommand(strSQL, conReg)
        cmd.Parameters.AddWithValue("@FormatId", cmbFormat.SelectedValue)
        If CByte(cmd.ExecuteScalar) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Maps a content id to the placeholder that fillSMS later replaces. An id not listed here
    ''' leaves the result Nothing, which adds nothing when concatenated. "{Name} " carries its own
    ''' trailing space.
    ''' </summary>
    Private Function SmsShowFormat(contentsId As Integer) As String


        If contentsId = 10 Then
            SmsShowFormat = "{Name} "
        ElseIf contentsId = 9 Then
            SmsShowFormat = "{GName}"
        ElseIf contentsId = 11 Then
            SmsShowFormat = "{ScoreSheet}"
        ElseIf contentsId = 12 Then
            SmsShowFormat = "{PermanentAddress}"
        ElseIf contentsId = 13 Then
            SmsShowFormat = "{PresentAddress}"
        ElseIf contentsId = 14 Then
            SmsShowFormat = "{Area}"
        ElseIf contentsId = 15 Then
            SmsShowFormat = "{District}"
        ElseIf contentsId = 16 Then
            SmsShowFormat = "{DOB}"
        ElseIf contentsId = 17 Then
            SmsShowFormat = "{OffAddress}"
        ElseIf contentsId = 18 Then
            SmsShowFormat = "{Designation}"
        ElseIf contentsId = 19 Then
            SmsShowFormat = "{Qualification}"
        ElseIf contentsId = 20 Then
            SmsShowFormat = "{BloodGroup}"
        ElseIf contentsId = 21 Then
            SmsShowFormat = "{MobileNo}"
        ElseIf contentsId = 22 Then
            SmsShowFormat = "{PhoneNo}"
        ElseIf contentsId = 23 Then
            SmsShowFormat = "{OffPhNo}"
        ElseIf contentsId = 24 Then
            SmsShowFormat = "{Religion}"
        ElseIf contentsId = 25 Then
            SmsShowFormat = "{Caste}"
        ElseIf contentsId = 26 Then
            SmsShowFormat = "{Email}"
        ElseIf contentsId = 27 Then
            SmsShowFormat = "{Occupation}"
        ElseIf contentsId = 28 Then
            SmsShowFormat = "{MemberType}"
        ElseIf contentsId = 29 Then
            SmsShowFormat = "{Date Of joining}"
        ElseIf contentsId = 32 Then
            SmsShowFormat = "{Assessment}"
        ElseIf contentsId = 30 Then
            SmsShowFormat = "{Division}"
        End If
    End Function
    ''' <summary>
    ''' Reads the format rows in SlOrder and appends to startStr, strReplace and endStr without
    ''' clearing them, so the caller must reset them first. Ids below 9 add their Contents text, and
    ''' ids above 8 add the placeholder from SmsShowFormat. For example, rows (1,"Dear"), (10),
    ''' (2,"your marks"), (11) give startStr " Dear {Name} ", strReplace "your marks" and endStr "
    ''' {ScoreSheet}".
    ''' </summary>
    Public Function retriveDatas(ByVal formatId As Long)
        Dim strSQL As String
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand
        Dim da As OleDb.OleDbDataAdapter
        Dim srcData As DataSet
        da = New OleDb.OleDbDataAdapter
        srcData = New DataSet
        strSQL = "Select * FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " ORDER BY SlOrder"

        cmd = New OleDb.OleDbCommand(strSQL, conReg)
        da = New OleDb.OleDbDataAdapter(cmd)
        da.Fill(srcData)
        ' Starts at 0 and becomes 1 at the first ContentsId 2 row, so every later row goes to
        ' endStr. If several ContentsId 2 rows exist, strReplace keeps the last one's text.
        Dim isIncludeContent As Integer
        For i As Integer = 0 To srcData.Tables(0).Rows.Count - 1
            If (srcData.Tables(0).Rows(i)("ContentsId") = 2) Then
                strReplace = srcData.Tables(0).Rows(i)("Contents")
                isIncludeContent = 1
            Else
                If isIncludeContent = 0 Then
                    If srcData.Tables(0).Rows(i)("ContentsId") < 9 Then
                        ' Only these two exact texts are joined to the preceding text without a
                        ' space. Every other piece before the content row gets a leading space.
                        If srcData.Tables(0).Rows(i)("ContentsId") = 3 And srcData.Tables(0).Rows(i)("Contents") = "as Follows:-" Then
                            startStr = startStr & srcData.Tables(0).Rows(i)("Contents")
                        ElseIf srcData.Tables(0).Rows(i)("ContentsId") = 4 And srcData.Tables(0).Rows(i)("Contents") = "of" Then
                            startStr = startStr & srcData.Tables(0).Rows(i)("Contents")

                        Else
                            startStr = startStr & " " & srcData.Tables(0).Rows(i)("Contents")
                        End If
                    End If
                    If srcData.Tables(0).Rows(i)("ContentsId") > 8 Then
                        startStr = startStr & " " & SmsShowFormat(srcData.Tables(0).Rows(i)("ContentsId"))
                    End If

                Else

                    ' After the content row, every piece, literal or placeholder, is added with a
                    ' leading space.
                    If srcData.Tables(0).Rows(i)("ContentsId") < 9 Then

                        endStr = endStr & " " & srcData.Tables(0).Rows(i)("Contents")

                    End If
                    If srcData.Tables(0).Rows(i)("ContentsId") > 8 Then

                        endStr = endStr & " " & SmsShowFormat(srcData.Tables(0).Rows(i)("ContentsId"))

                    End If

                End If
            End If


        Next
    End Function


    ''' <summary>
    ''' Same test as isIncludeContentInFormat, but it takes the formatId as an argument and writes
    ''' it into the SQL text.
    ''' </summary>
    Private Function isCustFmtDet(ByVal formatId As Integer)
        Dim strSQL As String = "Select 1 FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " And ContentsId=2"
        If CByte(New OleDbCommand(strSQL, conReg).ExecuteScalar) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the format has a ContentsId 2 row. Only in that case is the sender
    ''' code added to endStr after two carriage returns, when IncludeSender is "1" and the position
    ''' is "Bottom".
    ''' </summary>
    Private Function SMScontentChange(ByVal msgStrg As String, ByVal formatId As Long)


        startStr = ""
        endStr = ""
        strReplace = ""

        Call retriveDatas(formatId)


        If isCustFmtDet(formatId) Then

            If clsDataset.IncludeSender = "1" And clsDataset.senderPosition = "Bottom" Then
                endStr = endStr + vbCr + vbCr + clsDataset.senderCode
            End If


            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' For each ticked grid row, writes a score sheet string into dtSMS row s, but only if that
    ''' row's AdmissionNo equals grid column 5. This relies on dtSMS holding the ticked students in
    ''' grid order. After a mismatch, s does not advance, so the next ticked row is compared with
    ''' the same dtSMS row.
    ''' </summary>
    Private Sub fillScoreSheet()
        Dim s As Integer = 0
        Dim absentsign As String = getParams("USA_ABSENT_CHARACTER", conReg)
        For row1 As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1


            If dgvTrialMarkEntryRpt.Item(0, row1).Value = True Then

                If dtSMS.Rows(s)("AdmissionNo") = dgvTrialMarkEntryRpt.Item(5, row1).Value Then
                    Dim scoreSheetString As String = ""
                    ' Builds the header from the ticked options, and TrimEnd removes the last
                    ' comma. For example, Score and Grade ticked with another format give
                    ' "(Sub-Score,Grade)".
                    If cmbFormat.Text = "Assessment Mark Entry Report" Then

                        scoreSheetString = "(Subject"

                    Else

                        scoreSheetString = "(Sub"

                    End If

                    If chkScore.Checked = True Then
                        scoreSheetString += "-Score,"
                    End If
                    If ChkPerentage.Checked = True Then
                        scoreSheetString += "Perc.,"
                    End If
                    If chkGradeForSms.Checked = True Then
                        scoreSheetString += "Grade"
                    End If
                    scoreSheetString = scoreSheetString.TrimEnd(",")
                    scoreSheetString += ")"

                    ' Each subject adds "(name-values)," where the name comes from
                    ' Information3List at the same index. htTrial gives the grid column of the
                    ' subject's mark, and the next two columns are read for the P and G parts.
                    For col1 As Integer = 0 To dtCoursesubjectId.Rows.Count - 1
                        scoreSheetString += "("


                        scoreSheetString = scoreSheetString + Information3List(col1) + "-"
                        ' The form setting is read again for every subject. It is searched for the
                        ' letters S, P and G, which choose the mark, the column after it and the
                        ' column two after it.
                        Dim scoreSettings As Object = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg)
                        If scoreSettings.Contains("S") = True Then
                            scoreSheetString = scoreSheetString & dgvTrialMarkEntryRpt.Item(htTrial(dtCoursesubjectId.Rows(col1)("CourseSubjectTrialId")), row1).Value
                            Dim markCell = dgvTrialMarkEntryRpt.Item(htTrial(dtCoursesubjectId.Rows(col1)("CourseSubjectTrialId")), row1)
                            Dim markValue = markCell.Value
                            Dim valueCell = dgvTrialMarkEntryRpt.Item(htTrial(dtCoursesubjectId.Rows(col1)("CourseSubjectTrialId")), row1)
                            ' An empty cell gets no denominator, and a cell equal to the absent
                            ' sign gets only a comma. Otherwise "/Weightage" or "/MaxMark" is
                            ' added. With mark 45, MaxMark 50, setting "SG", grade A and name
                            ' "Eng", the result is "(Eng-45/50,A),".
                            If Not valueCell.Value = Nothing Then
                                Dim absentCell = dgvTrialMarkEntryRpt.Item(htTrial(dtCoursesubjectId.Rows(col1)("CourseSubjectTrialId")), row1)
                                If absentCell.Value = absentsign Then
                                    scoreSheetString += ","
                                Else
                                    If rbnConToWeightage.Checked Then
                                        scoreSheetString += "/" & dtCoursesubjectId.Rows(col1)("Weightage") & ","
                                    Else
                                        scoreSheetString += "/" & dtCoursesubjectId.Rows(col1)("MaxMark") & ","
                                    End If
                                End If
                            End If
                        End If
                        If scoreSettings.Contains("P") = True Then

                            scoreSheetString = scoreSheetString & dgvTrialMarkEntryRpt.Item(htTrial(dtCoursesubjectId.Rows(col1)("CourseSubjectTrialId")) + 1, row1).Value & ","
                        End If
                        If scoreSettings.Contains("G") = True Then

                            scoreSheetString = scoreSheetString & dgvTrialMarkEntryRpt.Item(htTrial(dtCoursesubjectId.Rows(col1)("CourseSubjectTrialId")) + 2, row1).Value & ","
                        End If
                        ' Removes every trailing comma left by the last part, so a subject with
                        ' only an absent mark becomes "(Eng-AB)".
                        scoreSheetString = scoreSheetString.TrimEnd(",")
                        scoreSheetString += "),"


                    Next
                    ' Drops the comma after the final subject before the string is stored in the
                    ' ScoreSheet column.
                    scoreSheetString = scoreSheetString.TrimEnd(",")
                    dtSMS.Rows(s)("ScoreSheet") = scoreSheetString
                    s = s + 1
                End If
            End If
        Next


    End Sub



    ''' <summary>
    ''' The columns btnSMS_Click, contentFill and sendMsg use (written from those callers, as in
    ''' frmToolRpt). fillSMS reads the first six into the placeholders of ds in the same order.
    ''' </summary>
    Private Sub dtSMSColAdd()
        For Each col As String In {"AdmissionNo", "Name", "GName", "ScoreSheet", "Assessment", "Division", "InValidMobNo", "MobNo", "Email", "SMS", "MobCount", "MsgLen", "MsgCount"}
            dtSMS.Columns.Add(col)
        Next
    End Sub

    ''' <summary>The placeholders fillSMS replaces (Code) with the student's values (Code1).</summary>
    Private Sub dsColAdd()
        ds.Tables.Add()
        ds.Tables(0).Columns.Add("Code")
        ds.Tables(0).Columns.Add("Code1")
        For Each code As String In {"{AdmissionNo}", "{Name}", "{GName}", "{ScoreSheet}", "{Assessment}", "{Division}"}
            ds.Tables(0).Rows.Add(code, "")
        Next
    End Sub

    ''' <summary>
    ''' Works on the copies fStr and eStr, so startStr and endStr stay unchanged for the next
    ''' student. The first six columns of row idx are paired by position with the six placeholders
    ''' from dsColAdd. A DBNull value becomes a single space.
    ''' </summary>
    Private Sub fillSMS(ByVal idx As Integer, ByVal dtmemb As DataTable)

        Dim i As Integer


        fStr = startStr
        eStr = endStr

        For i = 0 To 5
            If IsDBNull(dtmemb.Rows(idx)(i)) Then
                ds.Tables(0).Rows(i)("Code1") = " "
            Else
                ds.Tables(0).Rows(i)("Code1") = dtmemb.Rows(idx)(i)
            End If
        Next

        For row As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If Not IsDBNull(ds.Tables(0).Rows(row)("Code1")) Then
                Dim str1 As String = ds.Tables(0).Rows(row)("Code").ToString
                Dim str2 As String = ds.Tables(0).Rows(row)("Code1").ToString
                ' Uses VB Replace on both halves, then rebuilds the message as fStr, strReplace
                ' and eStr separated by spaces. Only the assignment after the last placeholder row
                ' is kept.
                fStr = Replace(fStr, ds.Tables(0).Rows(row)("Code").ToString, ds.Tables(0).Rows(row)("Code1").ToString)
                eStr = Replace(eStr, ds.Tables(0).Rows(row)("Code").ToString, ds.Tables(0).Rows(row)("Code1").ToString)
                rtxtSMS.Text = Trim(fStr & " " & strReplace & " " & eStr)
            Else

                fStr = Replace(fStr, ds.Tables(0).Rows(row)("Code").ToString, "")
                eStr = Replace(eStr, ds.Tables(0).Rows(row)("Code").ToString, "")
                rtxtSMS.Text = Trim(fStr & " " & strReplace & " " & eStr)

            End If
        Next

        ' remove empty data leaving no single space
        rtxtSMS.Text = Trim(rtxtSMS.Text)
        If Trim(rtxtSMS.Text) = "" Then
            rtxtSMS.Clear()
        End If
        dtmemb.Rows(idx)("SMS") = Trim(rtxtSMS.Text)
        ' MsgLen is the message length minus the current length of rtxtSMSContent's text.
        dtmemb.Rows(idx)("MsgLen") = rtxtSMS.Text.Length - rtxtSMSContent.Text.Length
        ' MsgCount is multiplied by MobCount only when MsgCount already holds a value. A DBNull
        ' MsgCount is left as it is.
        If Not IsDBNull(dtmemb.Rows(idx)("MsgCount")) Then
            dtmemb.Rows(idx)("MsgCount") = msgcount() * dtmemb.Rows(idx)("MobCount")
        End If


        lblSMSCount.Text = msgcount()
    End Sub
    ''' <summary>
    ''' Both lengths are set to 160, so ln is always 160 and the result is the text length divided
    ''' by 160, rounded up. 161 characters give 1.00625, which rounds to 1 and is less than 1.00625,
    ''' so the result is 2. With 400 characters, 2.5 rounds to even 2, so the result is 3. An empty
    ''' text gives 0.
    ''' </summary>
    Private Function msgcount()
        clsSMSPack.segSMSLen = 160
        clsSMSPack.oneSMSLen = 160

        Dim ln As Integer
        ln = clsSMSPack.oneSMSLen
        If Len(rtxtSMS.Text) > clsSMSPack.oneSMSLen Then
            ln = clsSMSPack.segSMSLen
        End If

        Dim actMsg As Integer = 0
        Dim ipmsg As Double = CDbl(rtxtSMS.TextLength / ln)
        actMsg = Math.Round(ipmsg)
        If ipmsg > actMsg Then
            Return (actMsg + 1)
        Else
            Return (actMsg)
        End If

    End Function
    ''' <summary>
    ''' The loop body runs at most once and moves firstMember to the next dtSMS row. On the last
    ''' row, only the label is refreshed. totMsgCnt is saved before fillSMS and written back after
    ''' it.
    ''' </summary>
    Private Sub nextContact()
        Dim tmpSMSCount As Long

        tmpSMSCount = totMsgCnt
        For idx As Integer = firstMember + 1 To dtSMS.Rows.Count - 1
            firstMember = idx
            fillSMS(idx, dtSMS)
            totMsgCnt = tmpSMSCount
            Exit For
        Next
        lblSMSCount.Text = msgcount()
    End Sub
    ''' <summary>
    ''' Mirror of nextContact that moves to the previous row. At row 0 the loop does not run and
    ''' firstMember stays the same.
    ''' </summary>
    Private Sub prevContact()
        Dim tmpSMSCount As Long
        tmpSMSCount = totMsgCnt
        For idx As Integer = firstMember - 1 To 0 Step -1
            firstMember = idx
            fillSMS(idx, dtSMS)
            totMsgCnt = tmpSMSCount
            Exit For
        Next
        lblSMSCount.Text = msgcount()
    End Sub
End Class
