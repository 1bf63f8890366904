' Builds SMS text templates from custom format rows, sends prepared messages with a log, and
' handles this report form's controls. retriveDatas walks a format's detail rows, putting the text
' before the marks slot into the shared startStr and the marks slot's own text into strReplace;
' SmsShowFormat turns field ids into brace placeholders. sendMsg walks the prepared rows in dtSMS,
' checks each number, sends through clsSMSPack until the shared msgSend reaches the pack balance,
' and writes one fixed-width line per row it reaches through the shared writer w; OpenLogFile
' creates such a writer. The combo handlers refill the filter combos below the changed one in a
' fixed chain and reset the view. View and Print build the report, and the grid's Paint handler
' draws extra header labels from maxList.
Imports System.Data.OleDb
Imports System.IO
Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

    '************************************************************* Module Level **************************************************

    '********************************************** retrive Customed formet data context and SMS formating *************************
    Public Function retriveDatas(ByVal formatId As Long)
        Dim cmd As New OleDbCommand
        Dim sql As String
        Dim dap As New OleDbDataAdapter
        Dim ds1 As New DataSet
        ' ORDER BY SlOrder returns the pieces in the order they appear in the message. Example:
        ' rows (1,"Dear"), (10), (2,"Marks") give startStr " Dear {Name} " and strReplace "Marks".
        ' Pieces are appended to whatever startStr already holds; it is not reset here.
        sql = "Select * FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " ORDER BY SlOrder"
        cmd = New OleDbCommand(sql, conReg)
        dap = New OleDbDataAdapter(cmd)
        dap.Fill(ds1)
        ' marker starts at 0, meaning no marks row has been met yet, so pieces go to startStr.
        Dim marker As Integer
        For i As Integer = 0 To ds1.Tables(0).Rows.Count - 1
            ' A ContentsId 2 row is the marks slot. Its Contents go to strReplace, and the loop
            ' stops at the first such row.
            If ds1.Tables(0).Rows(i).Item("ContentsId") = 2 Then '2 for marks
                strReplace = ds1.Tables(0).Rows(i).Item("Contents")
                marker = 1
                Exit For
            Else
                If marker = 0 Then
                    ' Ids below 9 are literal text taken from Contents. Ids above 8 are field
                    ' placeholders produced by SmsShowFormat. Each piece is prefixed with one
                    ' space.
                    If (ds1.Tables(0).Rows(i).Item("ContentsId") < 9) Then
                        startStr = startStr & " " & ds1.Tables(0).Rows(i).Item("Contents")
                    End If
                    If (ds1.Tables(0).Rows(i).Item("ContentsId") > 8) Then
                        Dim content As String = SmsShowFormat(ds1.Tables(0).Rows(i).Item("ContentsId"))
                        startStr = startStr & " " & content
                    End If
                Else
                    If (ds1.Tables(0).Rows(i).Item("ContentsId") < 9) Then
                        endStr = endStr & " " & ds1.Tables(0).Rows(i).Item("Contents")
                    End If
                    If (ds1.Tables(0).Rows(i).Item("ContentsId") > 8) Then
                        Dim content As String = SmsShowFormat(ds1.Tables(0).Rows(i).Item("ContentsId"))
                        endStr = endStr & " " & content
                    End If
                End If

            End If

        Next
    End Function
    '********************************************** check for Customed formet data context and SMS formating *************************
    Private Function isCustFmtDet(ByVal formatId As Integer)
        Dim cmd As New OleDbCommand
        Dim sql As String
        Dim res As Byte
        ' Only tests whether the format has a marks row (ContentsId 2), the row retriveDatas uses
        ' to split the message.
        sql = "Select 1 FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " And ContentsId=2"

        cmd = New OleDbCommand(sql, conReg)
        ' ExecuteScalar gives Nothing when no row matches, and converting that to Byte yields 0,
        ' so a format without a marks row returns False.
        res = cmd.ExecuteScalar
        If res = 1 Then
            isCustFmtDet = True
        Else
            isCustFmtDet = False
        End If

    End Function

    '********************************************** SMS Show Format *************************
    Private Function SmsShowFormat(ByVal contentsId As Integer) As String
        ' Maps field ids 9 to 36 to their brace placeholders. Any other id matches no branch, so
        ' the function returns Nothing and the caller adds only the separating space. Id 10 is the
        ' only placeholder that carries a trailing space.
        If contentsId = 10 Then 'Name
            SmsShowFormat = "{Name} "
        ElseIf contentsId = 9 Then 'GName
            SmsShowFormat = "{GName}"
        ElseIf contentsId = 11 Then 'ScoreSheet
            SmsShowFormat = "{ScoreSheet}"
        ElseIf contentsId = 12 Then 'PermanentAddress
            SmsShowFormat = "{PermanentAddress}"
        ElseIf contentsId = 13 Then 'PresentAddress
            SmsShowFormat = "{PresentAddress}"
        ElseIf contentsId = 14 Then 'Area
            SmsShowFormat = "{Area}"
        ElseIf contentsId = 15 Then 'District
            SmsShowFormat = "{District}"
        ElseIf contentsId = 16 Then 'DOB
            SmsShowFormat = "{DOB}"
        ElseIf contentsId = 17 Then ' OffAddress
            SmsShowFormat = "{OffAddress}"
        ElseIf contentsId = 18 Then ' Designation
            SmsShowFormat = "{Designation}"
        ElseIf contentsId = 19 Then ' Qualification
            SmsShowFormat = "{Qualification}"
        ElseIf contentsId = 20 Then ' BloodGroup
            SmsShowFormat = "{BloodGroup}"
        ElseIf contentsId = 21 Then ' MobileNo
            SmsShowFormat = "{MobileNo}"
        ElseIf contentsId = 22 Then ' PhoneNo
            SmsShowFormat = "{PhoneNo}"
        ElseIf contentsId = 23 Then ' OffPhNo
            SmsShowFormat = "{OffPhNo}"
        ElseIf contentsId = 24 Then ' Religion
            SmsShowFormat = "{Religion}"
        ElseIf contentsId = 25 Then ' Caste
            SmsShowFormat = "{Caste}"
        ElseIf contentsId = 26 Then ' Email
            SmsShowFormat = "{Email}"
        ElseIf contentsId = 27 Then ' Occupation
            SmsShowFormat = "{Occupation}"
        ElseIf contentsId = 28 Then ' MemberType
            SmsShowFormat = "{MemberType}"
        ElseIf contentsId = 29 Then ' Date Of joining
            SmsShowFormat = "{Date Of joining}"
        ElseIf contentsId = 30 Then ' Division
            SmsShowFormat = "{Division}"
        ElseIf contentsId = 31 Then ' Term
            SmsShowFormat = "{Term}"
        ElseIf contentsId = 32 Then ' Evaluation
            SmsShowFormat = "{Evaluation}"
        ElseIf contentsId = 33 Then ' SubjectName
            SmsShowFormat = "{SubjectName}"
        ElseIf contentsId = 34 Then ' Total
            SmsShowFormat = "{Total}"
        ElseIf contentsId = 35 Then ' Perc
            SmsShowFormat = "{Perc}"
        ElseIf contentsId = 36 Then ' Grade
            SmsShowFormat = "{Grade}"
        End If

    End Function

    '********************************************** Data set initialization ********************************************************
    Private Sub dsColAdd()
        ' Clears the tables first so repeated calls always rebuild Tables(0) with just the Code
        ' and Code1 columns, instead of keeping an older table at index 0.
        ds.Tables.Clear()
        ds.Tables.Add()
        ds.Tables(0).Columns.Add("Code")
        ds.Tables(0).Columns.Add("Code1")
        content()
    End Sub

    '********************************************** Data set for content **********************************************************
    Private Sub content()

        ' Creates thirteen empty rows, indices 0 through 12, so the assignments below can address
        ' them by position.
        For i As Integer = 0 To 12
            ds.Tables(0).Rows.Add()
        Next
        ds.Tables(0).Rows(0).Item("Code") = "{AdmissionNoPrimary}"
        ds.Tables(0).Rows(1).Item("Code") = "{AdmissionNo}"
        ds.Tables(0).Rows(2).Item("Code") = "{Name}"
        ds.Tables(0).Rows(3).Item("Code") = "{GName}"
        ds.Tables(0).Rows(4).Item("Code") = "{ScoreSheet}"
        ds.Tables(0).Rows(5).Item("Code") = "{SubjectName}"
        ds.Tables(0).Rows(6).Item("Code") = "{Total}"
        ds.Tables(0).Rows(7).Item("Code") = "{Perc}"
        ds.Tables(0).Rows(8).Item("Code") = "{Grade}"
        ds.Tables(0).Rows(9).Item("Code") = "{Evaluation}"
        ds.Tables(0).Rows(10).Item("Code") = "{Division}"
        ds.Tables(0).Rows(11).Item("Code") = "{Term}"

        ' Code1 is set to an empty string on all thirteen rows.
        For i As Integer = 0 To 12
            ds.Tables(0).Rows(i).Item("Code1") = ""
        Next
    End Sub


    '********************************************** msgSend Sending **********************************************************

    Private Sub sendMsg()
        ' Counters are reset per call, but msgSend is not. Credits used in earlier runs therefore
        ' still count against the balance.
        Dim mobileValid As Boolean
        Dim msg As String = ""
        SendSmsCount = 0
        TotalSmsCount = 0
        ' Sends nothing unless sendSMS is set. Each dtSMS row needs MobNo, SMS, MsgCount, Name and
        ' InValidMobNo columns.
        If sendSMS Then
            For P As Integer = 0 To dtSMS.Rows.Count - 1
                ' When the pack's includeCode is "Y", numbers are checked with the code-aware
                ' validator, otherwise with the plain one. A null MobNo is always invalid. Any
                ' invalid number sets mobFlag, which this method never clears.
                If Me.clsSMSPack.includeCode = "Y" Then
                    If Not IsDBNull(dtSMS.Rows(P).Item("MobNo")) Then
                        mobileValid = mdlGeneral.checkMobileCodeValid(dtSMS.Rows(P).Item("MobNo"))
                    Else
                        mobileValid = False
                    End If
                    If mobileValid = False Then mobFlag = True
                Else
                    If Not IsDBNull(dtSMS.Rows(P).Item("MobNo")) Then
                        mobileValid = mdlGeneral.checkMobileValid(dtSMS.Rows(P).Item("MobNo"))
                    Else
                        mobileValid = False
                    End If
                    If mobileValid = False Then mobFlag = True
                End If


                ' Only a valid number with non-null SMS text is counted and sent.
                If (mobileValid = True And Not IsDBNull(dtSMS.Rows(P).Item("SMS"))) Then
                    TotalSmsCount = TotalSmsCount + 1
                    ' The balance is checked before this row's MsgCount is added, so the last send
                    ' can overshoot. Example: smsBal 10, msgSend 9, MsgCount 2 gives 9 < 10, so
                    ' the row is sent and msgSend becomes 11; the next eligible row ends the loop.
                    ' The row that ends the loop is already in TotalSmsCount but is neither sent
                    ' nor logged.
                    If msgSend >= Me.clsSMSPack.smsBal Then Exit For
                    msgSend = msgSend + dtSMS.Rows(P).Item("MsgCount")
                    ' The Boolean result of sendSMSGeneral picks the logged status. SendSmsCount
                    ' counts only successful sends.
                    If Me.clsSMSPack.sendSMSGeneral(dtSMS.Rows(P).Item("MobNo"), dtSMS.Rows(P).Item("SMS"), "") Then
                        msg = "Send"
                        SendSmsCount = SendSmsCount + 1
                    Else
                        msg = "Not send"
                    End If
                    setTextTOFile(w, dtSMS.Rows(P).Item("MobNo"), dtSMS.Rows(P).Item("Name"), msg, dtSMS.Rows(P).Item("SMS"))
                ElseIf (mobileValid = False And Not IsDBNull(dtSMS.Rows(P).Item("MobNo"))) Then
                    msg = "Invalid Mobile No"
                    setTextTOFile(w, dtSMS.Rows(P).Item("InValidMobNo"), dtSMS.Rows(P).Item("Name"), msg, dtSMS.Rows(P).Item("SMS"))
                Else
                    mobileValid = False ' NOt generating SMS
                    msg = "Invalid Mobile No"
                    setTextTOFile(w, IIf(Not IsDBNull(dtSMS.Rows(P).Item("MobNo")), dtSMS.Rows(P).Item("MobNo"), ""), dtSMS.Rows(P).Item("Name"), msg, IIf(Not IsDBNull(dtSMS.Rows(P).Item("SMS")), dtSMS.Rows(P).Item("SMS"), ""))
                End If
            Next
        End If

    End Sub
    '********************************************** Text set to file **********************************************************
    Private Sub setTextTOFile(ByVal w As StreamWriter, ByVal mob As String, ByVal contName As String, ByVal sendStatus As String, ByVal strmsg As String)
        Dim strText As String
        Dim paddingString As String = " "
        Dim position As String = "Right"
        ' Builds one fixed-width log line: mobile in 18 characters, name in 40, status in 22, then
        ' the message in its own length plus 10. All fields use SetToLength with a space and
        ' "Right". The parameter w shadows the form-level writer.
        strText = SetToLength(mob, 18, paddingString, position) + SetToLength(contName, 40, paddingString, position) + SetToLength(sendStatus, 22, paddingString, position) + SetToLength(strmsg, Len(strmsg) + 10, paddingString, position)
        ' The line is written through the writer the caller passed in, not through any file opened
        ' here.
        saveSMSFile(strText, w)
    End Sub

    '********************************************** data set for send button *********************************************************
    Private Function isSendable()
        ' Whitespace-only text counts as empty. The box is cleared so stray spaces don't stay, and
        ' focus goes back to it for re-entry.
        If String.IsNullOrWhiteSpace(Trim(rtxtSMS.Text)) Then
            rtxtSMS.Clear()
            uMsgE("Enter message to send ")
            rtxtSMS.Focus()
            isSendable = False
        Else
            isSendable = True
        End If
    End Function

    '********************************************** Log file creation *********************************************************
    Private Function OpenLogFile() As System.IO.StreamWriter
        ' Log files go in a LogSMS folder under the application's startup path, which is created
        ' on first use.
        Dim strPath As String = Application.StartupPath
        strPath &= "\LogSMS"
        If Not IO.Directory.Exists(strPath) Then
            IO.Directory.CreateDirectory(strPath)
        End If
        Dim tempDate As String
        Dim day As String = Date.Now.Date.Day
        Dim month As String = Date.Now.Date.Month
        Dim year As String = Date.Now.Date.Year
        Dim hr As String = Date.Now.Hour
        Dim min As String = Date.Now.Minute
        Dim ss As String = Date.Now.Second
        ' The name is year_MM_dd_HH_mm_ss, with each part after the year left-padded with "0" to
        ' two characters, so month 3 becomes "03". The parts come from separate Date.Now reads.
        tempDate = year & "_" & SetToLength(month, 2, "0", "Left") & "_" & SetToLength(day, 2, "0", "Left") & "_" & SetToLength(hr, 2, "0", "Left") & "_" & SetToLength(min, 2, "0", "Left") & "_" & SetToLength(ss, 2, "0", "Left")
        ' AppendText creates the file, or appends if a file with the same name already exists. The
        ' caller owns the returned writer and must close it.
        Return System.IO.File.AppendText(strPath & "\" & tempDate & ".txt")

    End Function

    '********************************************** Heading of log file **********************************************************
    Public Sub LogWriteHeading(ByVal logMessage As String, ByVal w As TextWriter)
        ' Writes a blank line before the heading and flushes, so the heading reaches the file even
        ' if later writes fail.
        w.Write(vbCrLf)
        w.WriteLine("{0}", logMessage)
        w.Flush()
    End Sub
    '******************************************** Form Load ****************************************************************************
    Private Sub frmToolRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any failure during initialisation is reported through errorTrap instead of stopping the
        ' form from loading.
        Try
            init()
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"


        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Course  Combo Change ****************************************************************
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Acts only when this combo has focus, so SelectedIndex changes made from code, such
            ' as while a combo is being filled, don't start the cascade. With no active control at
            ' all, nothing happens.
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                ' Refills every filter below Course, from division down to trial, then resets the
                ' view. Print stays disabled until the data is viewed again.
                fillDivision()
                fillPart()
                fillSubject()
                fillAssessment()
                fillTerm()
                fillTrial()
                initSet()
                btnPrint.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Division Change ****************************************************************
    Private Sub CboDivison_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivison.SelectedIndexChanged
        ' This handler has no focus check, so every change of division resets the view, including
        ' changes made from code.
        Try
            initSet()
            btnPrint.Enabled = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Part  Combo Change ****************************************************************
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboPart" Then
                ' A part change refills subject, assessment, term and trial. Each lower combo's
                ' handler refills only the combos after it in the same chain.
                fillSubject()
                fillAssessment()
                fillTerm()
                fillTrial()
                initSet()
                btnPrint.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Subject Combo Change ****************************************************************
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboSubject" Then
                fillAssessment()
                fillTerm()
                fillTrial()
                initSet()
                btnPrint.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Assessment Combo Change ****************************************************************
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboAssessment" Then

                fillTerm()
                fillTrial()
                initSet()
                btnPrint.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Term Combo Change ****************************************************************
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboTerm" Then
                fillTrial()
                initSet()
                btnPrint.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Trial Combo Change ****************************************************************
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboTrial" Then
                initSet()
                btnPrint.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    '*********************************************** View Button Click ****************************************************************
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            ' Nothing happens unless isValidView passes. Select-all is unticked because the grid
            ' content is about to change.
            If isValidView() Then
                chkSelectAll.Checked = False
                ' A subject value of -9999 leads straight to the report with SMS and Print
                ' disabled. Any other subject enables SMS and loads the grid.
                If cboSubject.SelectedValue = -9999L Then
                    btnSMS.Enabled = False
                    btnPrint.Enabled = False
                Else
                    btnSMS.Enabled = True
                End If
                If cboSubject.SelectedValue <> -9999L Then

                    viewGrid(Nothing)
                Else
                    viewReport()
                    ' The report window is opened only when both dtView and the grid have rows. It
                    ' is closed first, told this form's name, then shown on top.
                    If dtView.Rows.Count > 0 And dgvToolMarkEntryRpt.Rows.Count > 0 Then
                        rptToolMarkEntry.Close()
                        rptToolMarkEntry.FrmName = Me.Name
                        rptToolMarkEntry.Show()
                        rptToolMarkEntry.BringToFront()
                    End If
                End If

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Check Box Admission Number **************************************************************
    Private Sub chkAdmission_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdmission.CheckedChanged
        Try
            initSet()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    '*********************************************** Refresh Button Click ****************************************************************
    Private Sub btnRefresh_Click_1(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            ' The wait cursor is restored on both the success and the error path.
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Close Button Click ****************************************************************
    Private Sub btnClose_Click_1(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Print Button Click ****************************************************************
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            ' Rebuilds the report data on each click rather than reusing what View produced.
            viewReport()
            If dtView.Rows.Count > 0 And dgvToolMarkEntryRpt.Rows.Count > 0 Then
                rptToolMarkEntry.Close()
                rptToolMarkEntry.FrmName = Me.Name
                rptToolMarkEntry.Show()
                rptToolMarkEntry.BringToFront()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    '*********************************************** GridView Paint ****************************************************************
    Private Sub dgvToolMarkEntryRpt_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles dgvToolMarkEntryRpt.Paint
        Try
            ' Extra header text is drawn only while flagDelete is 1. Drawing starts at grid column
            ' 6, takes labels from maxList in order, and uses colIndex + 1 as the column limit.
            If flagDelete = 1 Then
                Dim clmcount As Integer = colIndex + 1
                Dim m As Integer = 0
                Dim indx = 6
                If cboPart.SelectedValue <> Nothing Then
                    ' For the part equal to gcnstPart1Id, each column from 6 to clmcount inclusive
                    ' gets its own label. Example: colIndex 8 gives columns 6 to 9 with maxList(0)
                    ' to maxList(3), so maxList needs that many entries or the exception is
                    ' reported through errorTrap.
                    If cboPart.SelectedValue = gcnstPart1Id Then
                        Do While indx <= clmcount
                            ' Row index -1 gives the column's header cell. The box is inset by one
                            ' pixel, and a separator line is drawn along its bottom 60 pixels
                            ' down.
                            Dim r1 As Rectangle = dgvToolMarkEntryRpt.GetCellDisplayRectangle(indx, -1, True)
                            r1.X += 1
                            r1.Y += 1
                            r1.Width = r1.Width - 2
                            r1.Height = 60
                            Using mr1 As Pen = New Pen(SystemColors.ActiveBorder)
                                e.Graphics.DrawLine(mr1, r1.X, r1.Bottom, r1.Right, r1.Bottom)

                            End Using

                            Using format1 As StringFormat = New StringFormat()
                                format1.Alignment = StringAlignment.Center
                                format1.LineAlignment = StringAlignment.Center

                                Using br1 As New SolidBrush(dgvToolMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor)
                                    e.Graphics.DrawString(maxList(m), dgvToolMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, br1, r1, format1)
                                End Using
                            End Using
                            m = m + 1
                            indx = indx + 1

                        Loop
                    ElseIf entryMethod = "M" Then
                        ' Entry method "M" gives each label two columns (indx and indx+1) and
                        ' skips three columns per label. Example: colIndex 11 gives clmcount 12,
                        ' so labels cover columns 6–7 and 9–10, and the loop stops at 12.
                        Do While indx < clmcount

                            Dim r2 As Rectangle = dgvToolMarkEntryRpt.GetCellDisplayRectangle(indx, -1, True)
                            Dim r3 As Rectangle = dgvToolMarkEntryRpt.GetCellDisplayRectangle(indx + 1, -1, True)
                            Dim width1 As Integer = r3.Width
                            r2.X += 1
                            r2.Y += 1
                            ' The box is widened by the next column's width so one label spans
                            ' both, and it is filled with the header background before the text is
                            ' drawn.
                            r2.Width = r2.Width + width1 - 2
                            r2.Height = 40
                            Using mr As Pen = New Pen(SystemColors.ActiveBorder)
                                e.Graphics.DrawLine(mr, r2.X, r2.Bottom, r2.Right, r2.Bottom)

                            End Using
                            Using bgBr As New SolidBrush(dgvToolMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor)
                                e.Graphics.FillRectangle(bgBr, r2)
                            End Using

                            Using format11 As StringFormat = New StringFormat()
                                format11.Alignment = StringAlignment.Center
                                format11.LineAlignment = StringAlignment.Center

                                Using br2 As New SolidBrush(dgvToolMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor)
                                    e.Graphics.DrawString(maxList(m), dgvToolMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, br2, r2, format11)
                                End Using
                            End Using
                            m = m + 1
                            indx = indx + 3

                        Loop
                    Else
                        ' Any other part and entry method draws only the bottom separator line on
                        ' each column from 6 to clmcount.
                        Do While indx <= clmcount
                            Dim r3 As Rectangle = dgvToolMarkEntryRpt.GetCellDisplayRectangle(indx, -1, True)
                            r3.X += 1
                            r3.Y += 1
                            r3.Width = r3.Width - 2
                            r3.Height = 60
                            Using mr As Pen = New Pen(SystemColors.ActiveBorder)
                                e.Graphics.DrawLine(mr, r3.X, r3.Bottom, r3.Right, r3.Bottom)
                            End Using
                            Using format11 As StringFormat = New StringFormat()
                                format11.Alignment = StringAlignment.Center
                                format11.LineAlignment = StringAlignment.Center
                            End Using
                            m = m + 1
                            indx = indx + 1
                        Loop

                    End If

                End If
            End If
        Catch ex As Exception

            errorTrap(ex.Message, "Item")

        End Try
    End Sub

    '*********************************************** Course  Combo Preview Key ****************************************************************
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        ' Enter moves focus along the filter chain: course, division, part, subject, assessment,
        ' term, trial.
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            CboDivison.Focus()
        End If
    End Sub

    '*********************************************** Division Combo Preview Key ****************************************************************
    Private Sub CboDivison_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            cboPart.Focus()
        End If
    End Sub

    '*********************************************** Part Combo Preview Key ****************************************************************
    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    '*********************************************** Subject Combo Preview Key ****************************************************************
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub

    '*********************************************** Assessment Combo Preview Key ****************************************************************
    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    '*********************************************** Grid Cell Content Click (For Header check box) ****************************************************************
    Private Sub dgvToolMarkEntryRpt_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvToolMarkEntryRpt.CellContentClick
        Try
            ' Commits the edit first so the check box value in column 0 is current before the rows
            ' are scanned.
            dgvToolMarkEntryRpt.CommitEdit(DataGridViewDataErrorContexts.Commit)
            ' Any click in the grid discards prepared SMS rows, hides the send tab, clears the
            ' mobile and mail flags and re-enables the filters and buttons.
            dtSMS.Rows.Clear()
            tbSendSms.Visible = False
            mobFlag = False
            mailFlag = False
            smsTabRefresh()
            uEnableControls(True, cboAssessment, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, cboPart, btnPrint, chkGrade, chkAdmission, btnView, dgvToolMarkEntryRpt, chkSelectAll, btnSMS, cboPart, btnRefresh, btnClose)

            ' SMS stays disabled when the trial value is -9999 or -9998.
            If cboTrial.SelectedValue = -9999L Or cboTrial.SelectedValue = -9998L Then
                btnSMS.Enabled = False
            Else
                btnSMS.Enabled = True
            End If
            Dim m As Integer = 0
            ' Select-all is ticked only when no row has a False value in column 0. The scan stops
            ' at the first False. An empty grid leaves m at 0, so select-all is ticked.
            For I1 = 0 To dgvToolMarkEntryRpt.Rows.Count - 1
                If dgvToolMarkEntryRpt.Item(0, I1).Value = False Then
                    m = 1
                    Exit For
                End If
            Next
            If m = 0 Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '*********************************************** Term Combo Preview Key ****************************************************************
    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Windows.Forms.Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub

End Class
