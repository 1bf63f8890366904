' Uploads marks for each user-subject row in dtUsers and decides, row by row, how much of the
' assessment structure to send. getSubjects drives the loop: it copies a row's keys into the form
' fields, calls getUser and getSubName to fill the display names, then runs check queries such as
' checkCriteria and checkTool. It reads their results from the shared dtCrtCount, dttolCount and
' dttrlCount tables to pick which view methods to call before saving. Every check query filters on
' the assessment, term, trial and part combos, so those combos must hold selections before an
' upload starts. Counters kept across the loop choose the closing messages.
Imports eSSOnline
Imports System.Data.OleDb
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon.Runtime
Imports Newtonsoft.Json
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tool IDs of the current row whose trial tool record was found for the selected combos. The
    ''' list is cleared at the start of every row and again before tools are collected.
    ''' </summary>
    Private list As New List(Of Integer)
    ''' <summary>
    ''' Holds the result of the last checkCriteria call. getSubjects reads it right after the call,
    ''' not through the return value. An empty table means no tool criteria exist for the subject in
    ''' the current selection.
    ''' </summary>
    Dim dtCrtCount As DataTable
    ''' <summary>
    ''' Holds the result of the last checkTool call. getSubjects reads it right after each call,
    ''' both to test for emptiness and to compare its row count.
    ''' </summary>
    Dim dttolCount As DataTable
    ''' <summary>
    ''' Read right after checkTrial or checkSubSubjectTrial; getSubjects only tests whether it has
    ''' rows.
    ''' </summary>
    Dim dttrlCount As DataTable
    ''' <summary>
    ''' Holds the tools assigned to the current user for the current subject, with a second column
    ''' for the matching CourseSubjectTrialToolId. It is rebuilt for each row that has a tool, and
    ''' after filtering it keeps only rows that have an ID.
    ''' </summary>
    Dim dtTempTool As DataTable
    ''' <summary>
    ''' Counts the rows saved during the current getSubjects run; any value above zero shows the
    ''' success message.
    ''' </summary>
    Dim upload As Integer
    ''' <summary>
    ''' getSubjects resets this and the next two counters to zero but changes them nowhere else.
    ''' Their end values therefore come from the methods it calls during the loop, and they choose
    ''' the closing error message.
    ''' </summary>
    Dim uploadCount As Integer
    Dim alreadyUploaded As Integer
    Dim notUploaded As Integer
    Dim userId As Integer
    Dim userName As String
    ' The user's password, encoded as the website's query strings take it.
    Dim userPswrd As String
    ''' <summary>
    ''' These fields hold the keys of the dtUsers row being processed. The check queries and the
    ''' tool matching read them, so they must be set before those calls.
    ''' </summary>
    Dim courseid As Integer
    Dim courseSubid As Integer
    Dim coursePartid As Integer
    Dim divisionId As Integer
    Dim optSubId As Integer
    ''' <summary>
    ''' Reset to 0 for each row, and getSubjects never sets it to 1 itself. A save therefore happens
    ''' only when a method it calls sets the value to 1 first.
    ''' </summary>
    Dim uploadStatus As Integer
    ''' <summary>
    ''' Filled by getSubName. If it is Nothing or empty, the row is skipped.
    ''' </summary>
    Dim subName As String

#Region "Upload Mark"

    ''' <summary>
    ''' Loops over dtUsers, uploading each row while updating the progress bar, the labels and the
    ''' counters. tranObj goes only to the save calls and the dt3 lookup; the check and view calls
    ''' run without it. When dtUsers is empty, nothing is processed and the "not allotted" error is
    ''' shown.
    ''' </summary>
    Private Sub getSubjects(Optional ByVal tranObj As OleDbTransaction = Nothing)
        alreadyUploaded = 0
        notUploaded = 0
        upload = 0
        uploadCount = 0

        Dim percent As Decimal = 0
        Dim total As Decimal = 0
        Dim totalValue As Integer = 0
        If dtUsers.Rows.Count > 0 Then
            percent = 0
            total = 0
            ' Each row adds 100 divided by the row count to total. With 4 rows, total goes 25, 50,
            ' 75, 100, and the last step takes the 100 branch. With 3 rows the decimal sum ends
            ' just below 100 but rounds to 100, so the bar never passes its maximum.
            percent = 100 / dtUsers.Rows.Count
            pgbUpldMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            pgbUpldMrk.Minimum = 0
            pgbUpldMrk.Maximum = 100
            lblPer.Text = "0%"
            ' Every row resets the per-row fields first, so values from the previous row cannot
            ' leak into the checks. ToolId, SubjectId and SubSubjectId stay 0 when their columns
            ' are null.
            For kk As Integer = 0 To dtUsers.Rows.Count - 1
                list.Clear()
                optSubId = 0
                SubSubjectId = 0
                ToolId = 0
                courseSubid = 0
                uploadStatus = 0
                courseSubSubjectTrialId = -1
                If Not IsDBNull(dtUsers.Rows(kk)("ToolId")) Then
                    ToolId = dtUsers.Rows(kk)("ToolId")
                End If
                ' These five columns are cast without a null check, so every dtUsers row must
                ' carry them.
                courseSubid = dtUsers.Rows(kk)("CourseSubjectId")
                courseid = dtUsers.Rows(kk)("CourseId")
                userId = dtUsers.Rows(kk)("UserId")
                divisionId = dtUsers.Rows(kk)("DivisionId")
                coursePartid = dtUsers.Rows(kk)("CoursePartId")

                If Not IsDBNull(dtUsers.Rows(kk)("SubjectId")) Then
                    optSubId = dtUsers.Rows(kk)("SubjectId")
                End If
                If Not IsDBNull(dtUsers.Rows(kk)("SubSubjectId")) Then
                    SubSubjectId = dtUsers.Rows(kk)("SubSubjectId")
                End If
                'tool assigned to subject does not contain any sub modules
                If SubSubjectId = 0 Then
                    'subject does not contain subject module -- check for tool
                    If ToolId = 0 Then
                        ' Each of the three branches looks up the names and advances the progress
                        ' by one step before deciding whether the row can be processed.
                        uploadStatus = 0
                        userName = Nothing
                        subName = Nothing
                        getSubName()
                        getUser()
                        pgbUpldMrk.Visible = True
                        lblPer.Visible = True
                        total = total + percent
                        totalValue = Convert.ToInt32(total)
                        If total < 100 Then
                            pgbUpldMrk.Value = totalValue
                            lblPer.Text = totalValue & "%"
                        Else
                            pgbUpldMrk.Value = 100
                            lblPer.Text = "100%"
                        End If
                        ' Visual Basic treats Nothing as an empty string in this comparison. The
                        ' row is therefore skipped when either name is Nothing or empty, though
                        ' its progress step has already been taken.
                        If userName <> Nothing And subName <> Nothing Then
                            lblUser.Visible = True
                            lblUser.Text = " "
                            lblUser.Text = userName + " - " + subName + " Processing"
                            'tool is not assiged to subject
                            checkCriteria()
                            ' Picks the deepest level configured for the subject in the selected
                            ' assessment, term, trial and part. If criteria exist, the trial, tool
                            ' and criteria views run. If there are tools but no criteria, the
                            ' trial and tool views run. If there are neither, the trial view runs
                            ' only when checkTrial finds a trial. When nothing is found, the row
                            ' is skipped without any label change.
                            If dtCrtCount.Rows.Count = 0 Then
                                checkTool()
                                If dttolCount.Rows.Count = 0 Then
                                    checkTrial()
                                    If dttrlCount.Rows.Count <> 0 Then
                                        trialView(Nothing)
                                        getSubName()
                                        ' Any value other than 1 is labelled as already uploaded,
                                        ' and nothing is saved.
                                        If uploadStatus = 1 Then
                                            lblUser.Text = userName + " - " + subName + " Uploaded"
                                            SaveIfUploaded(tranObj)
                                            upload = upload + 1
                                        Else
                                            lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                        End If
                                    End If
                                Else
                                    trialView(Nothing)
                                    toolView(Nothing)
                                    getSubName()
                                    If uploadStatus = 1 Then
                                        lblUser.Text = userName + " - " + subName + " Uploaded"
                                        SaveIfUploaded(tranObj)
                                        upload = upload + 1
                                    Else
                                        lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                    End If

                                End If
                            Else
                                trialView(Nothing)
                                toolView(Nothing)
                                criteriaView(Nothing)
                                getSubName()
                                If uploadStatus = 1 Then
                                    lblUser.Text = userName + " - " + subName + " Uploaded"
                                    SaveIfUploaded(tranObj)
                                    upload = upload + 1
                                Else
                                    lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                End If
                            End If
                        End If
                    Else
                        'tool is assigned to the subject
                        userName = Nothing
                        subName = Nothing
                        getSubName()
                        getUser()
                        pgbUpldMrk.Visible = True
                        lblPer.Visible = True
                        total = total + percent
                        totalValue = Convert.ToInt32(total)
                        If total < 100 Then
                            pgbUpldMrk.Value = totalValue
                            lblPer.Text = totalValue & "%"
                        Else
                            pgbUpldMrk.Value = 100
                            lblPer.Text = "100%"
                        End If
                        If userName <> Nothing And subName <> Nothing Then
                            lblUser.Visible = True
                            lblUser.Text = " "
                            lblUser.Text = userName + " - " + subName + " Processing"
                            ' From here on, list collects only the tools found for this row's
                            ' subject.
                            list.Clear()

                            Dim toolIdList As String = ""
                            Dim courseSubjTrialTollId As String = ""

                            dtTempTool = New DataTable
                            dtTempTool.Columns.Add("ToolId")

                            ' Scans every dtUsers row, not only the current one, to gather all
                            ' tools the same user holds for the same course subject, course,
                            ' division and part. When the row has a SubjectId, the subject must
                            ' match as well, and rows with a null ToolId are left out. Example:
                            ' two rows for one user with tools 5 and 9 on the same course subject
                            ' give two dtTempTool rows. Each such row repeats this branch for the
                            ' same subject.
                            For hj As Integer = 0 To dtUsers.Rows.Count - 1
                                If optSubId > 0 Then
                                    If Not IsDBNull(dtUsers.Rows(hj)("SubjectId")) Then
                                        If courseSubid = dtUsers.Rows(hj)("CourseSubjectId") And courseid = dtUsers.Rows(hj)("CourseId") And userId = dtUsers.Rows(hj)("UserId") And divisionId = dtUsers.Rows(hj)("DivisionId") And coursePartid = dtUsers.Rows(hj)("CoursePartId") And optSubId = dtUsers.Rows(hj)("SubjectId") And Not IsDBNull(dtUsers.Rows(hj)("ToolId")) Then
                                            dtTempTool.Rows.Add(dtUsers.Rows(hj)("ToolId"))
                                        End If
                                    End If
                                Else
                                    If courseSubid = dtUsers.Rows(hj)("CourseSubjectId") And courseid = dtUsers.Rows(hj)("CourseId") And userId = dtUsers.Rows(hj)("UserId") And divisionId = dtUsers.Rows(hj)("DivisionId") And coursePartid = dtUsers.Rows(hj)("CoursePartId") And Not IsDBNull(dtUsers.Rows(hj)("ToolId")) Then
                                        dtTempTool.Rows.Add(dtUsers.Rows(hj)("ToolId"))
                                    End If
                                End If
                            Next
                            dtTempTool.Columns.Add("CourseSubjectTrialToolId")
                            Dim courseSubjectTrialToolIdCmd As New OleDbCommand
                            ' For each collected tool, looks up its CourseSubjectTrialToolId under
                            ' the selected assessment, term, trial and part. When no row matches,
                            ' ExecuteScalar yields Nothing, the ID cell stays null and the tool is
                            ' not added to list.
                            For ll As Integer = 0 To dtTempTool.Rows.Count - 1
                                Dim un As String = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId
                                                FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
                                                WHERE (((USACourseSubjectTrialTool.ToolId)=" & dtTempTool.Rows(ll)("ToolId") & ") AND ((USACourseSubject.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & "))"
                                courseSubjectTrialToolIdCmd = New OleDbCommand(un, conSchool)
                                If courseSubjectTrialToolIdCmd.ExecuteScalar IsNot Nothing Then
                                    dtTempTool.Rows(ll)("CourseSubjectTrialToolId") = courseSubjectTrialToolIdCmd.ExecuteScalar
                                    list.Add(dtTempTool.Rows(ll)("ToolId"))
                                End If
                            Next
                            ' x counts the tools that got an ID. The list-building loop below uses
                            ' it to tell which entry is last.
                            Dim x As Integer = 0
                            For bnm As Integer = 0 To dtTempTool.Rows.Count - 1
                                If Not IsDBNull(dtTempTool.Rows(bnm)("CourseSubjectTrialToolId")) Then
                                    x = x + 1
                                End If
                            Next
                            ' Copies the table, clears its rows and reimports only the rows that
                            ' got an ID. dtTempTool keeps both columns but now holds only
                            ' configured tools.
                            Dim dtTemp As DataTable
                            dtTemp = dtTempTool.Copy
                            dtTempTool.Rows.Clear()
                            If dtTemp.Rows.Count > 0 Then
                                For lk As Integer = 0 To dtTemp.Rows.Count - 1
                                    If Not IsDBNull(dtTemp.Rows(lk)("CourseSubjectTrialToolId")) Then
                                        dtTempTool.ImportRow(dtTemp.Rows(lk))
                                    End If
                                Next
                            End If
                            If dtTempTool.Rows.Count > 0 Then
                                ' After the filter every row has an ID and the row count equals x,
                                ' so a comma follows each entry except the last. Example: tools 5
                                ' and 9 with IDs 101 and 102 give "5,9" and "101,102".
                                For bnm As Integer = 0 To dtTempTool.Rows.Count - 1
                                    If Not IsDBNull(dtTempTool.Rows(bnm)("CourseSubjectTrialToolId")) Then
                                        toolIdList = toolIdList & dtTempTool.Rows(bnm)("ToolId").ToString
                                        toolIdList = toolIdList & If(bnm < x - 1, ",", String.Empty)
                                        courseSubjTrialTollId = courseSubjTrialTollId & dtTempTool.Rows(bnm)("CourseSubjectTrialToolId").ToString
                                        courseSubjTrialTollId = courseSubjTrialTollId & If(bnm < x - 1, ",", String.Empty)
                                    End If
                                Next
                            End If

                            ' Holds one row per tool in toolIdList; only its row count is used
                            ' below.
                            Dim toolCheck As New DataTable
                            If toolIdList <> "" Then
                                Dim allotedToolList As String() = toolIdList.ToString.Split(","c)
                                toolCheck.Columns.Add("ToolId")
                                Dim var As String
                                For Each var In allotedToolList
                                    toolCheck.Rows.Add(var)
                                Next
                            End If
                            x = 0
                            ' Some of the user's tools are configured for this selection. If
                            ' checkTool returns no more rows than toolCheck holds, the same full
                            ' path as the tool-less rows runs, saved with SaveIfUploaded.
                            ' Otherwise the temp views receive dtTempTool and both ID lists, and
                            ' the result is saved with SaveTempIfUploaded. Example: 3 configured
                            ' tools against 2 assigned takes the temp path.
                            If toolIdList <> "" Then
                                uploadStatus = 0
                                checkTool()
                                If dttolCount.Rows.Count <= toolCheck.Rows.Count Then
                                    checkCriteria()
                                    If dtCrtCount.Rows.Count = 0 Then
                                        checkTool()
                                        If dttolCount.Rows.Count = 0 Then
                                            checkTrial()
                                            If dttrlCount.Rows.Count > 0 Then
                                                trialView(Nothing)
                                                getSubName()
                                                If uploadStatus = 1 Then
                                                    lblUser.Text = userName + " - " + subName + " Uploaded"
                                                    SaveIfUploaded(tranObj)
                                                    upload = upload + 1
                                                Else
                                                    lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                                End If
                                            End If
                                        Else
                                            trialView(Nothing)
                                            toolView(Nothing)
                                            getSubName()
                                            If uploadStatus = 1 Then
                                                lblUser.Text = userName + " - " + subName + " Uploaded"
                                                SaveIfUploaded(tranObj)
                                                upload = upload + 1
                                            Else
                                                lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                            End If

                                        End If
                                    Else
                                        trialView(Nothing)
                                        toolView(Nothing)
                                        criteriaView(Nothing)
                                        getSubName()
                                        If uploadStatus = 1 Then
                                            lblUser.Text = userName + " - " + subName + " Uploaded"
                                            SaveIfUploaded(tranObj)
                                            upload = upload + 1
                                        Else
                                            lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                        End If
                                    End If
                                Else
                                    checkCriteria()
                                    If dtCrtCount.Rows.Count = 0 Then
                                        checkTool()
                                        ' The temp path needs tools to exist; with neither
                                        ' criteria nor tools, it saves nothing.
                                        If dttolCount.Rows.Count > 0 Then
                                            toolTempView(dtTempTool, toolIdList, courseSubjTrialTollId, Nothing)
                                            getSubName()
                                            If uploadStatus = 1 Then
                                                lblUser.Text = userName + " - " + subName + " Uploaded"
                                                SaveTempIfUploaded(tranObj)
                                                upload = upload + 1
                                            Else
                                                lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                            End If
                                        End If
                                    Else
                                        criteriaTempView(dtTempTool, toolIdList, courseSubjTrialTollId, Nothing)
                                        toolTempView(dtTempTool, toolIdList, courseSubjTrialTollId, Nothing)
                                        getSubName()
                                        If uploadStatus = 1 Then
                                            lblUser.Text = userName + " - " + subName + " Uploaded"
                                            SaveTempIfUploaded(tranObj)
                                            upload = upload + 1
                                        Else
                                            lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                        End If
                                    End If
                                End If
                            Else
                                ' None of the user's tools are configured for this selection, so
                                ' dt3 checks whether the subject has any trial tool there at all.
                                ' The trial-only path runs only when it has none. When tools exist
                                ' but none of them are the user's, the row is skipped.
                                Dim dt3 As DataTable = getDataTable("SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId
                                                FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
                                                WHERE (((USACourseSubject.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & "))", conSchool, tranObj)
                                If dt3.Rows.Count = 0 Then
                                    checkTrial()
                                    If dttrlCount.Rows.Count > 0 Then
                                        trialView(Nothing)
                                        getSubName()
                                        If uploadStatus = 1 Then
                                            lblUser.Text = userName + " - " + subName + " Uploaded"
                                            SaveIfUploaded(tranObj)
                                            upload = upload + 1
                                        Else
                                            lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    'subject contains subject tool
                    uploadStatus = 0
                    ' Rows with a subject module run nothing unless SubSubjectConversionChecking
                    ' returns True. After that, the presence of sub-subject tools decides between
                    ' the sub-subject and tool views and the sub-subject view alone. The second
                    ' choice also needs checkSubSubjectTrial to find rows.
                    userName = Nothing
                    subName = Nothing
                    getSubName()
                    getUser()
                    pgbUpldMrk.Visible = True
                    lblPer.Visible = True
                    total = total + percent
                    totalValue = Convert.ToInt32(total)
                    If total < 100 Then
                        pgbUpldMrk.Value = totalValue
                        lblPer.Text = totalValue & "%"
                    Else
                        pgbUpldMrk.Value = 100
                        lblPer.Text = "100%"
                    End If
                    If userName <> Nothing And subName <> Nothing Then
                        lblUser.Visible = True
                        lblUser.Text = " "
                        lblUser.Text = userName + " - " + subName + " Processing"

                        If SubSubjectConversionChecking() Then

                            checkSubSubjectTool()
                            If dttolCount.Rows.Count = 0 Then
                                checkSubSubjectTrial()
                                If dttrlCount.Rows.Count > 0 Then
                                    SubSubjectView(Nothing)
                                    getSubName()
                                    If uploadStatus = 1 Then
                                        lblUser.Text = userName + " - " + subName + " Uploaded"
                                        SaveIfUploaded(tranObj)
                                        upload = upload + 1
                                    Else
                                        lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                    End If

                                End If
                            Else
                                SubSubjectView(Nothing)
                                SubSubjectToolView(Nothing)
                                getSubName()
                                If uploadStatus = 1 Then
                                    lblUser.Text = userName + " - " + subName + " Uploaded"
                                    SaveIfUploaded(tranObj)
                                    upload = upload + 1
                                Else
                                    lblUser.Text = userName + " - " + subName + " Already Uploaded"
                                End If

                            End If
                        End If
                    End If
                End If
            Next
            pgbUpldMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            If upload > 0 Then
                uMsgI("Uploaded successfully")
                ' The user combo's selected value is compared with -9999. On a match, the
                ' assessment, term and trial combos are refilled and focus returns to the user
                ' combo.
                If cboUser.SelectedValue = -9999 Then
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    cboUser.Select()
                    pgbUpldMrk.Visible = False
                    lblPer.Visible = False
                    lblUser.Visible = False
                End If
            End If
            ' Errors show only when notUploaded is 0. Already-uploaded rows take precedence over
            ' the no-data message, which also needs uploadCount to be 0. Either message can follow
            ' the success message in the same run.
            If notUploaded = 0 Then
                If alreadyUploaded > 0 Then
                    uMsgE("Files already uploaded")
                ElseIf uploadCount = 0 Then
                    uMsgE("No data for specified condition")
                End If
            End If
        Else
            uMsgE("Subjects are not allotted to users")
        End If
    End Sub

    ''' <summary>
    ''' Loads the name and password of the user in userId from the Users table on conReg, through
    ''' the shared dt table. When several rows match, the last one wins. When none match, userName
    ''' keeps the Nothing its caller set, so getSubjects skips the row, while userPswrd keeps its
    ''' previous value.
    ''' </summary>
    Private Sub getUser(Optional ByVal tranObj As OleDbTransaction = Nothing)
        ' Starting from 1=1 lets each condition be appended with a leading AND.
        Dim condition As String = " 1=1"
        condition = condition & " AND ((Users.UserId)= " & userId & " )"
        Dim get_User As String = "SELECT Users.UserID, Users.Name, Users.UPassword FROM Users
                  WHERE " & condition
        dt = getDataTable(get_User, conReg)
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                userName = dt.Rows(i)("Name")
                ' The stored value is decrypted first, then URI-escaped.
                userPswrd = Uri.EscapeDataString(Decrypt(dt.Rows(i)("UPassword")))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns one row per tool criterion attached to any trial tool of courseSubid under the
    ''' selected assessment, term, trial and part, and stores the same table in dtCrtCount.
    ''' getSubjects only tests whether it is empty. The query runs on conSchool without a
    ''' transaction.
    ''' </summary>
    Private Function checkCriteria()
        Dim get_checkCriteria As String = "Select USACourseSubject.CourseSubjectId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACoursePart.PartId
            FROM USACoursePart INNER JOIN ((((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial
            ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId)
            INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
            where (((USACourseSubject.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)= " & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & "))"
        dtCrtCount = getDataTable(get_checkCriteria, conSchool)
        Return dtCrtCount
    End Function
    ''' <summary>
    ''' Returns one row per trial tool of courseSubid under the same selection as checkCriteria, and
    ''' stores the same table in dttolCount. getSubjects tests it for emptiness and compares its row
    ''' count with the user's configured tools.
    ''' </summary>
    Private Function checkTool()
        Dim get_checkTool As String = "SELECT  USACourseSubjectTrialTool.CourseSubjectTrialToolId
        FROM USACoursePart INNER JOIN (((USACourseSubject INNER JOIN USACourseSubjectAssessment 
        ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
        INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
        INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) 
        ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
        where (((USACourseSubject.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)= " & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & "))"
        dttolCount = getDataTable(get_checkTool, conSchool)
        Return dttolCount
    End Function

#End Region

End Class
