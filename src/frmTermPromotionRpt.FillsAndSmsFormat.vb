' Builds the column layout, combo lists, validation checks and SMS text for a term and promotion
' mark report. The combos feed each other: the course choice drives the division, term and subject
' lists, and those selections become the filters in the report queries. The SMS path runs in a
' fixed order. SMScontentChange resets the shared startStr, endStr and strReplace and has
' retriveDatas rebuild them from the stored format rows. fillScoreSheet writes a score summary
' into each dtSMS row, and fillSMS then swaps each placeholder code for a member's values to
' produce the final message.
Imports eSSOnline
Imports RALLEREL.eSSPayRoll.eSSClass
Imports RALLEREL.mdlConnection
Imports RALLEREL.mdlDatabase
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlMethods
Imports Microsoft.Reporting.WinForms
Imports RALLEREL.mdlCombo
Partial Public Class frmTermPromotionRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per subject to close its column group, so colnoforpaint is expected to already
    ''' hold that subject's assessment column count. For example, with colnoforpaint = 3 and
    ''' StrGrade = "B", the method adds two total columns and two grade columns, stores 7 for the
    ''' subject, and moves strCol forward by 4.
    ''' </summary>
    Private Sub FillTermSection(ByVal CourseSubjectId As Integer, ByVal maxTotal As Integer)
        ' Records the column index where this subject's term section starts, taken before strCol
        ' is moved past the new columns.
        hashTableTerm.Add(PrevCourseSubjectId, strCol)
        HeaderList.Add("Term Total")
        HeaderList.Add("Term Perc.")
        ColumnWidth.Add(70)
        ColumnWidth.Add(70)
        strCol = strCol + 2
        colnoforpaint = colnoforpaint + 2
        ' "P" adds only a promotion grade column, "T" adds only a term grade column, and "B" adds
        ' both with term grade first. Any other value adds no grade column.
        If StrGrade = "P" Then
            HeaderList.Add("Promotion Grade")
            ColumnWidth.Add(70)
            strCol = strCol + 1
            colnoforpaint = colnoforpaint + 1
        ElseIf StrGrade = "T" Then
            HeaderList.Add("Term Grade")
            ColumnWidth.Add(70)
            strCol = strCol + 1
            colnoforpaint = colnoforpaint + 1
        ElseIf StrGrade = "B" Then
            HeaderList.Add("Term Grade")
            ColumnWidth.Add(70)
            HeaderList.Add("Promotion Grade")
            ColumnWidth.Add(70)
            strCol = strCol + 2
            colnoforpaint = colnoforpaint + 2
        End If
        ' Both maps are keyed by PrevCourseSubjectId, so a subject must pass through here only
        ' once per layout build.
        hashTableSubj.Add(PrevCourseSubjectId, PrevSub)
        hashTableSubjId.Add(PrevCourseSubjectId, colnoforpaint)
        ' The counter is reset so the next subject's group starts counting from zero.
        colnoforpaint = 0
    End Sub

    ''' <summary>
    ''' Stores the admission-number checkbox as 1 or 0 under this form's name. A failure is reported
    ''' through errorTrap rather than raised to the caller.
    ''' </summary>
    Private Sub saveForm_Settings()
        Try
            If chkAdmission.Checked = True Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 1, conReg, Nothing)
            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 0, conReg, Nothing)
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Returns one row per assessment column for the chosen course, term and part, limited to
    ''' assessments flagged for promotion. As a side effect it sets Tot_MaxMark.
    ''' </summary>
    Private Function fillSubjectAssessment() As DataTable
        Dim SbjCnd As String = ""
        SbjCnd = " 1 = 1"

        ' -9999L is the subject combo's value for no subject filter, and the base " 1 = 1" lets
        ' each extra condition start with And.
        If cboSubject.SelectedValue <> -9999L Then
            SbjCnd = SbjCnd + " And F.CourseSubjectId =" & cboSubject.SelectedValue
        End If
        ' The ORDER BY keeps each subject's assessments next to each other in serial order, with
        ' assessment types in descending order inside a subject. InternalMaxMark comes back as
        ' text and is empty when no internal maximum is set.
        fillSubjectAssessment = getDataTable("Select F.CourseSubjectAssessmentId, H.ShortName, H.SubjectName, E.AssessmentShort, G.CourseSubjectId,G.SlOrder,
            CDbl(C.MaxMark) as MaxMark,E.AssessmentType,
IIF(B.InternalMaxMark is null ,'',CStr(Cdbl(B.InternalMaxMark))) AS InternalMaxMark
            FROM ((((((USACourseFinalOverAll A 
            INNER JOIN USACourseFinalTerm B on A.FinalId = B.FinalId)
            INNER JOIN USACourseFinalAssessment C on B.FinalTermId = C.FinalTermId)
            INNER JOIN USAAssessmentMaster E on E.AssessmentId = C.AssessmentId)
            INNER JOIN USACourseSubjectAssessment F on A.CourseSubjectId = F.CourseSubjectId AND C.AssessmentId = F.AssessmentId)
            INNER JOIN USACourseSubject G ON F.CourseSubjectId = G.CourseSubjectId)
            INNER JOIN USACoursePart I ON G.CoursePartId = I.CoursePartId)
            INNER JOIN USASubjectMaster H ON G.SubjectId = H.SubjectID
            WHERE " & SbjCnd & " AND F.ConsiderPromotion = 'Y' AND B.TermId = " & cboTerm.SelectedValue & " and I.PartId = " & gcnstPart1Id & " and I.CourseId = " & cboCourse.SelectedValue & "
            GROUP BY F.CourseSubjectAssessmentId,H.ShortName,H.SubjectName,E.AssessmentShort,G.CourseSubjectId, C.MaxMark,F.AssessmentOrder,E.AssessmentType,B.InternalMaxMark,G.SlOrder
ORDER BY G.SlOrder , G.CourseSubjectId,E.AssessmentType DESC,F.AssessmentOrder", conSchool, Nothing)
        ' Tot_MaxMark stays 0 when the query returns no rows. Otherwise it is the sum of MaxMark
        ' over every returned assessment, so assessments of 50 and 25 give 75.
        Tot_MaxMark = 0
        If Not (IsDBNull(fillSubjectAssessment)) Then
            If fillSubjectAssessment.Rows.Count > 0 Then
                Tot_MaxMark = fillSubjectAssessment.Compute("SUM(MaxMark)", "")
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns one row per subject with the number of distinct assessments that students of the
    ''' selected division have for the selected term.
    ''' </summary>
    Private Function fillCourseSubject() As DataTable
        Dim SbjCnd As String = ""
        SbjCnd = " 1 = 1"

        If cboSubject.SelectedValue <> -9999L Then
            SbjCnd = SbjCnd + " And G.CourseSubjectId =" & cboSubject.SelectedValue
        End If
        ' The inner query collapses duplicates to one row per subject and assessment pair, so the
        ' outer Count gives the number of distinct assessments, not the number of students.
        fillCourseSubject = getDataTable("Select Y.SubjectId,Y.ShortForm, Y.Description,Count(X.AssessmentId) AssessmentId_count  from USAAssessmentMaster X 
            INNER JOIN (
            Select G.CourseSubjectId,H.ShortForm,H.Description, E.AssessmentId
            FROM Students D 
            INNER JOIN USACourseFinalOverAll A on D.AdmissionNo = A.AdmissionNo
            INNER JOIN USACourseFinalTerm B on A.FinalId = B.FinalId
            INNER JOIN USACourseFinalAssessment C on B.FinalTermId = C.FinalTermId
            INNER JOIN USAAssessmentMaster E on E.AssessmentId = C.AssessmentId
            INNER JOIN USACourseSubjectAssessment F on E.AssessmentId = F.AssessmentId
            INNER JOIN USACourseSubject G ON F.CourseSubjectId = G.CourseSubjectId
            INNER JOIN Subjects H ON G.SubjectId = H.SubjectID
            WHERE " & SbjCnd & " AND D.DivisionID = " & CboDivison.SelectedValue & " " & " AND B.TermId = " & cboTerm.SelectedValue & " 
            GROUP BY G.CourseSubjectId, E.AssessmentId,H.ShortForm,H.Description) Y on X.AssessmentId = Y.AssessmentId 
            group by Y.SubjectId,Y.ShortForm,Y.Description", conSchool, Nothing)
    End Function

    ''' <summary>
    ''' Lists only the terms that have trial entries for a subject of the selected course, sorted by
    ''' TermOrder.
    ''' </summary>
    Private Sub fillTerm()
        ' DataSource is cleared before Items.Clear because WinForms refuses to change the Items
        ' collection while a DataSource is bound.
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        ' -99999L is the combo's "nothing selected" value. The "1=2" filter in the other branch
        ' returns no rows, so the list stays empty until a course is chosen.
        If cboCourse.SelectedValue <> -99999L Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Fills the divisions of the selected course in SlOrder. With no course selected, the "1=2"
    ''' query leaves the list empty.
    ''' </summary>
    Private Sub fillDivision()

        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()
        If cboCourse.SelectedValue <> -99999L And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Subjects are limited to the course part gcnstPart1Id, the same part that
    ''' fillSubjectAssessment queries, and are ordered by the subject's SlOrder.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()


        If cboCourse.SelectedValue <> -99999L Then
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE USACoursePart.PartId = " & gcnstPart1Id & " and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        Else
            ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Loads the course list and binds the division, term and subject combos to queries that return
    ''' no rows, so they stay empty until a course drives them.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        CboDivison.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        cboSubject.DataSource = Nothing
        ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

    End Sub

    ''' <summary>
    ''' Checks course, then division, then term, and stops at the first one still on -99999L. It
    ''' focuses that combo and shows a message. Subject is not required.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999L Then
            cboCourse.Select()
            uMsgI("Select Course")
            Return False
        ElseIf CboDivison.SelectedValue = -99999L Then
            CboDivison.Select()
            uMsgI("Select Divison")
            Return False
        ElseIf cboTerm.SelectedValue = -99999L Then
            cboTerm.Select()
            uMsgI("Select Term")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as any row's checkbox in column 0 is ticked. SelectedCount therefore
    ''' only ever reaches 0 or 1, and an empty grid returns False.
    ''' </summary>
    Private Function isValidCheck() As Boolean
        Dim SelectedCount As Integer
        Dim c As DataGridViewCell
        For r As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
            c = dgvTrialMarkEntryRpt(0, r)
            ' The checkbox value is accepted as True, CheckState.Checked or 1, so the test works
            ' for either kind of value the cell may hold.
            If c.Value = True Or c.Value = CheckState.Checked Or c.Value = 1 Then SelectedCount = SelectedCount + 1 : Exit For
        Next
        If SelectedCount = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs the checks in order and stops at the first failure: report data, a selected student,
    ''' network, active provider, then balance. Later checks are not reached once one fails.
    ''' </summary>
    Private Function isValidSMS() As Boolean
        If dt.Rows.Count = 0 Then
            uMsgE("No data found") : btnView.Focus() : Return False
        ElseIf isValidCheck() = False Then
            uMsgE("Select Student") : dgvTrialMarkEntryRpt.Focus() : Return False
        ElseIf isNetwork() = False Then
            Return False
        ElseIf clsSMSPack.activeProvider() = False Then
            Return False
        ElseIf Not clsSMSPack.showSMSBalance() Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Uses the same data and selection checks as isValidSMS, but skips the network, provider and
    ''' balance checks.
    ''' </summary>
    Private Function isValidSMSStud() As Boolean
        If dt.Rows.Count = 0 Then
            uMsgE("No data found") : btnView.Focus() : Return False
        ElseIf isValidCheck() = False Then
            uMsgE("Select Student") : dgvTrialMarkEntryRpt.Focus() : Return False
        Else
            Return True
        End If
    End Function
    Private Sub membCount()
        membCnt = 0
        membCnt = dt.Rows.Count
    End Sub
    ''' <summary>
    ''' Returns True when the selected format contains a static-contents row (ContentsId 2).
    ''' </summary>
    Private Function isIncludeContentInFormat()
        Dim str As String
        str = "Select 1 FROM CustomSMSFormatDet WHERE FormatId=" & cmbFormat.SelectedValue & " And ContentsId=2"
        Dim objCmd As New OleDb.OleDbCommand(str, conReg)
        ' ExecuteScalar returns Nothing when no row matches, and CByte(Nothing) is 0, so a format
        ' without a static row returns False instead of failing.
        If CByte(objCmd.ExecuteScalar) = 1 Then Return True Else Return False
    End Function

#Region "SMS FORMAT"
    ''' <summary>
    ''' Turns a contents id into the placeholder token that goes into the template text. Only ids 9
    ''' to 31 have a token.
    ''' </summary>
    Private Function SmsShowFormat(ByVal contentsId As Integer) As String
        Dim str As String
        If contentsId = 10 Then
            str = "{Name} "
        ElseIf contentsId = 9 Then
            str = "{GName}"
        ElseIf contentsId = 11 Then
            str = "{ScoreSheet}"
        ElseIf contentsId = 12 Then '^Permanent Address
            str = "{PermanentAddress}"
        ElseIf contentsId = 13 Then '^Present Address
            str = "{PresentAddress}"
        ElseIf contentsId = 14 Then '^Area
            str = "{Area}"
        ElseIf contentsId = 15 Then '^District
            str = "{District}"
        ElseIf contentsId = 16 Then '^DOB
            str = "{DOB}"
        ElseIf contentsId = 17 Then '^Office Address
            str = "{OffAddress}"
        ElseIf contentsId = 18 Then '^Designation
            str = "{Designation}"
        ElseIf contentsId = 19 Then '^Qualification
            str = "{Qualification}"
        ElseIf contentsId = 20 Then '^Blood Group
            str = "{BloodGroup}"
        ElseIf contentsId = 21 Then '^Mobile No
            str = "{MobileNo}"
        ElseIf contentsId = 22 Then '^Phone No
            str = "{PhoneNo}"
        ElseIf contentsId = 23 Then '^Office Phone No
            str = "{OffPhNo}"
        ElseIf contentsId = 24 Then '^Religion
            str = "{Religion}"
        ElseIf contentsId = 25 Then '^Caste
            str = "{Caste}"
        ElseIf contentsId = 26 Then '^Email
            str = "{Email}"
        ElseIf contentsId = 27 Then '^Occupation
            str = "{Occupation}"
        ElseIf contentsId = 28 Then '^Member Type
            str = "{MemberType}"
        ElseIf contentsId = 29 Then '^Date of joining
            str = "{Date of joining}"
        ElseIf contentsId = 30 Then '^Division
            str = "{Division}"
        ElseIf contentsId = 31 Then '^Term
            str = "{Term}"
        End If
        ' For an id outside 9 to 31, str is never assigned, so the result is Nothing.
        Return str
    End Function
    ''' <summary>
    ''' Splits the format's rows, taken in SlOrder, around the static-contents row. Rows before it
    ''' append to startStr, the static text goes to strReplace, and rows after it append to endStr.
    ''' Ids below 9 add their literal Contents and ids above 8 add a placeholder. For example, rows
    ''' 10, 2 ("Marks"), 11 give startStr " {Name} ", strReplace "Marks" and endStr " {ScoreSheet}".
    ''' </summary>
    Public Function retriveDatas(ByVal formatId As Int64)
        Dim str As String
        Dim objcmd As New OleDb.OleDbCommand
        Dim adp As New OleDb.OleDbDataAdapter
        Dim ds As New DataSet
        str = "Select * FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " ORDER BY SlOrder"
        objcmd = New OleDb.OleDbCommand(str, conReg)
        adp = New OleDb.OleDbDataAdapter(objcmd) : adp.Fill(ds)
        Dim f As Integer
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1


            ' Once f becomes 1 it never goes back to 0, so every later row goes to endStr. A
            ' second static row would overwrite strReplace.
            If ds.Tables(0).Rows(i)("ContentsId") = 2 Then '^Static Contents
                strReplace = ds.Tables(0).Rows(i)("Contents") : f = 1
            Else
                ' The pieces are appended, not assigned, so the shared strings must be cleared
                ' before each call, as SMScontentChange does.
                If f = 0 Then '^beginning
                    If ds.Tables(0).Rows(i)("ContentsId") < 9 Then startStr += " " + ds.Tables(0).Rows(i)("Contents")
                    If ds.Tables(0).Rows(i)("ContentsId") > 8 Then startStr += " " + SmsShowFormat(ds.Tables(0).Rows(i)("ContentsId"))
                Else '^from static contentsid
                    If ds.Tables(0).Rows(i)("ContentsId") < 9 Then endStr += " " + ds.Tables(0).Rows(i)("Contents")
                    If ds.Tables(0).Rows(i)("ContentsId") > 8 Then endStr += " " + SmsShowFormat(ds.Tables(0).Rows(i)("ContentsId"))
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Performs the same static-row check as isIncludeContentInFormat, but for an explicit format
    ''' id.
    ''' </summary>
    Private Function isCustFmtDet(ByVal formatId As Integer)
        Dim str As String
        str = "Select 1 FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " And ContentsId=2"
        Dim objCmd As New OleDb.OleDbCommand(str, conReg)
        If CByte(objCmd.ExecuteScalar) = 1 Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Rebuilds the template pieces for formatId and returns True only when the format has a static
    ''' row. The pieces are still rebuilt when it returns False.
    ''' </summary>
    Private Function SMScontentChange(ByVal msgStrg As String, ByVal formatId As Int64)
        startStr = "" : endStr = "" : strReplace = ""
        retriveDatas(formatId)
        If isCustFmtDet(CInt(formatId)) Then
            ' When the sender is set to appear at the bottom, its code is added to the end text
            ' after two carriage returns.
            If clsDataset.IncludeSender = "1" And clsDataset.senderPosition = "Bottom" Then endStr += vbCr + vbCr + clsDataset.senderCode
            Return True
        Else
            Return False
        End If
    End Function
#End Region

    ''' <summary>
    ''' Writes a bracketed score summary into the ScoreSheet column of every dtSMS row. The summary
    ''' has a header group and then one group per subject of that student, taken from dtRpt.
    ''' </summary>
    Private Sub fillScoreSheet()

        Dim dtScoreSheet As New DataTable
        ' ToTable with distinct = True keeps one row per student and subject combination of the
        ' listed columns.
        dtScoreSheet = dtRpt.DefaultView.ToTable(True, "AdmissionNo", "CourseSubjectId", "SubjectName", "ShortName", "TermMaxMark", "TermMark", "TermMarkInPer", "GradeName", "P_GradeName")
        Dim idx As Integer = 0
        For nRowSms As Integer = 0 To dtSMS.Rows.Count - 1
            Dim scoreSheet As String = ""
            ' The header lists only the parts whose checkboxes are ticked. With Score and Grade
            ' ticked it becomes "(Sub.,Score,Gr.," and is trimmed to "(Sub.,Score,Gr.)".
            scoreSheet = "(Sub.,"
            If chkScore.Checked = True Then
                scoreSheet = scoreSheet & "Score,"
            End If

            If ChkPerentage.Checked = True Then
                scoreSheet = scoreSheet & "Perc.,"
            End If

            If chkGradeForSms.Checked = True Then
                scoreSheet = scoreSheet & "Gr.,"
            End If

            scoreSheet = scoreSheet.TrimEnd(",")
            scoreSheet = scoreSheet & ")"

            For Each dr As DataRow In dtScoreSheet.Select("AdmissionNo = " & dtSMS.Rows(nRowSms)("AdmissionNo"))
                scoreSheet = scoreSheet & "("
                scoreSheet = scoreSheet & dr("ShortName") & ", "

                ' The subject groups follow the saved SHOW_SCORESHEET letters rather than the
                ' checkboxes: S adds mark/max, P adds percentage and G adds a grade.
                Dim SelectedSheetItem = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg, Nothing)
                If SelectedSheetItem.Contains("S") = True Then
                    scoreSheet = scoreSheet & dr("TermMark") & "/" & dr("TermMaxMark") & ", "

                End If
                If SelectedSheetItem.Contains("P") = True Then
                    scoreSheet = scoreSheet & dr("TermMarkInPer") & ", "

                End If
                ' The promotional radio selects P_GradeName and the term radio selects GradeName.
                ' If neither is checked, no grade is added.
                If SelectedSheetItem.Contains("G") = True Then
                    If RdnPromotional.Checked = True Then
                        scoreSheet = scoreSheet & dr("P_GradeName") & ", "

                    ElseIf RdnTerm.Checked = True Then
                        scoreSheet = scoreSheet & dr("GradeName") & ", "
                    End If
                End If
                ' Trimming the space and then the comma removes the last separator. "(Eng, 45/50,
                ' A, " becomes "(Eng, 45/50, A" and then "(Eng, 45/50, A),".
                scoreSheet = scoreSheet.TrimEnd(" ")
                scoreSheet = scoreSheet.TrimEnd(",")
                scoreSheet = scoreSheet & "),"

            Next

            ' Removes the comma after the last subject group, so the sheet ends with ")".
            scoreSheet = scoreSheet.TrimEnd(",")
            dtSMS.Rows(idx)("ScoreSheet") = scoreSheet

            idx = idx + 1
        Next
    End Sub

    ''' <summary>
    ''' Builds the SMS for member row idx and stores its text, length and message count back into
    ''' dtmemb. Both tables need at least six leading rows and columns, because the first six member
    ''' columns are copied into ds rows 0 to 5.
    ''' </summary>
    Private Sub fillSMS(ByVal idx As Integer, ByVal dtmemb As DataTable)
        Dim FoundStr As String
        Dim FoundStr1 As String
        ' The working copies restart from the shared template pieces on every call, so one
        ' member's values do not carry into the next message.
        fStr = startStr
        eStr = endStr

        ' A null member value becomes a single space, so those six codes are always replaced and
        ' never dropped.
        For nCol As Integer = 0 To 5
            If IsDBNull(dtmemb.Rows(idx)(nCol)) = True Then
                ds.Tables(0).Rows(nCol)("Code1") = " "
            Else
                ds.Tables(0).Rows(nCol)("Code1") = dtmemb.Rows(idx)(nCol)
            End If
        Next

        ' Each ds row pairs a token in Code with its value in Code1. A token whose Code1 is null
        ' is removed from the text instead of being replaced.
        For nRowDS As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If IsDBNull(ds.Tables(0).Rows(nRowDS)("Code1")) = False Then
                FoundStr = ds.Tables(0).Rows(nRowDS)("Code").ToString()
                FoundStr1 = ds.Tables(0).Rows(nRowDS)("Code1").ToString()
                fStr = Replace(fStr, FoundStr, FoundStr1)
                eStr = Replace(eStr, FoundStr, FoundStr1)
                rtxtSMS.Text = Trim(fStr & " " & strReplace & " " & eStr)
            Else
                fStr = Replace(fStr, ds.Tables(0).Rows(nRowDS)("Code").ToString(), "")
                eStr = Replace(eStr, ds.Tables(0).Rows(nRowDS)("Code").ToString(), "")
                rtxtSMS.Text = Trim(fStr & " " & strReplace & " " & eStr)
            End If
        Next
        rtxtSMS.Text = Trim(rtxtSMS.Text)
        If Trim(rtxtSMS.Text) = "" Then rtxtSMS.Clear()
        dtmemb.Rows(idx)("SMS") = Trim(rtxtSMS.Text)
        ' MsgLen is the message length minus the length of the text in rtxtSMSContent, so 120 and
        ' 20 characters give 100.
        dtmemb.Rows(idx)("MsgLen") = rtxtSMS.Text.Length - rtxtSMSContent.Text.Length
        ' MsgCount is only updated when it already holds a value. It is set to msgcount()
        ' multiplied by the member's MobCount.
        If IsDBNull(dtmemb.Rows(idx)("MsgCount")) = False Then dtmemb.Rows(idx)("MsgCount") = msgcount() * dtmemb.Rows(idx)("MobCount")
        lblSMSCount.Text = msgcount()
    End Sub

End Class
