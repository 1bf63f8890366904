' Finishes a mark-entry import on this form and reports the result. The import button runs a chain
' of checks, calls getSubjects inside a database transaction, then uses processSubjectStatus to
' turn the collected status rows into readable, de-duplicated names. Those rows feed
' dtImportStatus, which sendMsg writes as a fixed-width text log. OpenLogFile sets the shared
' writer w and FileName, so it must run before every sendMsg, and sendMsg closes w when it
' finishes. The combo-box handlers refill the dependent lists only when the change comes from the
' combo that has focus.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in three passes over dtSubjectStatus: it rewrites fields in place, rebuilds the table
    ''' without duplicates, then sorts it by UserName and Division.
    ''' </summary>
    Private Sub processSubjectStatus()

        Dim dt As New DataTable
        If dtSubjectStatus.Rows.Count > 0 Then
            For i As Integer = 0 To dtSubjectStatus.Rows.Count - 1 Step 1
                ' Each cell is replaced by whatever the getXxx2 helper returns for its current
                ' value. Running this method twice on the same rows would pass already-converted
                ' values back into the helpers.
                dtSubjectStatus.Rows(i)("UserName") = getUser2(dtSubjectStatus.Rows(i)("UserName"))
                dtSubjectStatus.Rows(i)("Division") = getDivName2(dtSubjectStatus.Rows(i)("Division"))
                ' OptSubject takes priority over SubSubject. A row with both set is handled only
                ' as an optional-subject row, and a row with neither keeps just the plain subject.
                If Not IsDBNull(dtSubjectStatus.Rows(i)("OptSubject")) Then
                    dtSubjectStatus.Rows(i)("Subject") = getSubName2(dtSubjectStatus.Rows(i)("Subject"))
                    dtSubjectStatus.Rows(i)("OptSubject") = getOptSubName2(dtSubjectStatus.Rows(i)("OptSubject"))

                    ' '&' becomes "And" and '/' becomes "-", the same substitution imported
                    ' applies, so labels in both status tables match. For example, "Maths &
                    ' Stats/II" becomes "Maths And Stats-II".
                    dtSubjectStatus.Rows(i)("Subject") = dtSubjectStatus.Rows(i)("Subject").ToString().Replace("&", "And")
                    dtSubjectStatus.Rows(i)("Subject") = dtSubjectStatus.Rows(i)("Subject").ToString().Replace("/", "-")
                    dtSubjectStatus.Rows(i)("OptSubject") = dtSubjectStatus.Rows(i)("OptSubject").ToString().Replace("&", "And")
                    dtSubjectStatus.Rows(i)("OptSubject") = dtSubjectStatus.Rows(i)("OptSubject").ToString().Replace("/", "-")
                ElseIf Not IsDBNull(dtSubjectStatus.Rows(i)("SubSubject")) Then
                    dtSubjectStatus.Rows(i)("Subject") = getSubName2(dtSubjectStatus.Rows(i)("Subject"))
                    dtSubjectStatus.Rows(i)("SubSubject") = getSubSubjectName2(dtSubjectStatus.Rows(i)("SubSubject"))
                    dtSubjectStatus.Rows(i)("SubSubject") = dtSubjectStatus.Rows(i)("SubSubject").ToString().Replace("&", "And")
                    dtSubjectStatus.Rows(i)("SubSubject") = dtSubjectStatus.Rows(i)("SubSubject").ToString().Replace("/", "-")

                    dtSubjectStatus.Rows(i)("Subject") = dtSubjectStatus.Rows(i)("Subject").ToString().Replace("&", "And")
                    dtSubjectStatus.Rows(i)("Subject") = dtSubjectStatus.Rows(i)("Subject").ToString().Replace("/", "-")

                    ' Subject is cut to 12 characters and SubSubject to 15, so the combined label
                    ' built below is at most 12+15+2 = 29 characters. That equals the Subject
                    ' width sendMsg keeps before truncating. For example, "Environmental Studies"
                    ' becomes "Environmenta".
                    If dtSubjectStatus.Rows(i)("Subject").ToString().Length > 12 Then
                        dtSubjectStatus.Rows(i)("Subject") = dtSubjectStatus.Rows(i)("Subject").ToString().Substring(0, 12)
                    End If

                    If dtSubjectStatus.Rows(i)("SubSubject").ToString().Length > 15 Then
                        dtSubjectStatus.Rows(i)("SubSubject") = dtSubjectStatus.Rows(i)("SubSubject").ToString().Substring(0, 15)
                    End If

                    ' Subject now holds the combined label, such as "Environmenta(Practical
                    ' Work)", while SubSubject still holds only the shortened sub-subject name.
                    dtSubjectStatus.Rows(i)("Subject") = dtSubjectStatus.Rows(i)("Subject").ToString() & "(" & dtSubjectStatus.Rows(i)("SubSubject").ToString() & ")"
                Else
                    dtSubjectStatus.Rows(i)("Subject") = getSubName2(dtSubjectStatus.Rows(i)("Subject"))
                    dtSubjectStatus.Rows(i)("Subject") = dtSubjectStatus.Rows(i)("Subject").ToString().Replace("&", "And")
                    dtSubjectStatus.Rows(i)("Subject") = dtSubjectStatus.Rows(i)("Subject").ToString().Replace("/", "-")
                End If

                ' Term and assessment are converted for every row, whichever subject branch ran
                ' above.
                dtSubjectStatus.Rows(i)("Term") = getTermName2(dtSubjectStatus.Rows(i)("Term"))
                dtSubjectStatus.Rows(i)("Assessment") = getAssessmentName2(dtSubjectStatus.Rows(i)("Assessment"))
                dtSubjectStatus.Rows(i)("Assessment") = dtSubjectStatus.Rows(i)("Assessment").ToString().Replace("&", "And")
                dtSubjectStatus.Rows(i)("Assessment") = dtSubjectStatus.Rows(i)("Assessment").ToString().Replace("/", "-")
            Next
        End If

        ' De-duplicates by copying the table, clearing it, and re-importing each row only if no
        ' row already kept matches it. The first occurrence wins and input order is kept until the
        ' sort.
        If dtSubjectStatus.Rows.Count > 0 Then
            dt = dtSubjectStatus.Copy
            dtSubjectStatus.Rows.Clear()
            For i As Integer = 0 To dt.Rows.Count - 1 Step 1
                If i = 0 Then
                    dtSubjectStatus.ImportRow(dt.Rows(i))
                Else
                    Dim newFlag As Integer = 0
                    For j As Integer = 0 To dtSubjectStatus.Rows.Count - 1 Step 1
                        ' A row without OptSubject is matched on Subject, which for sub-subject
                        ' rows is the combined label. A row with OptSubject is compared only
                        ' against kept rows that also have OptSubject, matching on OptSubject
                        ' instead of Subject.
                        If IsDBNull(dt.Rows(i)("OptSubject")) Then
                            If dtSubjectStatus.Rows(j)("UserName") = dt.Rows(i)("UserName") And
                                             dtSubjectStatus.Rows(j)("Division") = dt.Rows(i)("Division") And
                                             dtSubjectStatus.Rows(j)("Subject") = dt.Rows(i)("Subject") And
                                             dtSubjectStatus.Rows(j)("Term") = dt.Rows(i)("Term") And
                                             dtSubjectStatus.Rows(j)("Assessment") = dt.Rows(i)("Assessment") Then
                                ' Once set, the flag stays 1; the inner loop keeps scanning the
                                ' remaining kept rows.
                                newFlag = 1
                            End If
                        Else
                            If Not IsDBNull(dtSubjectStatus.Rows(j)("OptSubject")) Then
                                If dtSubjectStatus.Rows(j)("UserName") = dt.Rows(i)("UserName") And
                                                 dtSubjectStatus.Rows(j)("Division") = dt.Rows(i)("Division") And
                                                 dtSubjectStatus.Rows(j)("OptSubject") = dt.Rows(i)("OptSubject") And
                                                 dtSubjectStatus.Rows(j)("Term") = dt.Rows(i)("Term") And
                                                 dtSubjectStatus.Rows(j)("Assessment") = dt.Rows(i)("Assessment") Then
                                    newFlag = 1
                                End If
                            End If
                        End If
                    Next
                    If newFlag = 0 Then
                        dtSubjectStatus.ImportRow(dt.Rows(i))
                    End If
                End If
            Next
        End If
        If dtSubjectStatus.Rows.Count > 0 Then
            ' DefaultView.ToTable returns a new table in sorted order and the field is reassigned
            ' to it, so any other reference to the old table still sees the unsorted rows.
            dtSubjectStatus.DefaultView.Sort = "UserName ASC, Division ASC"
            dtSubjectStatus = dtSubjectStatus.DefaultView.ToTable
        End If

    End Sub

    ''' <summary>
    ''' Records one successful import from the form-level fields by adding a row to
    ''' dtDelImportStatus and a row with status "Imported successfully" to dtImportStatus.
    ''' </summary>
    Private Sub imported()
        subName = subName.Replace("&", "And")
        subName = subName.Replace("/", "-")
        ' For a String, VB's = treats Nothing and "" as equal, so an empty optional or sub-subject
        ' name is skipped just like Nothing.
        If Not optsubname = Nothing Then
            optsubname = optsubname.Replace("&", "And")
            optsubname = optsubname.Replace("/", "-")
        End If
        If Not subSubjectName = Nothing Then
            subSubjectName = subSubjectName.Replace("&", "And")
            subSubjectName = subSubjectName.Replace("/", "-")

            ' subName itself is truncated to 12 characters only when a sub-subject is present, so
            ' the field keeps that shortened value afterwards. The label in subSubjectName follows
            ' the same "Subject(SubSubject)" format processSubjectStatus builds.
            If subName.Length > 12 Then
                subName = subName.Substring(0, 12)
            End If

            If subSubjectName.Length > 15 Then
                subSubjectName = subSubjectName.Substring(0, 15)
            End If

            subSubjectName = subName & "(" & subSubjectName & ")"

        End If

        assessmentName = assessmentName.Replace("&", "And")
        assessmentName = assessmentName.Replace("/", "-")

        ' optSubId > 0 wins over SubSubjectId > 0, the same priority processSubjectStatus uses.
        ' The dtDelImportStatus row also carries userId and userPswrd.
        If optSubId > 0 Then
            dtDelImportStatus.Rows.Add(userId, userName, userPswrd, divName, optsubname, termName, assessmentName)
        ElseIf SubSubjectId > 0 Then
            dtDelImportStatus.Rows.Add(userId, userName, userPswrd, divName, subSubjectName, termName, assessmentName)
        Else
            dtDelImportStatus.Rows.Add(userId, userName, userPswrd, divName, subName, termName, assessmentName)
        End If

        ' The six values follow the UserName, Division, Subject, Term, Assessment, Status order
        ' that sendMsg reads back.
        If optSubId > 0 Then
            dtImportStatus.Rows.Add(userName, divName, optsubname, termName, assessmentName, "Imported successfully")

        ElseIf SubSubjectId > 0 Then
            dtImportStatus.Rows.Add(userName, divName, subSubjectName, termName, assessmentName, "Imported successfully")
        Else
            dtImportStatus.Rows.Add(userName, divName, subName, termName, assessmentName, "Imported successfully")
        End If
    End Sub

    ''' <summary>
    ''' Creates the log folder if needed and opens a text file named from the current time in append
    ''' mode. It stores the writer in w and the path in FileName.
    ''' </summary>
    Private Function OpenLogFile() As StreamWriter

        ' Mono's folder calls take "\" as part of a name; its file streams (MONO_IOMAP) read it as a separator.
        strpath = "C:\LORRATRA\LogRALLERELMark".Replace("\"c, Path.DirectorySeparatorChar)
        If (Not System.IO.Directory.Exists(strpath)) Then
            System.IO.Directory.CreateDirectory(strpath)
        End If

        Dim d As String
        Dim m As String
        Dim y As String
        Dim h As String
        Dim mi As String
        Dim s As String
        Dim fName As String

        ' The numeric date parts are converted to strings so SetToLength can pad them. For
        ' example, month 3 gives "03", while the year is left unpadded.
        d = Date.Now.Date.Day
        m = Date.Now.Date.Month
        y = Date.Now.Date.Year
        h = Date.Now.Hour
        mi = Date.Now.Minute
        s = Date.Now.Second

        fName = y & "_" & SetToLength(m, 2, "0", "Left") & "_" & SetToLength(d, 2, "0", "Left") & "_" & SetToLength(h, 2, "0", "Left") & "_" & SetToLength(mi, 2, "0", "Left") & "_" & SetToLength(s, 2, "0", "Left")

        ' File.AppendText creates the file if it is missing and otherwise appends. Because the
        ' name only goes down to the second, two runs within the same second write into one file.
        w = File.AppendText(strpath & "\" & fName & ".txt")
        ' btnImport_Click checks FileName with File.Exists and then opens it with Process.Start.
        FileName = strpath & "\" & fName & ".txt"
        ' The callers shown ignore this return value and write through the w field instead.
        Return w
    End Function

    ''' <summary>
    ''' Pads strMsg to maxLen with the first character of strFill, after the text for "Right" and
    ''' before it for any other value. SetToLength("7",2,"0","Left") gives "07", and
    ''' SetToLength("Term1",8," ","Right") gives "Term1   ". StrDup throws on a negative count, so
    ''' callers must keep strMsg no longer than maxLen.
    ''' </summary>
    Private Function SetToLength(ByVal strMsg As String, ByVal maxLen As Integer, ByVal strFill As String, ByVal strPos As String) As String

        If strPos = "Right" Then
            strMsg = strMsg + (StrDup(maxLen - strMsg.Length, strFill))
        Else
            strMsg = (StrDup(maxLen - strMsg.Length, strFill)) + strMsg
        End If

        Return strMsg

    End Function

    ''' <summary>
    ''' Writes a title, a column header and a rule, then one line per dtImportStatus row, then a
    ''' footer, and finally closes w. Any later log needs a fresh OpenLogFile call first.
    ''' </summary>
    Private Sub sendMsg()

        Dim userN As String
        Dim subjectName As String
        Dim div As String
        Dim trm As String
        Dim asmt As String
        Dim Sts As String

        Dim ln As String

        ln = "Status of Online Mark Entry Import "
        LogWriteHeading(ln, w)
        ' The header spacing lines up with the padded widths in setTextTOFile: 25, 8, 30, 8 and
        ' 30.
        ln = "UserName                 Div.    Subject                       Term    Assessment                    Status          "
        LogWriteHeading(ln, w)

        ln = "-------------------------------------------------------------------------------------------------------------------------------------------------"
        LogWriteHeading(ln, w)

        ' Uses And rather than Or, so a row is skipped only when all five fields are DBNull.
        For i As Integer = 0 To dtImportStatus.Rows.Count - 1 Step 1

            '([UserName], [Division], [Subject], [Term], [Assessment], [Status])
            If Not (IsDBNull(dtImportStatus.Rows(i)("UserName")) And IsDBNull(dtImportStatus.Rows(i)("Division")) And IsDBNull(dtImportStatus.Rows(i)("Subject")) And IsDBNull(dtImportStatus.Rows(i)("Term")) And IsDBNull(dtImportStatus.Rows(i)("Assessment"))) Then
                '(Truncate)
                If dtImportStatus.Rows(i)("UserName").ToString().Length > 24 Then
                    ' Each field is cut to one character less than its padded width (24/25, 7/8,
                    ' 29/30). This keeps at least one space between columns and never gives
                    ' SetToLength a negative count. Status is not truncated.
                    userN = dtImportStatus.Rows(i)("UserName").ToString().Substring(0, 24)
                Else
                    userN = dtImportStatus.Rows(i)("UserName")
                End If

                If dtImportStatus.Rows(i)("Division").ToString().Length > 7 Then
                    div = dtImportStatus.Rows(i)("Division").ToString().Substring(0, 7)
                Else
                    div = dtImportStatus.Rows(i)("Division")
                End If

                If dtImportStatus.Rows(i)("Subject").ToString().Length > 29 Then
                    subjectName = dtImportStatus.Rows(i)("Subject").ToString().Substring(0, 29)
                Else
                    subjectName = dtImportStatus.Rows(i)("Subject")
                End If

                If dtImportStatus.Rows(i)("Term").ToString().Length > 7 Then
                    trm = dtImportStatus.Rows(i)("Term").ToString().Substring(0, 7)
                Else
                    trm = dtImportStatus.Rows(i)("Term")
                End If

                If dtImportStatus.Rows(i)("Assessment").ToString().Length > 29 Then
                    asmt = dtImportStatus.Rows(i)("Assessment").ToString().Substring(0, 29)
                Else
                    asmt = dtImportStatus.Rows(i)("Assessment")
                End If
                Sts = dtImportStatus.Rows(i)("Status")

                ' Each row becomes one fixed-width line of 25+8+30+8+30+85 = 186 characters.
                setTextTOFile(userN, div, subjectName, trm, asmt, Sts)
            End If
        Next

        ln = "-------------------------------------------------------------------------------------------------------------------------------------------------"
        LogWriteHeading(ln, w)

        ln = "* Kindly check Userwise Mark Entry Allotment, Userwise Sub Subject Allotment and Course Subject Assessment Settings"
        LogWriteHeading(ln, w)

        ln = "  for the missing subjects in notepad for the selected criteria"
        LogWriteHeading(ln, w)

        ' After this, w is closed, so writing to it again without a new OpenLogFile call fails.
        w.Close()

    End Sub

    Sub savefile(ByVal data As Byte())
        ' WriteAllBytes replaces the whole contents of the file at markImportExcelDir.
        File.WriteAllBytes(markImportExcelDir, data)
    End Sub

    Private Sub setTextTOFile(ByVal name As String, ByVal division As String, ByVal subject As String, ByVal term As String, ByVal assessment As String, ByVal status As String)
        Dim strmsg As String
        Dim strFill As String = " "
        Dim strPos As String = "Right"

        ' Every field is right-padded with spaces, so the columns line up under the header written
        ' by sendMsg.
        strmsg = SetToLength(name, 25, strFill, strPos) + SetToLength(division, 8, strFill, strPos) + SetToLength(subject, 30, strFill, strPos) + SetToLength(term, 8, strFill, strPos) + SetToLength(assessment, 30, strFill, strPos) + SetToLength(status, 85, strFill, strPos)
        ' With a String and a StreamWriter as arguments, this call resolves to the savefile
        ' overload below, not the Byte() one.
        savefile(strmsg, w)

    End Sub

    Public Sub LogWrite(ByVal logMessage As String, ByVal w As TextWriter)

        ' Writing vbNewLine before WriteLine puts an empty line before each message. The flush
        ' after each call puts the text in the file even before w is closed.
        w.Write(vbNewLine)
        w.WriteLine("{0}", logMessage)

        ' Update the underlying file.
        w.Flush()
    End Sub

    ''' <summary>
    ''' Passes the message straight to LogWrite, which gives data lines the same blank-line spacing
    ''' as headings.
    ''' </summary>
    Private Sub savefile(ByVal strMsg As String, ByVal w As StreamWriter)

        LogWrite(strMsg, w)

    End Sub

    ''' <summary>
    ''' Behaves exactly like LogWrite: a blank line, the message, then a flush.
    ''' </summary>
    Public Sub LogWriteHeading(ByVal logMessage As String, ByVal w As TextWriter)

        w.Write(vbNewLine)
        w.WriteLine("{0}", logMessage)

        ' Update the underlying file.
        w.Flush()
    End Sub

    Private Sub frmMarkEntryImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs init and then puts focus on cboUser. Any exception resets the cursor and is passed
        ' to errorTrap.
        Try
            Me.Cursor = Cursors.WaitCursor
            init()
            cboUser.Focus()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ' tranOpen is true only between BeginTransaction and Commit, so the Catch block rolls back
        ' only a transaction that is still open.
        Dim tran As OleDbTransaction
        Dim tranOpen As Boolean = False

        pgbImprtMrk.Visible = False
        lblPer.Visible = False
        lblUser.Visible = False
        Try
            ' Timer1 is turned back on at the end of the normal path and at the start of the
            ' Catch block.
            MainMenu.Timer1.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' Each gate nests inside the one before: valid input, network check, getDetails, then
            ' the date-wise lock check. Only when all four pass does the transactional import run.
            If isValidImport() Then
                If isNetwork() = True Then
                    ' dtSubjectStatus is emptied before getDetails, so processSubjectStatus later
                    ' sees only rows from this run.
                    dtSubjectStatus.Clear()
                    If getDetails() Then
                        If DatewiseLckIsDone() Then
                            tran = conSchool.BeginTransaction
                            tranOpen = True

                            ' getSubjects runs inside the transaction. If it throws, the Catch
                            ' block rolls the transaction back because tranOpen is still true.
                            getSubjects(tran)

                            tran.Commit()
                            tranOpen = False
                            processSubjectStatus()
                            ' If dtImportStatus has rows, the success path runs; leftover rows in
                            ' dtSubjectStatus after processing turn the message into a
                            ' partial-success one.
                            If dtImportStatus.Rows.Count > 0 Then
                                DeleteImportedFiles()
                                If dtSubjectStatus.Rows.Count > 0 Then
                                    uMsgE("Some files imported successfully")
                                Else
                                    uMsgI("Imported successfully")
                                End If

                                ' When cboUser's selected value is -9999, the assessment, term and
                                ' trial lists are refilled and the progress controls and replace
                                ' checkbox are reset.
                                If cboUser.SelectedValue = -9999L Then
                                    Call fillAssessment()
                                    Call fillTerm()
                                    Call fillTrial()
                                    cboUser.Select()
                                    pgbImprtMrk.Visible = False
                                    lblPer.Visible = False
                                    lblUser.Visible = False
                                    chkRplceMrkEntry.Checked = False
                                End If

                                ' CombineImportStatusAndSubjectStatus runs before the log is
                                ' opened, so anything it changes in dtImportStatus appears in the
                                ' written log.
                                Call CombineImportStatusAndSubjectStatus()
                                ' OpenLogFile must come before sendMsg, because sendMsg writes to
                                ' w and relies on FileName being set for the existence check that
                                ' follows.
                                OpenLogFile()
                                sendMsg()
                                If File.Exists(FileName) Then
                                    Call Process.Start(FileName)
                                End If

                            Else
                                ' Each leftover status row is copied into dtImportStatus, with
                                ' OptSubject put in the subject slot when it is present and the
                                ' Status value taken unchanged.
                                If dtSubjectStatus.Rows.Count > 0 Then
                                    For i As Integer = 0 To dtSubjectStatus.Rows.Count - 1 Step 1

                                        If IsDBNull(dtSubjectStatus.Rows(i)("OptSubject")) Then
                                            dtImportStatus.Rows.Add(dtSubjectStatus.Rows(i)("UserName"), dtSubjectStatus.Rows(i)("Division"), dtSubjectStatus.Rows(i)("Subject"), dtSubjectStatus.Rows(i)("Term"), dtSubjectStatus.Rows(i)("Assessment"), dtSubjectStatus.Rows(i)("Status"))
                                        Else
                                            dtImportStatus.Rows.Add(dtSubjectStatus.Rows(i)("UserName"), dtSubjectStatus.Rows(i)("Division"), dtSubjectStatus.Rows(i)("OptSubject"), dtSubjectStatus.Rows(i)("Term"), dtSubjectStatus.Rows(i)("Assessment"), dtSubjectStatus.Rows(i)("Status"))
                                        End If
                                    Next
                                End If
                                ' AlreadyImported only decides which message appears; the log is
                                ' written in both cases.
                                If AlreadyImported > 0 Then
                                    uMsgE("Files already imported")

                                Else
                                    uMsgE("No files to import")

                                End If
                                OpenLogFile()
                                sendMsg()
                                If File.Exists(FileName) Then
                                    Call Process.Start(FileName)
                                End If
                            End If
                        Else
                            ' getSubjects is skipped on this path, but processSubjectStatus still
                            ' runs so whatever getDetails collected is reported.
                            processSubjectStatus()
                            If dtSubjectStatus.Rows.Count > 0 Then
                                For i As Integer = 0 To dtSubjectStatus.Rows.Count - 1 Step 1

                                    If IsDBNull(dtSubjectStatus.Rows(i)("OptSubject")) Then
                                        dtImportStatus.Rows.Add(dtSubjectStatus.Rows(i)("UserName"), dtSubjectStatus.Rows(i)("Division"), dtSubjectStatus.Rows(i)("Subject"), dtSubjectStatus.Rows(i)("Term"), dtSubjectStatus.Rows(i)("Assessment"), dtSubjectStatus.Rows(i)("Status"))
                                    Else
                                        dtImportStatus.Rows.Add(dtSubjectStatus.Rows(i)("UserName"), dtSubjectStatus.Rows(i)("Division"), dtSubjectStatus.Rows(i)("OptSubject"), dtSubjectStatus.Rows(i)("Term"), dtSubjectStatus.Rows(i)("Assessment"), dtSubjectStatus.Rows(i)("Status"))
                                    End If
                                Next
                            End If
                            uMsgE("Datewise locking of subject or sub subject is already done")
                            OpenLogFile()
                            sendMsg()
                            If File.Exists(FileName) Then
                                Call Process.Start(FileName)
                            End If
                        End If
                    Else
                        ' When getDetails fails and TrmLockStatus is 1, the lock message is shown
                        ' and a log is written. Otherwise only the allotment message appears and
                        ' no log is written.
                        If TrmLockStatus = 1 Then

                            uMsgE("Mark entry locking already done")
                            processSubjectStatus()
                            If dtSubjectStatus.Rows.Count > 0 Then
                                For i As Integer = 0 To dtSubjectStatus.Rows.Count - 1 Step 1

                                    If IsDBNull(dtSubjectStatus.Rows(i)("OptSubject")) Then
                                        dtImportStatus.Rows.Add(dtSubjectStatus.Rows(i)("UserName"), dtSubjectStatus.Rows(i)("Division"), dtSubjectStatus.Rows(i)("Subject"), dtSubjectStatus.Rows(i)("Term"), dtSubjectStatus.Rows(i)("Assessment"), dtSubjectStatus.Rows(i)("Status"))
                                    Else
                                        dtImportStatus.Rows.Add(dtSubjectStatus.Rows(i)("UserName"), dtSubjectStatus.Rows(i)("Division"), dtSubjectStatus.Rows(i)("OptSubject"), dtSubjectStatus.Rows(i)("Term"), dtSubjectStatus.Rows(i)("Assessment"), dtSubjectStatus.Rows(i)("Status"))
                                    End If
                                Next
                            End If
                            OpenLogFile()
                            sendMsg()
                            If File.Exists(FileName) Then
                                Call Process.Start(FileName)
                            End If
                        Else
                            uMsgE("Subjects are not allotted to users")

                        End If
                    End If
                End If
            End If
            ' The timer is re-enabled here on the normal path; the Catch block re-enables it first
            ' of all.
            Me.Cursor = Cursors.Default
            MainMenu.Timer1.Enabled = True
        Catch ex As Exception
            ' Re-enables the timer, rolls back any open transaction, restores the cursor, reports
            ' the error and hides the progress controls.
            MainMenu.Timer1.Enabled = True
            If tranOpen = True Then
                tran.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        Try
            ' Hides the progress controls and calls refreshForm with a wait cursor showing; any
            ' exception resets the cursor and goes to errorTrap.
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Hides the progress controls and closes the form; errors are passed to errorTrap.
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            cboUser.Focus()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboUser_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUser.SelectedIndexChanged

        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            ' The handler acts only when cboUser is the active control, so selection changes made
            ' while another control has focus do not start the refill cascade.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboUser" Then
                    If cboUser.SelectedValue <> Nothing Then
                        ' The full refill from course down to trial runs only while cboPart has no
                        ' selected value; otherwise only the checkbox below is cleared.
                        If cboPart.SelectedValue = Nothing Then
                            Call fillCourse()
                            Call fillPart()
                            Call fillAssessment()
                            Call fillTerm()
                            Call fillTrial()
                        End If
                    End If
                    ' The replace checkbox is cleared whenever cboUser is active, even when its
                    ' selected value is Nothing.
                    chkRplceMrkEntry.Checked = False
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged

        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            If Not IsNothing(Me.ActiveControl) Then
                ' A course change refills part and everything below it, but not the course list
                ' itself.
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        Call fillPart()
                        Call fillAssessment()
                        Call fillTerm()
                        Call fillTrial()
                    End If
                    chkRplceMrkEntry.Checked = False
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged

        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            If Not IsNothing(Me.ActiveControl) Then
                ' A part change refills assessment, term and trial, then returns focus to cboPart.
                If Me.ActiveControl.Name = "cboPart" Then
                    If cboPart.SelectedValue <> Nothing Then
                        Call fillAssessment()
                        Call fillTerm()
                        Call fillTrial()
                        Call cboPart.Focus()
                    End If

                    chkRplceMrkEntry.Checked = False
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
